namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Moments about the three axes; the moment counterpart of SForces.
	/// </summary>
	public struct SMoments
	{
		private double	m_dMx;
		private double	m_dMy;
		private double	m_dMz;

		public SMoments(SMoments sMoments)
		{
			m_dMx = sMoments.m_dMx;
			m_dMy = sMoments.m_dMy;
			m_dMz = sMoments.m_dMz;
		}

		public double Mx { get { return m_dMx; } set { m_dMx = value; } }
		public double My { get { return m_dMy; } set { m_dMy = value; } }
		public double Mz { get { return m_dMz; } set { m_dMz = value; } }
	}
}
