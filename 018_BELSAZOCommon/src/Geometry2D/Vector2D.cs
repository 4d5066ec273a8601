/*
 * Holds a 2D vector as two doubles and supplies the vector algebra the geometry code builds on.
 * That algebra covers rotation, mirroring, dot and cross products, angle queries and
 * tolerance-based equality. Most members return a new Vector2D and leave the receiver alone;
 * Normalize and the setters are the exceptions. Rotations take either an angle in radians or a
 * (cos, sin) vector, and the radian overloads build that vector with GetVector. The angle helpers
 * reuse the rotations, and they differ in output range and in how small a vector they treat as
 * zero.
 */
using System;

using BELSAZO.Common.Geometry3D;

namespace BELSAZO.Common.Geometry2D
{
	public struct Vector2D
	{
		private double xValue;
		private double yValue;

		#region Variables
		public double x
		{
			get { return xValue; }
			set { xValue = value; }
		}
		public double y
		{
			get { return yValue; }
			set { yValue = value; }
		}
		#endregion

		public Vector2D(double xval, double yval)
		{
			xValue = xval;
			yValue = yval;
		}
		public Vector2D(Vector2D pt)
			: this(pt.x, pt.y)
		{
		}
		/// <summary>
		/// Points from pt1 to pt2; for (1,1) and (4,5) the result is (3,4).
		/// </summary>
		public Vector2D(Point2D pt1, Point2D pt2)
		{
			xValue = pt2.x - pt1.x;
			yValue = pt2.y - pt1.y;
		}

		public void SetValue(double xvalue, double yvalue)
		{
			xValue = xvalue;
			yValue = yvalue;
		}

		public double AbsoluteValue
		{
			get { return Math.Sqrt(this.x * this.x + this.y * this.y); }
		}

		/// <summary>
		/// Divides the receiver's own fields by its length and then returns a copy, so the variable
		/// it was called on also becomes a unit vector.
		/// </summary>
		public Vector2D Normalize()
		{
			double length = AbsoluteValue;

			// Vectors shorter than 0.0001 are returned as they are, so a zero vector is never
			// divided by zero.
			if (Math.Abs(length) < 0.0001)
				return new Vector2D(this);

			this.x /= length;
			this.y /= length;

			return new Vector2D(this.x, this.y);
		}

		/// <summary>
		/// Both components must be strictly below epsilon, so a zero epsilon never reports a vector
		/// as null.
		/// </summary>
		public bool IsNull(double epsilon)
		{
			return Math.Abs(x) < epsilon && Math.Abs(y) < epsilon;
		}

		public Point2D ToPoint2D
		{
			get
			{
				return new Point2D(this.x, this.y);
			}
		}
		public Vector ToVector
		{
			get
			{
				return new Vector(this.x, this.y, 0.0);
			}
		}

		/// <summary>
		/// Quarter turn counterclockwise in a y-up frame: (1,0) becomes (0,1), while RotateR90
		/// turns it into (0,-1).
		/// </summary>
		public Vector2D RotateL90
		{
			get { return new Vector2D(-y, x); }
		}

		public Vector2D RotateR90
		{
			get { return new Vector2D(y, -x); }
		}

		public Vector2D MirrorHorz
		{
			get { return new Vector2D(-x, y); }
		}

		public Vector2D MirrorVert
		{
			get { return new Vector2D(x, -y); }
		}

		/// <summary>
		/// The z component of the 3D cross product; it is positive when v lies counterclockwise of
		/// this, e.g. (1,0) with (0,1) gives 1.
		/// </summary>
		public double VectorProduct(Vector2D v)
		{
			return x*v.y - y*v.x; 
		}

