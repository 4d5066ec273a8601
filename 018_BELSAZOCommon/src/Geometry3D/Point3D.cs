/*
 * Represents a 3D point with a Bulge value for the arc leaving it, plus arithmetic, distance,
 * transforms and tolerance-based comparison. Being a struct, it is copied on assignment;
 * ChangeValue, OffsetMe, ScaleTransform and SetBulge change the instance they run on and return a
 * copy of it, while Offset, Moved, the rotations and the operators build new points. Equals, ==
 * and != and IsNull compare each coordinate against the shared tolerance constant and ignore
 * Bulge.
 */
using System;
using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common.Geometry3D
{
    public struct Point3D
    {
        private double xValue,yValue,zValue;
        /// <summary>
        /// Bulge of the arc from this point to the next; IsArc reports no arc when this equals 0.0
        /// under Common.Types.Constants.Equals.
        /// </summary>
        private double bulge;

        #region Property
        public double x { get { return xValue; } set { xValue = value; } }
        public double y { get { return yValue; } set { yValue = value; } }
        public double z { get { return zValue; } set { zValue = value; } }
        public double Bulge { get { return bulge; } set { bulge = value; } }
        public string xyz
        {
            // Comma-separated coordinates without parentheses or Bulge, e.g. (1, 2.5, 0) gives
            // "1,2.5,0"; string.Format uses the current culture's number format.
            get { return string.Format("{0},{1},{2}", this.x, this.y, this.z); }
        }
        public Vector ToVector
        {
            get { return new Vector(x, y, z); }
        }
        public Point2D ToPoint2D
        {
            // Drops z and Bulge.
            get { return new Point2D(this.x, this.y); }
        }
        public bool IsArc
        {
            get { return !Common.Types.Constants.Equals(this.Bulge, 0.0); }
        }
        #endregion

        public Point3D(double xval, double yval, double zval, double bulge)
        {
            xValue = xval; yValue = yval; zValue = zval;
            this.bulge = bulge;
        }

        /// <summary>
        /// Bulge defaults to 0.
        /// </summary>
        public Point3D(double xval, double yval, double zval) : this(xval, yval, zval, 0.0) { }
        public Point3D(Point3D pt) : this(pt.x, pt.y, pt.z, pt.Bulge) { }
        /// <summary>
        /// Places the 2D point on z = 0 with no bulge.
        /// </summary>
        public Point3D(Point2D pt) : this(pt.x, pt.y, 0.0) { }

        public bool IsValid()
        {
            // Only NaN makes a point invalid; infinite coordinates still pass.
            if (double.IsNaN(x) || double.IsNaN(y) || double.IsNaN(z)) return false;
            return true;
        }

        public Point3D Clone()
        {
            return new Point3D(this);
        }

        /// <summary>
        /// Mutates this instance and returns a copy of it; if it is called on a struct read from a
        /// property or collection element, the change lands on a temporary copy.
        /// </summary>
        public Point3D ChangeValue(double xvalue, double yvalue, double zvalue)
        {
            xValue = xvalue;
            yValue = yvalue;
            zValue = zvalue;
            return this;
        }

        public Point3D ChangeXValue(double xvalue)
        {
            xValue = xvalue;
            return this;
        }

        public Point3D ChangeYValue(double yvalue)
        {
            yValue = yvalue;
            return this;
        }

        public Point3D ChangeZValue(double zvalue)
        {
            zValue = zvalue;
            return this;
        }

        /// <summary>
        /// Returns a new point and leaves this one unchanged; OffsetMe is the in-place form.
        /// </summary>
        public Point3D Offset(double xdist, double ydist, double zdist)
        {
            return new Point3D(x + xdist, y + ydist, z + zdist, this.Bulge);
        }
        public Point3D OffsetX(double xdist)
        {
            return new Point3D(x + xdist, y, z, this.Bulge);
        }
        public Point3D OffsetY(double ydist)
        {
            return new Point3D(x, y + ydist, z, this.Bulge);
        }
        public Point3D OffsetZ(double zdist)
        {
            return new Point3D(x, y, z + zdist, this.Bulge);
        }
        /// <summary>
        /// Changes this instance through the property setters and returns a copy; the rotation
        /// methods use this to shift their local clone in place.
        /// </summary>
        public Point3D OffsetMe(double xdist, double ydist, double zdist)
        {
            this.x += xdist;
            this.y += ydist;
            this.z += zdist;
            return this;
        }
        /// <summary>
        /// Moves by dist times each vector component, so the step equals dist only for a unit
        /// vector; e.g. (0,0,0) with (0,1,0) and dist 5 gives (0,5,0).
        /// </summary>
        public Point3D Moved(Vector vector, double dist)
        {
            return new Point3D(x + vector.x * dist, y + vector.y * dist, z + vector.z * dist, Bulge);
        }
        public double GetDistance(Point3D Pt)
        {
            // Euclidean distance, e.g. (0,0,0) to (3,4,0) is 5.
            return Math.Sqrt(Math.Pow(this.x - Pt.x, 2) + Math.Pow(this.y - Pt.y, 2) + Math.Pow(this.z - Pt.z, 2));
        }
        public double Distance(Point3D Pt)
        {
            return GetDistance(Pt);
        }
        public Point2D GetPoint2D(Plane3D plane)
        {
            // Converts through the plane's GetCoord and keeps the x and y of the result.
            return plane.GetCoord(this).ToPoint2D;
        }

        /// <summary>
        /// 현재 Point를 다른 Point와 연결할 arc의 Bulge값을 지정.
        /// </summary>
        public Point3D SetBulge(double bulge)
        {
            this.Bulge = bulge;
            return this;
        }
        /// <summary>
        /// Mirrors in place: horizontal negates x, vertical negates y, and any other enum value
        /// leaves the point as it is.
        /// </summary>
        public void FlipTransForm(FlipTransformType flipType)
        {
            switch(flipType)
            {
                case FlipTransformType.FlipHorizontal:
                    ChangeValue(-1 * x, y, z);
                    break;
                case FlipTransformType.FlipVertical:
                    ChangeValue(x, -1 * y, z);
                    break;
            }
        }

        #region ScaleTransform
        public void ScaleTransform(double scaleX, double scaleY, double scaleZ)
        {
            // Written as not-all-positive, so zero, negative and NaN factors all throw.
            if (!(scaleX > 0 && scaleY > 0 && scaleZ > 0))
                throw new System.Exception("Scale value must be positive.");
            
            this.xValue *= scaleX;
            this.yValue *= scaleY;
            this.zValue *= scaleZ;
        }

        /// <summary>
        /// Same rule as the three-factor form, but this overload also returns a copy of the scaled
        /// point.
        /// </summary>
        public Point3D ScaleTransform(double scale)
        {
            if (!(scale > 0))
                throw new System.Exception("Scale value must be positive.");
            
            this.xValue *= scale;
            this.yValue *= scale;
            this.zValue *= scale;
            return this;
        }
        #endregion

        #region RotateTransform
        public Point3D RotateTransformByXaxis(Point3D origin, double radian)
        {
            // Works on a clone so this point stays unchanged: shift so the origin's y and z become
            // zero, rotate in the YZ plane, then shift back; x and Bulge carry over. E.g. (0,1,0)
            // by π/2 about the origin gives about (0,0,1).
            var newPoint = Clone();
            newPoint.OffsetMe(0, -origin.y, -origin.z);

            double y = (newPoint.y * Math.Cos(radian)) - (newPoint.z * Math.Sin(radian));
            double z = (newPoint.y * Math.Sin(radian)) + (newPoint.z * Math.Cos(radian));

            var retPoint = new Point3D(newPoint.x, y, z, this.Bulge);
            return retPoint.OffsetMe(0, origin.y, origin.z);
        }
        public Point3D RotateTransformByYaxis(Point3D origin, double radian)
        {
            var newPoint = Clone();
            newPoint.OffsetMe(-origin.x, 0, -origin.z);

            // For a positive angle this turns Z toward X, the right-hand sense of the X and Z
            // turns.
            double x = (newPoint.x * Math.Cos(radian)) + (newPoint.z * Math.Sin(radian));
            double z = -(newPoint.x * Math.Sin(radian)) + (newPoint.z * Math.Cos(radian));

            var retPoint = new Point3D(x, newPoint.y, z, this.Bulge);
            return retPoint.OffsetMe(origin.x, 0, origin.z);
        }
        public Point3D RotateTransformByZaxis(Point3D origin, double radian)
        {
            // Same shift, rotate and shift-back pattern in the XY plane; (1,0,0) by π/2 gives
            // about (0,1,0), a counterclockwise turn seen from +z.
            var newPoint = Clone();
            newPoint.OffsetMe(-origin.x, -origin.y, 0);

            double x = (newPoint.x * Math.Cos(radian)) - (newPoint.y * Math.Sin(radian));
            double y = (newPoint.x * Math.Sin(radian)) + (newPoint.y * Math.Cos(radian));

            var retPoint = new Point3D(x, y, newPoint.z, Bulge);
            return retPoint.OffsetMe(origin.x, origin.y, 0);
        }

        /// <summary>
        /// Rotates about the global origin.
        /// </summary>
        public Point3D RotateTransformByXaxis(double radian)
        {
            return RotateTransformByXaxis(new Point3D(0, 0, 0), radian);
        }
        public Point3D RotateTransformByYaxis(double radian)
        {
            return RotateTransformByYaxis(new Point3D(0, 0, 0), radian);
        }
        public Point3D RotateTransformByZaxis(double radian)
        {
            return RotateTransformByZaxis(new Point3D(0, 0, 0), radian);
        }
        #endregion
        public Vector ConvertToVector()
        {
            return new Vector(x, y, z);
        }
        /// <summary>
        /// Inclusive axis-aligned box test with corners in any order, e.g. (1,1,1) is within
        /// (2,0,2) and (0,2,0).
        /// </summary>
        public bool IsWithin(Point3D pt1, Point3D pt2)
        {
            return (this.x >= Math.Min(pt1.x, pt2.x)) && (this.x <= Math.Max(pt1.x, pt2.x))
                && (this.y >= Math.Min(pt1.y, pt2.y)) && (this.y <= Math.Max(pt1.y, pt2.y))
                && (this.z >= Math.Min(pt1.z, pt2.z)) && (this.z <= Math.Max(pt1.z, pt2.z));
        }

        #region operator overload
        /// <summary>
        /// Component-wise sum that keeps the left point's Bulge; the subtraction operator follows
        /// the same rule.
        /// </summary>
        public static Point3D operator +(Point3D pt1, Point3D pt2)
        {
            return new Point3D(pt1.x + pt2.x, pt1.y + pt2.y, pt1.z + pt2.z, pt1.Bulge);
        }
        public static Point3D operator -(Point3D pt1, Point3D pt2)
        {
            return new Point3D(pt1.x - pt2.x, pt1.y - pt2.y, pt1.z - pt2.z, pt1.Bulge);
        }
        public static Point3D operator +(Point3D pt, Vector vector)
        {
            return new Point3D(pt.x + vector.x, pt.y + vector.y, pt.z + vector.z, pt.Bulge);
        }
        /// <summary>
        /// Reuses pt + vector, so the point's Bulge is kept whichever side the point is on.
        /// </summary>
        public static Point3D operator +(Vector vector, Point3D pt)
        {
            return new Point3D(pt + vector);
        }
        public static Point3D operator -(Point3D pt, Vector vector)
        {
            return new Point3D(pt.x - vector.x, pt.y - vector.y, pt.z - vector.z, pt.Bulge);
        }
        public static Point3D operator *(Point3D pt, double arg)
        {
            return new Point3D(pt.x * arg, pt.y * arg, pt.z * arg, pt.Bulge);
        }
        public static Point3D operator *(double arg, Point3D pt1)
        {
            return pt1 * arg;
        }
        public static Point3D operator /(Point3D pt1, double arg)
        {
            // Divisors smaller in magnitude than tolerance throw; otherwise it multiplies by the
            // reciprocal, e.g. (2,4,6) / 2 becomes (2,4,6) * 0.5 = (1,2,3).
            if (Math.Abs(arg) < tolerance)
            {
                throw new Exception("Error in Math. operation of Point3D.\n" + "The denominator must not be Zero!");
            }
            return pt1 * (1.0 / arg);
        }
        /// <summary>
        /// The ~ operator returns the length from the origin, e.g. ~(3,4,0) is 5.
        /// </summary>
        public static double operator ~(Point3D pt)     // Norm
        {
            return Math.Sqrt(pt.x * pt.x + pt.y * pt.y + pt.z * pt.z);
        }

        /// <summary>
        /// 두 Point3D를 비교한다. 절대 오차는 Point3D.tolerance를 사용한다.
        /// </summary>
        public static bool operator ==(Point3D pt1, Point3D pt2)
        {
            return pt1.Equals(pt2);
        }
        /// <summary>
        /// 두 Point3D를 비교한다. 절대 오차는 Point3D.tolerance를 사용한다.
        /// </summary>
        public static bool operator !=(Point3D pt1, Point3D pt2)
        {
            return !pt1.Equals(pt2);
        }
        #endregion
        /// <summary>
        /// 객체의 값이 원점일 경우 true를 반환
        /// </summary>
        public bool IsNull
        {
            // True when every coordinate is within tolerance of zero, whatever the Bulge.
            get { return this.Equals(new Point3D(0, 0, 0)); }
        }
        /// <summary>
        /// 두 Point3D를 비교한다. 절대 오차는 Point3D.tolerance를 사용한다.
        /// </summary>
        public override bool Equals(object o)
        {
            // Casts o directly, so an argument that is not a Point3D throws InvalidCastException
            // instead of returning false.
            if (o == null)
                return false;
            
            // Each axis must differ by strictly less than tolerance: points 9e-7 apart on one axis
            // are equal, points 1e-6 apart are not.
            if (Math.Abs(((Point3D)o).x - x) < tolerance)
                if (Math.Abs(((Point3D)o).y - y) < tolerance)
                    if (Math.Abs(((Point3D)o).z - z) < tolerance)
                        return true;
            
            return false;
        }
        /// <summary>
        /// Same per-axis test as Equals(object, double), with z ignored.
        /// </summary>
        public bool Equal2D(object o, double tolerance)
        {
            if (o == null)
                return false;
            
            if (Math.Abs(((Point3D)o).x - x) < tolerance)
                if (Math.Abs(((Point3D)o).y - y) < tolerance)
                    return true;
            
            return false;
        }
        /// <summary>
        /// 두 Point3D를 비교한다. 절대 오차는 주어진 tolerance를 사용한다.
        /// </summary>
        public bool Equals(object o, double tolerance)
        {
            if (o == null)
                return false;

            if (Math.Abs(((Point3D)o).x - x) < tolerance)
                if (Math.Abs(((Point3D)o).y - y) < tolerance)
                    if (Math.Abs(((Point3D)o).z - z) < tolerance)
                        return true;

            return false;
        }

        public override int GetHashCode()
        {
            // Built from the ToString text, so it depends on the printed x, y and z and not on
            // Bulge.
            return this.ToString().GetHashCode();
        }
        
        public override string ToString()
        {
            // Format is "(x,y,z)", e.g. "(1,2,3)"; Bulge is not shown.
            return "(" + x.ToString() + "," + y.ToString() + "," + z.ToString() + ")";
        }
        public string ToString(string format)
        {
            return "(" + x.ToString(format) + "," + y.ToString(format) + "," + z.ToString(format) + ")";
        }

        #region Tolerance
        /// <summary>
        /// Absolute per-axis tolerance used by Equals, the == and != operators, IsNull and the
        /// division guard.
        /// </summary>
        public const double tolerance = 1.0e-6;
        #endregion
    }
}
