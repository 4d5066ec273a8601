using System.Collections.Generic;
namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// 표확장 단면의 정보를 저장하는 클래스
	/// </summary>
	public class StdSectionTable : StdObject
	{
		private string					strSectShape;       // 단면의 종류	
		private Dictionary<string, StdSection>	dicSectionTable;    // 단면치수정보

		/// <summary>
		/// StdSectionTable Constructor
		/// </summary>
		public StdSectionTable()
		{
			// Only the dictionary is created here; SectShape starts out null until it is set.
			SectionTable = new Dictionary<string, StdSection>();
		}

		// Define Properties
		/// <summary>
		/// 단면의 종류	
		/// </summary>
		public string					SectShape 
		{	get { return strSectShape; }
			set { strSectShape = value; }
		}
		/// <summary>
		/// 단면치수정보
		/// </summary>
		public Dictionary<string, StdSection>	SectionTable 
		{	get { return dicSectionTable; }
			set { dicSectionTable = value; }
		}
	}
}