		//atan2 
		public double GetAngle()
		{
			// Returns the direction in [0, 2π), handling the axes and the zero vector with a 0.001
			// tolerance before Atan, which avoids dividing by a near-zero x.
			double eps = 0.001;

			if (GMU2D.IsZero(this.AbsoluteValue, eps)) 
				return 0;

			// Along the x axis: a positive x gives 0 and anything else gives π.
			if (GMU2D.IsZero(y,eps))
			{
				if (x > 0)
					return 0;
				else 
					return Math.PI;
			}

			if (GMU2D.IsZero(x, eps))
			{
				if (y > 0)
					return 0.5 * Math.PI;
				else
					return 1.5 * Math.PI;
			}

			// Atan only covers (-π/2, π/2), so the quadrant is fixed by hand: (1,-1) gives -π/4 +
			// 2π = 7π/4 and (-1,-1) gives π/4 + π = 5π/4.
			if (x > 0)
			{
				if (y > 0)
					return Math.Atan(y / x);
				else
					return Math.Atan(y / x) + 2 * Math.PI;
			}
			else 
				return Math.Atan(y / x) + Math.PI; 
		}

		/// <summary>
		/// Counterclockwise angle from vec to this, in [0, 2π). This is turned by 2π minus vec's
		/// angle, so vec's direction lands on +x, and then the same axis and quadrant cases as
		/// GetAngle() are applied. For this = (0,1) and vec = (1,0), the result is π/2.
		/// </summary>
		public double GetAngle(Vector2D vec)
		{
			double ang1 = vec.GetAngle();

			Vector2D rotate = RotateL(2.0 * Math.PI - ang1);

			double eps = 0.001;

			if (GMU2D.IsZero(rotate.AbsoluteValue, eps))
				return 0;

			if (GMU2D.IsZero(rotate.y, eps))
			{
				if (rotate.x > 0)
					return 0;
				else
					return Math.PI;
			}

			if (GMU2D.IsZero(rotate.x, eps))
			{
				if (rotate.y > 0)
					return 0.5 * Math.PI;
				else
					return 1.5 * Math.PI;
			}

			if (rotate.x > 0)
			{
				if (rotate.y > 0)
					return Math.Atan(rotate.y / rotate.x);
				else
					return Math.Atan(rotate.y / rotate.x) + 2 * Math.PI;
			}
			else
				return Math.Atan(rotate.y / rotate.x) + Math.PI; 
			 
		}

		/// <summary>
		/// With ang = (cos a, sin a) this is the standard counterclockwise turn by a, so (1,0) with
		/// ang = (0,1) gives (0,1); a non-unit ang also scales the result by its length.
		/// </summary>
		public Vector2D RotateL(Vector2D ang)
		{//This is for -Angle
			return new Vector2D(
				x * ang.x - y * ang.y,
				x * ang.y + y * ang.x);
		}

		/// <summary>
		/// Inverse of RotateL for a unit ang, a clockwise turn by ang's angle: (0,1) with ang =
		/// (0,1) gives (1,0).
		/// </summary>
		public Vector2D RotateR(Vector2D ang)
		{//This is for +Angle
			return new Vector2D(
				x * ang.x + y * ang.y,
				x * -ang.y + y * ang.x);
		}

		public Vector2D RotateL(double rad)
		{
			return RotateL(Vector2D.GetVector(rad));
		}

		public Vector2D RotateR(double rad)
		{
			return RotateR(Vector2D.GetVector(rad));
		}

		/// <summary>
		/// dangle encodes the angle from the line direction d to this (θv − θd), and turning d back
		/// by it gives the direction 2θd − θv, which is this reflected across the line direction.
		/// The length is this length times the squared length of d.
		/// </summary>
		public Vector2D GetMirror(Line2D mrLine)
		{ 
			Vector2D dangle = mrLine.GetDir.GetIncludeAng(this, true);

			return mrLine.GetDir.RotateR(dangle);
		}

		public static Vector2D GetVector(double rad)
		{
			return new Vector2D(Math.Cos(rad), Math.Sin(rad));
		}

		/// <summary>
		/// Returns a vector whose angle is vec's angle minus this angle when ccw is true, and the
		/// reverse difference otherwise; its length is the product of both lengths.
		/// </summary>
		public Vector2D GetIncludeAng(Vector2D vec, bool ccw)
		{
			if (ccw==true)
				return vec.RotateR(this);
			else 
				return this.RotateR(vec);
		}

