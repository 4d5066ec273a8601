namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// As a value type, assigning or passing SForces copies all three force components.
	/// </summary>
	public struct SForces
	{
		private double  m_dFx;
		private double	m_dFy;
		private double	m_dFz;
		
		/// <summary>
		/// 생성자
		/// </summary>
		/// <param name="sForces"> 생성할 Struct</param>
		public SForces(SForces sForces)
		{
			// Every field is assigned here, as a struct constructor requires before it returns.
			m_dFx = sForces.m_dFx;
			m_dFy = sForces.m_dFy;
			m_dFz = sForces.m_dFz;
		}

		/// <summary>
		/// X방향으로부터의 합력
		/// </summary>
		public double Fx
		{
			set
			{
				m_dFx = value;
			}
			get
			{
				return m_dFx;
			}
		}
		/// <summary>
		/// Y방향으로부터의 합력
		/// </summary>
		public double Fy
		{
			set
			{
				m_dFy = value;
			}
			get
			{
				return m_dFy;
			}
		}
		/// <summary>
		/// Z방향으로부터의 합력
		/// </summary>
		public double Fz
		{
			set
			{
				m_dFz = value;
			}
			get
			{
				return m_dFz;
			}
		}
	}
}
