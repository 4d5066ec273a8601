/*
 * A model node with an integer ID and X, Y, Z coordinates that converts to the geometry library's
 * 2D and 3D points. Two tolerances apply: IsSame treats coordinates within 0.0001 as equal
 * regardless of ID, while CompareTo orders by ID first and then by coordinates within a 0.00308
 * band.
 */
using System;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Geometry2D;

namespace Norbevia.DataBase.Jalnodex
{
    public class Node : IJalnodexObject
    {
        private const double dWeldingErr2 = 3.08e-09;

        public double X;
        public double Y;
        public double Z;

        public Node()
        {
            ID = 0;
            X = 0.0;
            Y = 0.0;
            Z = 0.0;

            Status = MemberStatus.Original;
        }

        public Node(int id, double X, double Y, double Z)
        {
            ID = id;
            this.X = X;
            this.Y = Y;
            this.Z = Z;

            Status = MemberStatus.Original;
        }

        public Node(Node node)
        {
            ID = node.ID;
            this.X = node.X;
            this.Y = node.Y;
            this.Z = node.Z;

            Status = node.Status;
        }

        #region Math related function

        public Point3D ToPoint3D()
        {
            return new Point3D(X, Y, Z);
        }

        public Point2D ToPoint2D()
        {
            return new Point2D(X, Y);
        }

        public bool IsSame(Node node)
        {
            // Each axis is checked on its own, so a point off by 0.00009 on every axis still
            // matches.
            if (Math.Abs(X - node.X) > 0.0001) return false;
            if (Math.Abs(Y - node.Y) > 0.0001) return false;
            if (Math.Abs(Z - node.Z) > 0.0001) return false;
            return true;
        }
        #endregion

        #region Object Members

        public override string ToString()
        {
            // Two decimals only, so nodes 0.004 apart can print the same: 1.004 and 1.000 both
            // print as 1.00.
            return string.Format("{0:F2}-{1:F2}-{2:F2}", X, Y, Z);
        }

        // 객체의 비교
        public override int CompareTo(object obj)
        {
            Node node = (Node)obj;

            // ID 비교
            if (ID > node.ID)
                return 1;
            if (ID < node.ID)
                return -1;

            // X coord 비교
            double dXDiff = X - node.X;
            if (dXDiff > 0.00308)
                return 1;
            if (dXDiff < -0.00308)
                return -1;

            // Y coord 비교
            double dYDiff = Y - node.Y;
            if (dYDiff > 0.00308)
                return 1;
            if (dYDiff < -0.00308)
                return -1;

            // Z coord 비교
            double dZDiff = Z - node.Z;
            if (dZDiff > 0.00308)
                return 1;
            if (dZDiff < -0.00308)
                return -1;

            return 0;
        }
        #endregion
    }
}
