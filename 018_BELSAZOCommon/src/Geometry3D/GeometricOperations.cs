using System;

namespace BELSAZO.Common.Geometry3D
{
	public static class GeometricOperations
	{
		/// <summary>
		/// Angle between two vectors in radians, 0..π.
		/// </summary>
		public static double GetAngle(Vector v1, Vector v2)
		{
			return UserDefineMath.Acos((v1 * v2) / (~v1 * ~v2));
		}

		/// <summary>
		/// True when point lies on the segment from lineStart to lineEnd, ends included.
		/// </summary>
		public static bool CheckAPointExistInALine(Point3D point, Point3D lineStart, Point3D lineEnd)
		{
			return new Line3D(lineStart, lineEnd).Contain(point);
		}

		/// <summary>
		/// True when the three points lie on one straight line.
		/// </summary>
		public static bool Check3PointsMakeALine(Point3D p1, Point3D p2, Point3D p3)
		{
			// Coincident points count as a line too.
			Vector a = new Vector(p1, p2);
			Vector b = new Vector(p1, p3);
			return ~(a ^ b) <= Point3D.tolerance * Math.Max(~a, ~b);
		}
	}
}
