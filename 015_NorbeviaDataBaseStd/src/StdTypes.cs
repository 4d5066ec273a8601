namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// One dynamic property of a StdObject, as written to XML.
	/// </summary>
	public struct SProperty
	{
		private string	m_strName;
		private string	m_strValue;

		public string Name  { get { return m_strName; } set { m_strName = value; } }
		public string Value { get { return m_strValue; } set { m_strValue = value; } }
	}

	/// <summary>
	/// End releases of a frame member. A value type, so copying a member copies its releases.
	/// </summary>
	public struct SFrameRelease
	{
	}

	/// <summary>
	/// One term of a load combination: a factor applied to a load case.
	/// </summary>
	public struct SLoadComboTerm
	{
		private double	m_dFactor;
		private long	m_lLoadCaseID;

		public SLoadComboTerm(double dFactor, long lLoadCaseID)
		{
			m_dFactor     = dFactor;
			m_lLoadCaseID = lLoadCaseID;
		}

		public double Factor   { get { return m_dFactor; } set { m_dFactor = value; } }
		public long LoadCaseID { get { return m_lLoadCaseID; } set { m_lLoadCaseID = value; } }
	}

	/// <summary>
	/// A profile shape with the name shown to users.
	/// </summary>
	public class ProfileShape
	{
		private EProfileShape	m_eShape;
		private string			m_strDisplayName;

		public ProfileShape(EProfileShape eShape, string strDisplayName)
		{
			m_eShape         = eShape;
			m_strDisplayName = strDisplayName;
		}

		public string DisplayName { get { return m_strDisplayName; } }
	}
}
