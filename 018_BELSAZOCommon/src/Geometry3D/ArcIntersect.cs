/*
 * Holds an arc as a centre point and two end points, plus two length fields that are stored and
 * copied but not otherwise used here. Radius and arc length are recomputed from the points on each
 * read. Move returns a shifted copy, and every conversion builds an Arc3D from Cent, Pnt1 and Pnt2
 * in that order.
 */
using System;
using BELSAZO.Common.Geometry2D;
namespace BELSAZO.Common.Geometry3D
{
  public struct ArcIntersect
    {
        public Point3D Pnt1;//intersection with 1 axis
        public Point3D Pnt2;// intersection with 2nd axis
        public Point3D Cent;

        public double Len1;
        public double Len2;

       
        /// <summary>
        /// The radius of the arc
        /// </summary>
        public double Radius
        {
            get
            {

                // The distance to Pnt2 is not checked, so the result depends on Pnt1 alone.
                return Cent.GetDistance(Pnt1);
   
            }
        }
        public double ArcLen
        {
            get
            {

                double angle = GeometricOperations.GetAngle(new Vector(Cent,Pnt1), new Vector(Cent,Pnt2));
                // Uses that angle directly: for a 60-degree angle and radius 2,
                // 2*PI*2*(60/360) gives about 2.09. If the angle is negative, its sign is
                // dropped.
                double len = 2 * Math.PI * Radius * (Math.Abs(angle) * 180 / Math.PI) / 360;
                return len;

            }
        }


        public Arc3D ToArc3D
        {
            get
            { 
                return new Arc3D(Cent,Pnt1,Pnt2);
            }
        }

        public Arc2D ToArc2D
        {
            get
            {

                return new Arc3D(Cent, Pnt1, Pnt2).ToArc2D;
            }
        }


       
       
        /// <summary>
        /// A struct constructor must assign every field, so both lengths start at zero.
        /// </summary>
        public ArcIntersect(Point3D cent, Point3D pnt1, Point3D pnt2)
        {
            this.Cent = cent;
            this.Pnt1 = pnt1;
            this.Pnt2 = pnt2;
            this.Len1 = 0;
            this.Len2 = 0;
        }
        public ArcIntersect Move(Vector vector)

        {
            // Builds a new value rather than changing this one; each point is shifted by the full
            // vector (factor 1), and both lengths are copied unchanged.
            ArcIntersect cpy = new ArcIntersect();
            cpy.Pnt1 = Pnt1.Moved(vector, 1);
            cpy.Pnt2 = Pnt2.Moved(vector, 1);
            cpy.Cent = Cent.Moved(vector, 1);
            cpy.Len1 = this.Len1;
            cpy.Len2 = this.Len2;
            return cpy;
           
           
               
        }


            


        public Arc2D GetArc2D(Plane3D plane)
        {
            return new Arc3D(Cent, Pnt1,Pnt2).GetArc2D(plane);

        }

    }
    
}
