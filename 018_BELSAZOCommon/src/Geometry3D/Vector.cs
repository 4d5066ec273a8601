/*
 * Represents a mutable three-component vector for 3D geometry. It can be built from coordinates or
 * from the difference of two points, and offers the usual arithmetic as operators, normalisation,
 * the cross product and quarter turns in the xy-plane. Equality is approximate: components are
 * compared within a fixed tolerance, and == and != both go through that comparison. Conversions to
 * Point3D and Vector2D copy the components, and the Vector2D one drops z.
 */
using System;

using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common.Geometry3D
{
    /// <summary>
    /// A structure that represents the Vector Class
    /// </summary>
    [Serializable]
    public struct Vector
    {
        #region Private Member 
        /// <summary>
        /// Shared threshold for Equals and for rejecting a zero-length vector in Normalize; it is
        /// public, so callers can read the same value.
        /// </summary>
        public const double tolerance = 0.000001;  

        private double xValue;
        private double yValue;
        private double zValue;
       
      
        #endregion

        #region Public Properties

        public double x
        {
            set {  xValue = value; }
            get { return xValue; }
        }
        public double y
        {
            set { yValue = value; }
            get { return yValue; }
        }
        public double z
        {
            set { zValue = value; }
            get { return zValue; }
        }
        /// <summary>
        /// Both turn a quarter turn about the z axis and leave z as it is; see Rotate90.
        /// </summary>
        public Vector RotateL90
        {
            get { return Vector.Rotate90(this, true); }
        }
        public Vector RotateR90
        {
            get { return Vector.Rotate90(this, false); }
        }

        public Point3D ToPoint3D
        {
            get
            {
                return new Point3D(this.x, this.y, this.z);
            }
        }

        public Vector2D ToVector2D
        {
            get
            {
                return new Vector2D(this.x, this.y);
            }
        }

        public static Vector PosXAxis
        {
            get
            {
                return new Vector(1, 0, 0);
            }
        }

        public static Vector PosYAxis
        {
            get
            {
                return new Vector(0, 1, 0);
            }
        }

        public static Vector PosZAxis
        {
            get
            {
                return new Vector(0, 0, 1);
            }
        }

        public static Vector NegXAxis
        {
            get
            {
                return new Vector(-1, 0, 0);
            }
        }

        public static Vector NegYAxis
        {
            get
            {
                return new Vector(0, -1, 0);
            }
        }

        public static Vector NegZAxis
        {
            get
            {
                return new Vector(0, 0, -1);
            }
        }
        #endregion

        #region Constructors
        public Vector(double xval, double yval, double zval)
        {
            this.xValue = xval;
            this.yValue = yval;
            this.zValue = zval;
           
        }


        public Vector(Vector pt)
        {
            this.xValue = pt.x;
            this.yValue = pt.y;
            this.zValue = pt.z;
            

        }

        /// <summary>
        /// Points from pt1 to pt2: from (1,1,0) to (4,5,0) gives (3,4,0).
        /// </summary>
        public Vector(Point3D pt1, Point3D pt2)
        {
            xValue = pt2.x - pt1.x;
            yValue = pt2.y - pt1.y;
            zValue = pt2.z - pt1.z;

        }

        /// <summary>
        /// Overwrites this value's components and returns a copy of the result; if it is called on
        /// a temporary copy, such as a value read from a property, the change is lost with that
        /// copy.
        /// </summary>
        public Vector ChageValue(double xval, double yval, double zval)
        {
            xValue = xval;
            yValue = yval;
            zValue = zval;
            return this;
        }

        public Vector Clone()
        {
            return new Vector(xValue, yValue, zValue);
        }

       
        #endregion

        #region Public Methods
        /// <summary>
        /// Get the norm or absolute value for a vector
        /// </summary>
        /// <returns></returns>
        public double AbsoluteValue
        {
            get
            {
                return Math.Sqrt(this.x * this.x + this.y * this.y + this.z * this.z);
            }
        }
        /// <summary>
        /// Normalize a vector
        /// </summary>
        /// <returns></returns>
        public Vector Normalize
        {
            get
            {

                double norm = this.AbsoluteValue;


                // A zero or near-zero length (below 1e-6) has no direction, so this throws instead
                // of dividing.
                if (Math.Abs(norm) < tolerance)
                {
                    throw new System.Exception("Cannot normalize Zero vector!");
                }

                // Short vectors are scaled up by 1e6 and normalised again before dividing:
                // (0.3,0.4,0) has length 0.5, becomes (300000,400000,0) with length 500000, and
                // returns (0.6,0.8,0). Because the length here is at least 1e-6, the scaled length
                // is at least about 1, so the recursion normally ends after one more pass.
                if (Math.Abs(norm) < 1.0)
                {
                    double scale = 1000000.0;
                    return (this * scale).Normalize;


                }
                return new Vector(this.x / norm, this.y / norm, this.z / norm);
            }
        }

        public Point3D ConvertToPoint3D()
        {
            return new Point3D(this.x, this.y, this.z);
        }

        /// <summary>
        /// Compute the cross produce of two vectors
        /// </summary>
        /// <param name="b"></param>
        /// <returns></returns>
        public Vector VectorProduct(Vector b)
        {            
            // Right-handed cross product: PosXAxis with PosYAxis gives (0*0-0*1, 0*0-1*0, 1*1-0*0)
            // = (0,0,1), the z axis.
            return new Vector(y * b.z - z * b.y, z * b.x - x * b.z, x * b.y - y * b.x);
        }

       

        public Vector Move(Vector b)
        {
            return new Vector(this.x + b.x, this.y + b.y, this.z + b.z);
        }


        #endregion
        /// <summary>
        /// Return the rotated 90 deg vector
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        static public Vector Rotate90(Vector v,bool bLeft)
        {
            // Left turns counter-clockwise in the xy-plane and right turns clockwise: (1,0,5)
            // becomes (0,1,5) turning left and (0,-1,5) turning right.
            if(bLeft)
                return new Vector(-v.y, v.x, v.z);

            return new Vector(v.y, -v.x, v.z);            
        }
        
        #region Overloaded Operators
        /// <summary>
        /// Overloaded addition operator
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <returns></returns>
        public static Vector operator +(Vector pt1, Vector pt2)
        {
            return new Vector(pt1.x + pt2.x, pt1.y + pt2.y, pt1.z + pt2.z);
        }

        public static Vector operator -(Vector pt1, Vector pt2)
        {
            return new Vector(pt1.x - pt2.x, pt1.y - pt2.y, pt1.z - pt2.z);
        }

        public static Vector operator -(Vector pt)
        {
            return new Vector(-pt.x, -pt.y, -pt.z);
        }

        /// <summary>
        /// Vector times vector is the dot product and returns a scalar; vector times number scales
        /// each component.
        /// </summary>
        public static double operator *(Vector pt1, Vector pt2)
        {
            return (pt1.x * pt2.x + pt1.y * pt2.y + pt1.z * pt2.z);
        }

        public static Vector operator *(Vector pt1, double scale)
        {
            return new Vector(pt1.x * scale, pt1.y * scale, pt1.z * scale);
        }

        public static Vector operator *(double scale, Vector pt1)
        {
            return pt1 * scale;
        }

        /// <summary>
        /// ^ is the cross product and ~ is the length, the same value as AbsoluteValue.
        /// </summary>
        public static Vector operator ^(Vector pt1, Vector pt2)
        {
            return pt1.VectorProduct(pt2);
        }

        public static double operator ~(Vector pt)
        {
            return Math.Sqrt(pt.x * pt.x + pt.y * pt.y + pt.z * pt.z);
        }

        /// <summary>
        /// Uses the tolerance-based Equals below, so vectors whose components each differ by less
        /// than 1e-6 compare equal.
        /// </summary>
        public static bool operator ==(Vector pt1, Vector pt2)
        {
            return pt1.Equals(pt2);
        }

        public static bool operator !=(Vector pt1, Vector pt2)
        {
            return !pt1.Equals(pt2);
        }


        /// <summary>
        /// Operator for Equality
        /// </summary>
        /// <param name="o"></param>
        /// <returns></returns>
        public override bool Equals(object o)
        {
            if (o == null)
                return false;

            // Each component must differ by strictly less than tolerance: (0,0,0) equals
            // (0.0000005,0,0) but not (0.000001,0,0).
            if (Math.Abs(((Vector)o).x - this.x) < tolerance)
                if (Math.Abs(((Vector)o).y - this.y) < tolerance )
                    if (Math.Abs(((Vector)o).z - this.z) < tolerance)
                    return true;

            return false;
        }
        /// <summary>
        /// The same test with a tolerance chosen by the caller; inside this method the parameter
        /// hides the constant of the same name.
        /// </summary>
        public bool Equals(object o, double tolerance) // equal if each component differs by less than tolerance
        {
            if (o == null)
                return false;

            if (Math.Abs(((Vector)o).x - this.x) < tolerance)
                if (Math.Abs(((Vector)o).y - this.y) < tolerance)
                    if (Math.Abs(((Vector)o).z - this.z) < tolerance)
                        return true;

            return false;
        }

        /// <summary>
        /// Returns the Hash code for this class
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Hashes the text form built by ToString, so the hash follows the exact printed
            // components.
            return this.ToString().GetHashCode();
        }

        /// <summary>
        /// Converts the class to string
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Components are joined using the current culture's number formatting, for example
            // (1,0,-2).
            return "(" + x + "," + y + "," + z + ")";
        }
        #endregion
    }
}
