using System;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Straight segment from StartPoint to EndPoint. Contain and IsInterSect use the Point3D
	/// tolerance (1e-6).
	/// </summary>
	public class Line3D
	{
		Point3D startPoint;
		Point3D endPoint;

		public Point3D StartPoint
		{
			get { return startPoint; }
		}

		public Point3D EndPoint
		{
			get { return endPoint; }
		}

		public double Length
		{
			get { return startPoint.GetDistance(endPoint); }
		}

		Vector Direction
		{
			get { return new Vector(startPoint, endPoint); }
		}

		public Line3D(Point3D startPoint, Point3D endPoint)
		{
			this.startPoint = startPoint;
			this.endPoint = endPoint;
		}

		/// <summary>
		/// Distance from the point to the infinite line through the segment; to the start point
		/// when the segment has no length.
		/// </summary>
		public double GetDistanceToPoint(Point3D point)
		{
			Vector dir = Direction;
			Vector toPoint = new Vector(startPoint, point);
			double len = ~dir;
			if (len < Point3D.tolerance)
				return ~toPoint;
			return ~(dir ^ toPoint) / len;
		}

		/// <summary>
		/// True when the two infinite lines lie in one plane and are not parallel, so that
		/// GetIntersectPoint has one answer. Whether the point lies on the segments is Contain's job.
		/// </summary>
		public bool IsInterSect(Line3D line)
		{
			Vector d1 = Direction;
			Vector d2 = line.Direction;
			if (~d1 < Point3D.tolerance || ~d2 < Point3D.tolerance)
				return false;

			Vector normal = d1 ^ d2;
			double sin = ~normal / (~d1 * ~d2);
			if (sin < Point3D.tolerance)
				return false;

			// Distance between the two lines along their common normal.
			double gap = Math.Abs(new Vector(startPoint, line.startPoint) * normal) / ~normal;
			return gap < Point3D.tolerance;
		}

		/// <summary>
		/// Point of the first line nearest to the second; on crossing lines this is their
		/// intersection. Only meaningful when IsInterSect is true.
		/// </summary>
		public Point3D GetIntersectPoint(Line3D line)
		{
			Vector d1 = Direction;
			Vector d2 = line.Direction;
			Vector normal = d1 ^ d2;
			double t = ((new Vector(startPoint, line.startPoint) ^ d2) * normal) / (normal * normal);
			return startPoint.Moved(d1, t);
		}

		/// <summary>
		/// True when the point lies on the segment, ends included.
		/// </summary>
		public bool Contain(Point3D point)
		{
			Vector dir = Direction;
			double len2 = dir * dir;
			if (len2 < Point3D.tolerance * Point3D.tolerance)
				return startPoint.Equals(point);

			double t = (new Vector(startPoint, point) * dir) / len2;
			t = Math.Max(0.0, Math.Min(1.0, t));
			return startPoint.Moved(dir, t).GetDistance(point) < Point3D.tolerance;
		}
	}
}
