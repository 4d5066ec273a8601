using System;
using System.IO;
using System.Windows.Forms;

namespace BELSAZO.Common.Geometry2D
{
    /// <summary>
    /// Mutable value type: Scale, Offset, Offset variants and OffsetAngle change the fields of the
    /// instance they are called on and also return a copy, while the operators and Rotate build new
    /// points. Equality compares each axis within a tolerance, 0.01 unless one is passed.
    /// </summary>
    public struct Point2D 
    {
        private double xValue;
        public double x
        {
            get
            {
                return xValue;
            }
            set
            {
                xValue = value;
            }
        }

        private double yValue;
        public double y
        {
            get
            {
                return yValue;
            }
            set
            {
                yValue = value;
            }
        }
        public Vector2D ToVector
        {
            get
            {
                return new Vector2D(x, y);
            }
        }

        /// <summary>
        /// The point sits in the z = 0 plane; the constructor taking a Point3D drops z again.
        /// </summary>
        public BELSAZO.Common.Geometry3D.Point3D ToPoint3D
        {
            get
            {
                return new BELSAZO.Common.Geometry3D.Point3D(x, y, 0);
            }
        }

        public Point2D(double xval,double yval)
        { 
            this.xValue=xval;
            this.yValue=yval;
        }

        public Point2D(Point2D pt) : this(pt.x, pt.y) { }
        
        public Point2D(BELSAZO.Common.Geometry3D.Point3D pt) : this(pt.x, pt.y) { }


        /// <summary>
        /// Euclidean distance, for example (0,0) to (3,4) gives 5.
        /// </summary>
        public double Distance(Point2D pnt)
        {
        return Math.Sqrt(Math.Pow(this.x-pnt.x,2)+Math.Pow(this.y-pnt.y,2));
        }

        public void SetValue(double xvalue,double yvalue)
        {
        this.xValue=xvalue;
        this.yValue=yvalue;
        }

        /// <summary>
        /// Returns Normalize applied to the offset from this point to pos2, so the result points
        /// from this toward pos2.
        /// </summary>
        public Vector2D GetVector(Point2D pos2)
        {
            return new Vector2D(pos2.x-this.x, pos2.y-this.y).Normalize();
        }

        /// <summary>
        /// Uses the 0.01 tolerance, so (0.005, -0.01) also counts as the origin.
        /// </summary>
        public bool IsNull
        {
            get
            {
               return Equals(new Point2D(0, 0));
            }
        }


        /// <summary>
        /// Each axis is checked on its own with an inclusive bound, not the straight-line distance.
        /// With epsilon 0.01, (0,0) and (0.01,0.01) are equal though they lie about 0.014 apart.
        /// </summary>
        public bool Equals(Point2D o, double epsilon)
        {
            if (Math.Abs(o.x - this.x) <= epsilon && Math.Abs(o.y - this.y) <= epsilon)
            {
                return true;
            }
            return false;
        }


        /// <summary>
        /// equals for the Point2D
        /// </summary>
        /// <param name="o">The o.</param>
        public bool Equals(Point2D o)
        {
            return Equals(o,0.01);
        }

        public override bool Equals(object o)
        {
            return this.Equals(o,0.01);
        }

