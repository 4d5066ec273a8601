/*
 * Provides bounding boxes for interference checks. AxisAlignedBox keeps a center and per-axis half
 * sizes and tests overlap one world axis at a time. OrientedBox adds a rotation matrix, whose
 * columns are read as the box's own axes, and tests overlap with a fifteen-axis separating axis
 * test. When an OrientedBox is asked about a plain AxisAlignedBox, the override wraps that box in
 * a default OrientedBox and runs the oriented test. All state sits in public fields that callers
 * set directly.
 */
using System;
using BELSAZO.Common;
using BELSAZO.Common.Geometry3D;

namespace BELSAZO.Common
{
    /// <summary> 간섭체크를 위한 Aligned BoundBox </summary>
    public class AxisAlignedBox
    {
        public Vector center;//3D position of the center of the box
        public Vector extents;//the three half sizes along the x, y and z dimensions
        public Vector direction;//The direction of the box (p1 - center)
        public double length;//The lenght of the main diagonal of the box
        public uint uintKey;//user key

        /// <summary>
        /// The default box is centered on the origin, and half sizes of 0.5 make it one unit long
        /// on each axis.
        /// </summary>
        public AxisAlignedBox()
        {
            center = new Vector(0, 0, 0);
            extents = new Vector(0.5, 0.5, 0.5);
            direction = new Vector(1, 0, 0);
            length = 1;
        }

        public AxisAlignedBox(AxisAlignedBox aabb)
        {
            center = aabb.center;
            extents = aabb.extents;
            length = aabb.length;
        }

        /// <summary> Detect if two boxes intersect </summary>
        public virtual bool intersects(AxisAlignedBox aabb)
        {
            // Two axis-aligned boxes overlap only when, on every axis, the distance between
            // centers is no larger than the sum of the half sizes, so touching faces count as
            // overlap. Example: centers at x = 0 and x = 1.5 with half sizes 0.5 and 1.0 give 1.5
            // <= 1.5, and the x test passes.
            Vector v = aabb.center - center;
            Vector T = aabb.extents + extents;
            return ((Math.Abs(v.x) <= T.x) &&
                    (Math.Abs(v.y) <= T.y) &&
                    (Math.Abs(v.z) <= T.z));
        }
    }

    /// <summary> 회전까지 포함한 BoundBox </summary>
    public class OrientedBox : AxisAlignedBox
    {
        public Matrix16 rotation;//Rotation of the box

        public OrientedBox()
        {
            length = 1;
            center = new Vector(0, 0, 0);
            extents = new Vector(0.5, 0.5, 0.5);
            direction = new Vector(1, 0, 0);
            rotation.Identity();
        }

        public OrientedBox(OrientedBox obb)
        {
            length = obb.length;
            center = obb.center;
            extents = obb.extents;
            rotation = obb.rotation;
            direction = obb.direction;
        }

        public OrientedBox(AxisAlignedBox aabb)
        {
            length = aabb.length;
            center = aabb.center;
            extents = aabb.extents;
            direction = aabb.direction;
            rotation.Identity();
        }

