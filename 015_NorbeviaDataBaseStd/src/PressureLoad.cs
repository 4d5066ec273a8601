namespace Norbevia.DataBase.Std
{	
	/// <summary>
	/// 압력하중 확장 데이타의 정의
	/// </summary>
	public class PressureLoad : StdObject
	{
		private int		nCaseKey;		// Load Case primarykey
		private StdObjectList lstElem;	// Element Primary Nos
		private string		strLoadType;	// 하중의 종류(strType)
		private string		strLoadDir;	// 하중방향
		private double[]		dLoad;		// 하중(4)
		private bool		bFgPoint1;	// 부분 압력하중 시 첫 번째 지점
		private bool		bFgPoint2;	// 부분 압력하중 시 두 번째 지점
		private double		dPoint1X;		// 첫 번째 지점의 X거리
		private double		dPoint1Y;		// 첫 번째 지점의 Y거리
		private double		dPoint2X;		// 두 번째 지점의 X거리
		private double		dPoint2Y;		// 두 번째 지점의 Y거리

		/// <summary>
		/// Default Constructor
		/// </summary>
		public PressureLoad()
		{
			Initial();
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="data"> PressureLoad 형 class</param>
		public PressureLoad( PressureLoad data ) : base( (StdObject)data )
		{
			Initial();

			// Initial() runs first so the fixed-length Load array exists before the copy loop
			// below indexes it.
			CaseKey      = data.CaseKey;
			// Element list and load values are copied into new containers, so editing the copy
			// leaves the source untouched.
			lstObj		 = new StdObjectList( data.lstObj );
			strTDir		 = data.strTDir;
			strType		 = data.strType;
			// Copies exactly four entries, which assumes the source Load array still has at least
			// four.
			for( int i=0; i<4; i++) Load[i] = data.Load[i];
			bPoint1		 = data.bPoint1;
			bPoint2		 = data.bPoint2;
			dP1X		 = data.dP1X;
			dP1Y		 = data.dP1Y;
			dP2X		 = data.dP2X;
			dP2Y		 = data.dP2Y;
		}

		/// <summary>
		/// 압력하중 확장 데이타의 초기화
		/// </summary>
		public void Initial()
		{
			// Defaults are a "PR" type in direction "GY" with all four load values and both point
			// flags cleared.
			CaseKey         = 0;
			lstObj			= new StdObjectList() ;
			Load			= new double[4];		// 하중(4)
			bPoint1			= false;
			bPoint2			= false;
			strType			= "PR";		
			strTDir			= "GY";	
			dP1X			= 0.0;	
			dP1Y			= 0.0;
			dP2X			= 0.0;
			dP2Y			= 0.0;
		}

		/// <summary>
		/// 지점하중이면 TRUE, 부분하중이면 FALSE
		/// </summary>
		/// <returns>bool</returns>
		public bool IsPointLoad()
		{
			// Only a type starting with "TRE" can be a point load, and then only with the first
			// point set and the second clear.
			if( strType.StartsWith("TRE") )       // 부분 하중
			{
				if (bPoint1 && !bPoint2) return true;
			}
			
			return false;
		}

		/// <summary>
		/// 부분하중이면 TRUE, 전체하중이면FALSE
		/// </summary>
		/// <returns>bool</returns>
		public bool IsLocalLoad()
		{
			// A "TRE" load is local when either point flag is set, so every point load is also a
			// local load.
			if( strType.StartsWith("TRE") )       // 부분 하중
			{
				if (bPoint1 || bPoint2) return true;
			}
			
			return false;
		}

		/// <summary>
		/// 단위하중이면	TRUE, 사다리꼴분포하중이면 FALSE	
		/// </summary>
		/// <returns>bool</returns>
		public bool IsUnitLoad()
		{
			// Prefix test, so any type beginning with "PR", including the default, counts as a
			// unit load.
			return strType.StartsWith("PR");
		}

		// Define Properties
		/// <summary>
		/// Load Case primarykey
		/// </summary>
		public	int				  CaseKey
		{	get { return nCaseKey;}
			set { nCaseKey = value;}
		}
		/// <summary>
		/// Element Primary Nos
		/// </summary>
		public StdObjectList       lstObj
		{	get { return lstElem; }
			set { lstElem = value; }
		}
		/// <summary>
		/// 하중의 종류(strType)
		/// </summary>
		public string              strType
		{	get { return strLoadType; }
			set { strLoadType = value; }
		}
		/// <summary>
		/// 하중방향
		/// </summary>
		public string              strTDir
		{	get { return strLoadDir; }
			set { strLoadDir = value; }
		}
		/// <summary>
		/// 하중(4)
		/// </summary>
		public double[]              Load
		{	get { return dLoad; }
			set { dLoad = value; }
		}
		/// <summary>
		/// 부분 압력하중 시 첫 번째 지점
		/// </summary>
		public bool                 bPoint1
		{	get { return bFgPoint1; }
			set { bFgPoint1 = value; }
		}
		/// <summary>
		/// 부분 압력하중 시 두 번째 지점
		/// </summary>
		public bool                 bPoint2
		{	get { return bFgPoint2; }
			set { bFgPoint2 = value; }
		}
		/// <summary>
		/// 첫 번째 지점의 X거리
		/// </summary>
		public double                 dP1X
		{	get { return dPoint1X; }
			set { dPoint1X = value; }
		}
		/// <summary>
		/// 첫 번째 지점의 Y거리
		/// </summary>
		public double                 dP1Y
		{	get { return dPoint1Y; }
			set { dPoint1Y = value; }
		}
		/// <summary>
		/// 두 번째 지점의 X거리
		/// </summary>
		public double                 dP2X
		{	get { return dPoint2X; }
			set { dPoint2X = value; }
		}
		/// <summary>
		/// 두 번째 지점의 Y거리
		/// </summary>
		public double                 dP2Y
		{	get { return dPoint2Y; }
			set { dPoint2Y = value; }
		}
	}
}
