using System;

namespace Norbevia.DataBase.Std
{	
	public class ElemSectDefine : StdObject
	{
		private string			strTitle;           // 1. Section, Type, Code Title
		private string			strSectTypeStr;     // 2. String of Section Type
		private string			strSectCodeStr;     // 3. String of Section Code
		private string			strFlagType;        // 4. Flag of Symmetric type vs. Asymmetric type
		private StdObjectList	lstElem;            // 5. Element Object 리스트
		private StdSection		sSect;              // 6. 단면정보

		public ElemSectDefine()
		{
			strName     = string.Empty;
			strCode     = string.Empty;
			strType     = string.Empty;
			strFlag     = string.Empty;
			lstObj      = new StdObjectList();
			// A new definition has no section attached, so callers must check PrisSect for null.
			PrisSect    = null;
		}

		public ElemSectDefine( ElemSectDefine data ) : base( (StdObject)data )
		{
			strName = data.strName;
			strCode = data.strCode;
			strType = data.strType;
			strFlag = data.strFlag;
			lstObj  = new StdObjectList( data.lstObj );
			// A non-null section is cloned so the copy and the source never share one StdSection;
			// a null one stays null.
			if( data.PrisSect != null ) PrisSect = new StdSection( data.PrisSect );
			else                        PrisSect = null;
		}

		// Define Properties
		/// <summary>
		/// 1. Section, Type, Code Title
		/// </summary>
		public string			strName 
		{	get { return strTitle; }
			set { strTitle = value; }
		}
		/// <summary>
		/// 2. String of Section Type
		/// </summary>
		public string			strCode 
		{	get { return strSectTypeStr; }
			set { strSectTypeStr = value; }	
		}
		/// <summary>
		/// 3. String of Section Code
		/// </summary>
		public string			strType 
		{	get { return strSectCodeStr; }
			set { strSectCodeStr = value; }	
		}
		/// <summary>
		/// 4. Flag of Symmetric type vs. Asymmetric type
		/// </summary>
		public string			strFlag 
		{	get { return strFlagType; }
			set { strFlagType = value; }	
		}
		/// <summary>
		/// 5. Element Object 리스트
		/// </summary>
		public StdObjectList		lstObj 
		{	get { return lstElem; }
			set { lstElem = value; }
		}
		/// <summary>
		/// 6. 단면정보
		/// </summary>
		public StdSection		PrisSect 
		{	get { return sSect; }
			set { sSect = value; }	
		}
	}
}