        /// <summary> Detect if two arbitrary oriented boxes intersect </summary>
        public bool intersects(OrientedBox obb)
        {
            // t is the offset between centers in world coordinates. T expresses t in this box's
            // frame by taking its dot product with each of the three rotation columns.
            Vector t = obb.center - center;
            Vector T = default(Vector);

            Vector[] r = new Vector[3];
            r[0] = rotation.GetColumn1st();
            r[1] = rotation.GetColumn2nd();
            r[2] = rotation.GetColumn3rd();

            T.x = t * r[0];
            T.y = t * r[1];
            T.z = t * r[2];

            Vector[] r1 = new Vector[3];
            r1[0] = obb.rotation.GetColumn1st();
            r1[1] = obb.rotation.GetColumn2nd();
            r1[2] = obb.rotation.GetColumn3rd();

            // r0[i,k] is the dot product of this box's axis i with the other box's axis k, which
            // is the other box's rotation as seen from this box. R holds the absolute values plus
            // 1E-06. When two edges are nearly parallel, their cross-product axis is close to
            // zero, and the added margin keeps rounding alone from reporting a separation on that
            // axis.
            double[,] r0 = new double[3, 3];
            double[,] R = new double[3, 3];
            double d, r1o, r1e;
            long i, k;
            for (i = 0; i < 3; i++)
                for (k = 0; k < 3; k++)
                {
                    r0[i, k] = r[i] * r1[k];
                    R[i, k] = 1E-06f + Math.Abs(r0[i, k]);
                }

            Vector e = extents;
            Vector e1 = obb.extents;

            // On each candidate axis, d is this box's projected radius, r1o is the other box's
            // projected radius, and r1e is the projected distance between centers. Any axis with
            // r1e > d + r1o proves the boxes are apart. The first three axes are this box's face
            // normals.
            d = e.x;
            r1o = e1.x * R[0, 0] + e1.y * R[0, 1] + e1.z * R[0, 2];
            r1e = (double)Math.Abs(T.x);
            if (r1e > d + r1o) return false;

            d = e.y;
            r1o = e1.x * R[1, 0] + e1.y * R[1, 1] + e1.z * R[1, 2];
            r1e = (double)Math.Abs(T.y);
            if (r1e > d + r1o) return false;

            d = e.z;
            r1o = e1.x * R[2, 0] + e1.y * R[2, 1] + e1.z * R[2, 2];
            r1e = (double)Math.Abs(T.z);
            if (r1e > d + r1o) return false;

            // The next three axes are the other box's face normals. Here its radius is a plain
            // half size, and the center offset is projected through column k of r0.
            d =  e.x * R[0, 0] + e.y * R[1, 0] + e.z * R[2, 0];
            r1o = e1.x;
            r1e = (double)Math.Abs(T.x * r0[0, 0] + T.y * r0[1, 0] + T.z * r0[2, 0]);
            if (r1e > d + r1o) return false;

            d = e.x * R[0, 1] + e.y * R[1, 1] + e.z * R[2, 1];
            r1o = e1.y;
            r1e = (double)Math.Abs(T.x * r0[0, 1] + T.y * r0[1, 1] + T.z * r0[2, 1]);
            if (r1e > d + r1o) return false;

            d = e.x * R[0, 2] + e.y * R[1, 2] + e.z * R[2, 2];
            r1o = e1.z;
            r1e = (double)Math.Abs(T.x * r0[0, 2] + T.y * r0[1, 2] + T.z * r0[2, 2]);
            if (r1e > d + r1o) return false;

            // The remaining nine axes are cross products of one axis from each box, taken in the
            // order 0x0, 0x1, 0x2, 1x0 and so on through 2x2.
            d = e.y * R[2, 0] + e.z * R[1, 0];
            r1o = e1.y * R[0, 2] + e1.z * R[0, 1];
            r1e = (double)Math.Abs(T.z * r0[1, 0] - T.y * r0[2, 0]);
            if (r1e > d + r1o) return false;

            d = e.y * R[2, 1] + e.z * R[1, 1];
            r1o = e1.x * R[0, 2] + e1.z * R[0, 0];
            r1e = (double)Math.Abs(T.z * r0[1, 1] - T.y * r0[2, 1]);
            if (r1e > d + r1o) return false;

            d = e.y * R[2, 2] + e.z * R[1, 2];
            r1o = e1.x * R[0, 1] + e1.y * R[0, 0];
            r1e = (double)Math.Abs(T.z * r0[1, 2] - T.y * r0[2, 2]);
            if (r1e > d + r1o) return false;

            d = e.x * R[2, 0] + e.z * R[0, 0];
            r1o = e1.y * R[1, 2] + e1.z * R[1, 1];
            r1e = (double)Math.Abs(T.x * r0[2, 0] - T.z * r0[0, 0]);
            if (r1e > d + r1o) return false;

            d = e.x * R[2, 1] + e.z * R[0, 1];
            r1o = e1.x * R[1, 2] + e1.z * R[1, 0];
            r1e = (double)Math.Abs(T.x * r0[2, 1] - T.z * r0[0, 1]);
            if (r1e > d + r1o) return false;

            d = e.x * R[2, 2] + e.z * R[0, 2];
            r1o = e1.x * R[1, 1] + e1.y * R[1, 0];
            r1e = (double)Math.Abs(T.x * r0[2, 2] - T.z * r0[0, 2]);
            if (r1e > d + r1o) return false;

            d = e.x * R[1, 0] + e.y * R[0, 0];
            r1o = e1.y * R[2, 2] + e1.z * R[2, 1];
            r1e = (double)Math.Abs(T.y * r0[0, 0] - T.x * r0[1, 0]);
            if (r1e > d + r1o) return false;

            d = e.x * R[1, 1] + e.y * R[0, 1];
            r1o = e1.x * R[2, 2] + e1.z * R[2, 0];
            r1e = (double)Math.Abs(T.y * r0[0, 1] - T.x * r0[1, 1]);
            if (r1e > d + r1o) return false;

            d = e.x * R[1, 2] + e.y * R[0, 2];
            r1o = e1.x * R[2, 1] + e1.y * R[2, 0];
            r1e = (double)Math.Abs(T.y * r0[0, 2] - T.x * r0[1, 2]);
            if (r1e > d + r1o) return false;

            // No axis separated the boxes, so they overlap. Example: two unrotated unit boxes
            // whose centers are 2 apart on x already fail the first test, because 2 > 0.5 + 0.5.
            return true;
        }

        public override bool intersects(AxisAlignedBox aabb)
        {
            // The cast selects the oriented overload. Without it, this call would resolve to this
            // same override and recurse.
            if (aabb is OrientedBox) return intersects((OrientedBox)aabb);
            // The rotation comes from the parameterless constructor. Only center, extents and key
            // are carried over from the plain box.
            OrientedBox obb = new OrientedBox();
            obb.center = aabb.center;
            obb.extents = aabb.extents;
            obb.uintKey = aabb.uintKey;

            return intersects(obb);
        }
    }
}
