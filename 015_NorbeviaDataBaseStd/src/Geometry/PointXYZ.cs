using System;

namespace Geometry
{
	/// <summary>
	/// A point in model space. Nodes, footings and applied loads hold one each and copy it
	/// through the ref constructor.
	/// </summary>
	public class PointXYZ
	{
		private double	m_dX;
		private double	m_dY;
		private double	m_dZ;

		public PointXYZ()
		{
		}

		public PointXYZ(ref PointXYZ oPoint)
		{
			m_dX = oPoint.m_dX;
			m_dY = oPoint.m_dY;
			m_dZ = oPoint.m_dZ;
		}

		public PointXYZ(double dX, double dY, double dZ)
		{
			m_dX = dX;
			m_dY = dY;
			m_dZ = dZ;
		}

		public double X { get { return m_dX; } set { m_dX = value; } }
		public double Y { get { return m_dY; } set { m_dY = value; } }
		public double Z { get { return m_dZ; } set { m_dZ = value; } }

		/// <summary>
		/// Orders points by X, then Y, then Z, exactly.
		/// </summary>
		public int CompareTo(PointXYZ oPoint)
		{
			return CompareTo(oPoint, 0.0);
		}

		/// <summary>
		/// Orders points by X, then Y, then Z; coordinates closer than dPrecision count as equal.
		/// </summary>
		public int CompareTo(PointXYZ oPoint, double dPrecision)
		{
			if (null == oPoint)
				return 1;
			int nRet = CompareValue(m_dX, oPoint.m_dX, dPrecision);
			if (nRet == 0)
				nRet = CompareValue(m_dY, oPoint.m_dY, dPrecision);
			if (nRet == 0)
				nRet = CompareValue(m_dZ, oPoint.m_dZ, dPrecision);
			return nRet;
		}

		private static int CompareValue(double dA, double dB, double dPrecision)
		{
			if (Math.Abs(dA - dB) <= dPrecision)
				return 0;
			return dA < dB ? -1 : 1;
		}

		public override bool Equals(object obj)
		{
			PointXYZ oPoint = obj as PointXYZ;
			return null != oPoint && m_dX == oPoint.m_dX && m_dY == oPoint.m_dY && m_dZ == oPoint.m_dZ;
		}

		public override int GetHashCode()
		{
			return m_dX.GetHashCode() ^ (m_dY.GetHashCode() << 7) ^ (m_dZ.GetHashCode() << 13);
		}
	}
}
