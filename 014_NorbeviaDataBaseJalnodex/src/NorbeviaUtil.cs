using System;
using BELSAZO.Common.Geometry3D;
namespace Norbevia.DataBase.Jalnodex
{
    public class NorbeviaUtil
    {
        /// <summary>
        /// Degree from Z-axis
        /// </summary>
        /// <param name="node1"></param>
        /// <param name="node2"></param>
        /// <returns></returns>
        public static double GetZDegree(Node node1, Node node2)
        {
            double dZDist = Math.Abs(node2.Z - node1.Z);
            double dDist = node1.ToPoint3D().GetDistance(node2.ToPoint3D());
            double dDigree = Math.Asin(dZDist / dDist);

            dDigree = dDigree * 180.0 / Math.PI;

            return dDigree;
        }
        /// <summary>
        /// X,Y 좌표가 같은지 확인
        /// </summary>
        /// <param name="node1"></param>
        /// <param name="node2"></param>
        /// <returns></returns>
        public static bool IsSameXY(Node node1, Node node2)
        {
            return (Math.Abs(node1.X - node2.X) < 0.01) && (Math.Abs(node1.Y - node2.Y) < 0.01);
    }
		/// <summary>
        /// Z 좌표가 같은지 확인
        /// </summary>
        /// <param name="node1"></param>
        /// <param name="node2"></param>
        /// <returns></returns>
        public static bool IsSameZ(Node node1, Node node2)
        {
            return (Math.Abs(node1.Z - node2.Z) < 0.01);
        }
        /// <summary>
        ///  같은 평면의 점인지 확인...
        /// </summary>
        /// <param name="node1"></param>
        /// <param name="node2"></param>
        /// <param name="node3"></param>
        /// <returns></returns>
        public static bool IsSameZPlane(Node node1, Node node2, Node node3)
        {
            // True when the plane through the three nodes is nearly vertical, meaning its
            // direction is almost at right angles to Z.
            if (node1 == null || node2 == null || node3 == null) return false;
            Plane3D plane = new Plane3D(node1.ToPoint3D(), node2.ToPoint3D(), node3.ToPoint3D());
            return (Math.Abs(plane.Direction * Vector.PosZAxis) < 0.01);
        }
    }
}
