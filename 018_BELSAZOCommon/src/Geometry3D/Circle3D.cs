/*
 * Holds a circle in a 3D plane as a cloned plane, a center and a radius; Outline starts at center
 * plus radius along the plane's X axis and samples the circle by passing an arc that starts and
 * ends at that point.
 */
namespace BELSAZO.Common.Geometry3D
{
    public class Circle3D : Geometry
    {
        public Point3D Center
        {
            get { return center; }
        }

        public double Radius
        {
            get { return radius; }
        }

        public override Point3DList Outline
        {
            get
            {
                Point3D spt = center + Plane.XAxis * radius;

                ArcIntersect tmpArci = new ArcIntersect(center, spt, spt);
                return MathRebar.GetArcPointsInPlane(tmpArci, 18);
            }
        }

        public Circle3D(Plane3D plane, Point3D centerPt, double radius)
        {
            // A null plane shows a message and returns early, leaving center as a new Point3D and
            // radius at 0.
            if (plane == null)
            {
                System.Windows.Forms.MessageBox.Show("Error : Plane is null.");
                return;
            }
            this.Plane = plane.Clone();
            this.center = centerPt;
            this.radius = radius;
        }

        #region private_membr

        private double radius;
        private Point3D center = new Point3D();
        #endregion
    }
}
