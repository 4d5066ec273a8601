using System;
namespace Norbevia.DataBase.Std
{
	public class ElemProperty : StdObject
	{
		private string		strEnvName;			// 1. Property 속성
		private string		strValue;				// 2. Property 속성
		private StdObjectList	lstElem;				// 3. Element Object 리스트

		public ElemProperty()
		{
			// Fields start as empty strings and an empty list rather than null, so callers can use
			// them right away.
			strName = string.Empty;
			strVal	= string.Empty;
			lstObj	= new StdObjectList();
		}

		public ElemProperty( ElemProperty data ) : base( (StdObject)data )
		{
			strName = data.strName;
			strVal	= data.strVal;
			// The element list is rebuilt so the copy does not share one list with the source.
			lstObj  = new StdObjectList( data.lstObj );
		}

		// Define Properties
		/// <summary>
		/// 1. Property 속성
		/// </summary>
		public string			strName
		{	get { return strEnvName; }
			set { strEnvName = value; }
		}
		/// <summary>
		/// 2. Property 속성
		/// </summary>
		public string			strVal
		{	get { return strValue; }
			set { strValue = value; }
		}
		/// <summary>
		/// 3. Element Object 리스트
		/// </summary>
		public StdObjectList		lstObj
		{	get { return lstElem; }
			set { lstElem = value; }
		}
	}
}
