namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Rigid Link 확장 데이타의 정의
	/// </summary>
	public class RigidLink : StdObject   
	{ 
		private int				nMasterNode;	// 주절점 번호
		private StdObjectList	lstSlave;		// 연결 객체 리스트
		private bool[]			bFgRelative;	// 자유도별 연결 여부(6)

		/// <summary>
		/// Default Constructor
		/// </summary>
		public RigidLink()
		{
			Initial();
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="data"> RigidLink 형 class</param>
		public RigidLink( RigidLink data ) : base( (StdObject)data )
		{
			// Initial() allocates the six-entry IsRelate array before the loop copies into it.
			Initial();
			
			nMainNode           = data.nMainNode;
			// The slave list is rebuilt so the copy and the source never share one list.
			lstObj				= new StdObjectList( data.lstObj );
			for ( int i = 0; i < 6; i++ )
			{
				IsRelate[i]		= data.IsRelate[i];
			}
		}

		/// <summary>
		/// 	Rigid Link 확장 데이타의 초기화
		/// </summary>
		public void Initial()
		{
			nMainNode           = 0;
			lstObj				= new StdObjectList() ;
			// One flag per degree of freedom, six in all, and all start unlinked.
			IsRelate			= new bool[6];
			for ( int i = 0; i < 6; i++ )
			{
				IsRelate[i] = false;
			}
		}

		// Define Properties
		/// <summary>
		///	주절점 번호
		/// </summary>
		public	int				nMainNode 
		{	get { return nMasterNode;}
			set { nMasterNode = value;}
		}
		/// <summary>
		///	연결 객체 리스트
		/// </summary>
		public StdObjectList       lstObj
		{	get { return lstSlave; }
			set { lstSlave = value; }
		}
		/// <summary>
		///	자유도별 연결 여부(6)
		/// </summary>
		public bool[]              IsRelate
		{	get { return bFgRelative; }
			set { bFgRelative = value; }
		}
	}
}