        /// <summary>
        /// Anything that is not exactly a Point2D, including a Vector2D with the same values,
        /// compares unequal.
        /// </summary>
        public bool Equals(object o, double epsilon)
        {
            if (o == null)
                return false;

            if (o.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Point2D"))
                return false;

            return this.Equals((Point2D)o, epsilon);
        }

        public override int GetHashCode()
        {
            // Equality uses a tolerance, so any hash taken from the coordinates could differ for
            // points that compare equal. All points therefore share one hash code.
            return 0;
        }



        /// <summary>
        /// Orders by x first and uses y only when the x values are exactly equal. (1,5) against
        /// (1,7) gives true, and two identical points give false.
        /// </summary>
        public static bool IsLeftPoint(Point2D pt1, Point2D pt2)//need not to check whether overlapped
        {
            if (pt1.x < pt2.x) { return true; }
            if (pt1.x > pt2.x) { return false; }
            if (pt1.y < pt2.y) { return true; }
            return false;
        }

        public static implicit operator double[](Point2D pt)
        {
            double[] buff = new double[2];
            buff[0] = pt.x;
            buff[1] = pt.y;
            return buff;
        }


        /// <summary>
        /// Accepts arrays of two or three elements and ignores a third, so an (x, y, z) array loses
        /// z.
        /// </summary>
        public static explicit operator Point2D(double[] dArr)        
        {
            if (dArr.Length >= 2 && dArr.Length <= 3)
            {
                return new Point2D(dArr[0], dArr[1]);
            }
            else
            {
                throw (new Exception("Can not transform " + dArr.ToString() + " into Point2D"));
            }
        }

        public static Point2D operator +(Point2D pt, Vector2D vector)
        {
            return new Point2D(pt.x + vector.x, pt.y + vector.y);
        }
        public static Point2D operator +(Vector2D vector, Point2D pt)
        {
            return pt + vector;
        }
        public static Point2D operator +(Point2D pt1, Point2D pt2)
        {
            return new Point2D(pt1.x + pt2.x, pt1.y + pt2.y);
        }
        public static Point2D operator -(Point2D pt, Vector2D vector)
        {
            return new Point2D(pt.x - vector.x, pt.y - vector.y);
        }
        public static Vector2D operator -(Point2D pt1, Point2D pt2)
        {
            return new Vector2D(pt1.x - pt2.x, pt1.y - pt2.y);
        }
        public static Point2D operator *(Point2D pt1, double arg)
        {
            return new Point2D(pt1.x * arg, pt1.y * arg);
        }
        public static Point2D operator *(double arg, Point2D pt1)
        {
            return pt1 * arg;
        }
        public static Point2D operator /(Point2D pt1, double arg)
        {
            // Any divisor whose magnitude is under 0.01 is rejected, so dividing by 0.005 throws
            // even though the result would be finite.
            if (Math.Abs(arg) < 0.01)
            {
                throw (new ArgumentException("Error in Math. operation of Point2D.\nThe denominator must not be Zero!"));
            }
            return new Point2D(pt1.x / arg, pt1.y / arg);
        }
        /// <summary>
        /// Both operators use the 0.01 tolerance of Equals, not exact comparison.
        /// </summary>
        public static bool operator ==(Point2D pt1, Point2D pt2)
        {
            return pt1.Equals(pt2);
        }
        public static bool operator !=(Point2D pt1, Point2D pt2)
        {
            return !pt1.Equals(pt2);
        }
        /// <summary>
        /// Length of the point taken as a vector from the origin, for example ~(3,4) is 5.
        /// </summary>
        public static double operator ~(Point2D pt)
		{
			return Math.Sqrt(pt.x*pt.x + pt.y*pt.y );
        }



        /// <summary>
        /// Scaling is about the origin, so (2,3) with factor 2 becomes (4,6).
        /// </summary>
        public Point2D Scale(double factor)
        {
            x *= factor;
            y *= factor;

            return this;
        }


        public Point2D Rotate(Point2D pivot, double rad)
        {
            return Rotate(pivot,Vector2D.GetVector(rad));
        }

        /// <summary>
        /// Moves the point into pivot-relative coordinates, turns that offset with RotateL and adds
        /// the pivot back, so the pivot stays fixed.
        /// </summary>
        public Point2D Rotate(Point2D pivot, Vector2D ang)
        {
            Vector2D pt = this - pivot;
            pt = pt.RotateL(ang);
            return pt + pivot;
        }

        /// <summary>
        /// Adds twice the offset to the point that GetNormalPos gives for this point. That point
        /// therefore ends up midway between the original and the result.
        /// </summary>
        public Point2D GetMirror(Line2D mrLine)
        {
            Point2D dropPoint = mrLine.GetNormalPos(this);
            return this + (dropPoint - this) * 2d;
        }

        

        public Point2D Offset(double xdist, double ydist)
        {
            x += xdist;
            y += ydist;

            return this;
        }
        /// <summary>
        /// Keeps the position relative to baseCent, scales it and re-anchors it at desCent. Point
        /// (3,4) with base (1,1), destination (10,10) and scale 2 gives offsets (4,6) and result
        /// (14,16).
        /// </summary>
        public Point2D Offset(Point2D baseCent,Point2D desCent,double scale)
        {
            double offsetX = (x - baseCent.x) * scale;
            double offsetY = (y - baseCent.y) * scale;

            x = desCent.x + offsetX;
            y = desCent.y + offsetY;
            return this;
        }

        /// <summary>
        /// The degree value is converted by MathTool.RAD and gives the direction from the positive
        /// x axis, along which the point moves dist.
        /// </summary>
        public Point2D OffsetAngle(double dist, double degree)
        {
            double rad = MathTool.RAD(degree);
            x += dist * Math.Cos(rad);
            y += dist * Math.Sin(rad);
            return this;
        }
        public Point2D OffsetX(double xdist) { return this.Offset(xdist, 0); }
        public Point2D OffsetY(double ydist) { return this.Offset(0, ydist); }
        

        
        
        /// <summary>
        /// Writes no parentheses and uses default formatting, unlike the overload that takes a
        /// format.
        /// </summary>
        public override string ToString()
        {
            return this.xValue.ToString() + "," + this.yValue.ToString();
        }

        public string ToString(string format)
        {
            return "(" + this.xValue.ToString(format) + "," + this.yValue.ToString(format) + ")";
        }



        /// <summary>
        /// Reads x and then y as doubles, the same order in which Write stores them. Changing
        /// either method alone breaks files written by the other.
        /// </summary>
        public static Point2D Read(BinaryReader myBinaryReader)
        {
            return new BELSAZO.Common.Geometry2D.Point2D()
            {
                x = myBinaryReader.ReadDouble(),
                y = myBinaryReader.ReadDouble()
            };
        }

        public void Write(BinaryWriter myBinaryWriter)
        {
            myBinaryWriter.Write(this.x);
            myBinaryWriter.Write(this.y);
        }


    }
}
