/*
 * Pairs a standard member size name with a custom one. The default constructor starts both as
 * empty strings rather than null, so MemberSizeMapFile can read their Length.
 */
namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for MemberSizeMap.
	/// </summary>
	public class MemberSizeMap
	{
		private string	m_strStandardName;
		private string	m_strCustomName;
		//
		//	Constructor
		//
		public MemberSizeMap()
		{
			m_strStandardName = "";
			m_strCustomName   = "";
		}
		//
		//	Constructor
		//
		public MemberSizeMap(string strStdName, string strCustomName)
		{
			m_strStandardName = strStdName;
			m_strCustomName   = strCustomName;
		}
		public string CustomName
		{
			get { return m_strCustomName; }
			set { m_strCustomName = value; }
		}
		public string StandardName
		{
			get { return m_strStandardName; }
			set { m_strStandardName = value;}
		}
	}
}