		/// <summary>
		/// return 0 ~ 2PI
		/// </summary>
		public double GetRad2PI
		{
			get
			{
				if (this.IsNull(0.01))
					return 0;

				// Acos of the normalised x gives [0, π]; the sign of y then decides whether the
				// angle is mirrored into the lower half.
				double rad = Math.Acos(this.x / this.AbsoluteValue);

				if (this.y >= 0)
				{
					//nop
				}
				else
				{
					rad = 2.0 * Math.PI - rad;
				}

				// Results within 1e-6 of 0 or 2π are snapped to 0, so a vector just below the +x
				// axis reads 0 rather than almost 2π.
				if (Math.Abs(rad) < 1e-6)
				{
					rad = 0;
				}

				if (Math.Abs(rad - 2.0 * Math.PI) < 1e-6)
				{
					rad = 0;
				}

				return rad;
			}
		}

		/// <summary>
		/// return -PI ~ PI
		/// </summary>
		public double GetRadSignPI
		{
			get
			{
				// Same as GetRadian except for the null threshold: (0.05, 0.05) gives π/4 here but
				// 0 from GetRadian, which uses 0.1.
				if (this.IsNull(0.01))
					return 0;

				double rad = Math.Acos(this.x / this.AbsoluteValue);

				if (this.y >= 0)
				{
					//nop
				}
				else
				{
					rad = -rad;
				}

				return rad;
			}
		}

		/// <summary>
		/// return -PI ~ PI
		/// </summary>
		public double GetRadian
		{
			get
			{
				if (this.IsNull(0.1))
					return 0;

				double rad = Math.Acos(this.x / this.AbsoluteValue);

				if (this.y >= 0)
				{
					//nop
				}
				else
				{
					rad = -rad;
				}

				return rad;
			}
		}

		//타입이 다르면 모두 false 임
		public override bool Equals(object o)
		{
			if (o == null)
			{
				return false;
			}

			Vector2D pt = (Vector2D)o;

			// Each component is compared with an absolute tolerance of 0.01, so (1.005, 2) equals
			// (1, 2).
			if (Math.Abs(pt.x - this.x) < 0.01)
			{
				if (Math.Abs(((Vector2D)o).y - this.y) < 0.01)
				{
					return true;
				}
			}

			return false;
		}

		public override int GetHashCode()
		{
			return this.ToString().GetHashCode();
		}


		public static bool operator ==(Vector2D pt1, Vector2D pt2)
		{
			return pt1.Equals(pt2);
		}

		public static bool operator !=(Vector2D pt1, Vector2D pt2)
		{
			return !pt1.Equals(pt2);
		}

		public static Vector2D operator +(Vector2D pt1, Vector2D pt2)
		{
			return new Vector2D(pt1.x + pt2.x, pt1.y + pt2.y);
		}

		public static Vector2D operator -(Vector2D pt)
		{
			return new Vector2D(-pt.x, -pt.y);
		}

		public static Vector2D operator *(Vector2D pt1, double scale)
		{
			return new Vector2D(pt1.x * scale, pt1.y * scale);
		}

		public static Vector2D operator *(double scale, Vector2D pt1)
		{
			return pt1 * scale;
		}

		public static Vector2D operator /(Vector2D pt1, double scale)
		{
			return new Vector2D(pt1.x / scale, pt1.y / scale);
		}

		// dot product
		public static double operator *(Vector2D pt1, Vector2D pt2)
		{
			return (pt1.x * pt2.x + pt1.y * pt2.y);
		}

		// cross product
		public static double operator ^(Vector2D pt1, Vector2D pt2)
		{
			return pt1.VectorProduct(pt2);
		}

		//magnitude
		public static double operator ~(Vector2D pt)
		{
			return System.Math.Sqrt(pt.x * pt.x + pt.y * pt.y);
		}
	}
}
