/*
 * Describes a load case by type, short name and description. The constructor calls Initial, which
 * resets them to a dead load named DL with an empty description.
 */
namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for LoadCase.
	/// </summary>
	public class LoadCase : StdObject
	{
		
		public LoadCase() { Initial(); }

		public void Initial()
		{
			CaseType = ELoadType.Dead;
			LoadName = "DL";
			LoadDes  = "";
		}

		private ELoadType	m_eCaseType;
		public ELoadType	CaseType		{ get { return m_eCaseType; } set { m_eCaseType = value; } }
		private string		m_strLoadName;
		public string		LoadName		{ get { return m_strLoadName; } set { m_strLoadName = value; } }
		private string		m_strLoadDes;
		public string		LoadDes			{ get { return m_strLoadDes; } set { m_strLoadDes = value; } }
	}
}
