/*
 * Builds a planar eight-point outline: the constructor needs exactly eight points, requires points
 * 3 to 7 to lie on the plane through points 0, 1 and 2, and then stores that plane and the points.
 */
using System.Windows.Forms;

namespace BELSAZO.Common.Geometry3D
{
    public class Octagon3D : Geometry
    {

        private Point3DList outline;


        public override Point3DList Outline
        {
            // Returns a copy, so callers cannot change the stored outline; if construction failed,
            // the field is still null and an empty list comes back.
            get { return this.outline == null ? new Point3DList(new Point3D[0]) : this.outline.Clone(); }
        }

        public Octagon3D(Point3D[] octaPnts)
        {
            if (octaPnts == null || octaPnts.Length != 8)
            {
                MessageBox.Show("Error : Hexagon을 생성하기 위해서는 8개의 점이 필요합니다.");
                return;
            }

            try
            {
                Plane3D plane = new Plane3D(octaPnts[0], octaPnts[1], octaPnts[2]);

                // On any failed check the constructor shows a message and returns, leaving both
                // Plane and outline unset.
                if (!plane.Contain(octaPnts[3]) || !plane.Contain(octaPnts[4]) || !plane.Contain(octaPnts[5])
                    || !plane.Contain(octaPnts[6]) || !plane.Contain(octaPnts[7]))
                {
                    MessageBox.Show("Error : 8개의 점이 같은 Plane에 속하지 않습니다.");
                    return;
                }

                this.Plane = plane;
                this.outline = new Point3DList(octaPnts);
            }
            catch
            {
                MessageBox.Show("Error : Plane을 생성할 수 없습니다.");
            }
        }

        public Octagon3D(Point3DList octaPnts) : this(octaPnts.ExtractToPoint3DArray()) { }
    }
}
