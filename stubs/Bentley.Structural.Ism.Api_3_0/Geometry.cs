// Stand-in for the Bentley ISM API (Bentley.Structural.Ism.Api_3_0): points and curves. A point
// equals another with the same coordinates; a closed polyline repeats its first point at the end.
using System;
using System.Collections.Generic;

namespace Bentley.Structural.Ism.Api_3_0
{
    public interface IIsmPoint3D
    {
        double X { get; }
        double Y { get; }
        double Z { get; }
        IIsmPoint3D CrossProduct(IIsmPoint3D other);
        IIsmPoint3D Times(double factor);
    }

    public interface IIsmCurve3D
    {
        IsmCurve3DType CurveType { get; }
        IList<IIsmPoint3D> ControlPoints();
        IIsmPoint3D ControlPoint(int index);
        IIsmPoint3D StartPoint { get; }
        IIsmPoint3D StartDirection { get; }
        IIsmPoint3D EndDirection { get; }
        IIsmCurve3D Offset(IIsmPoint3D vector);
    }

    public interface IIsmCircularArc3D : IIsmCurve3D
    {
        double Length { get; }
        IIsmPoint3D PointAlongLength(double length);
    }

    internal sealed class Point3D : IIsmPoint3D
    {
        public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; }
        public double Y { get; }
        public double Z { get; }

        public IIsmPoint3D CrossProduct(IIsmPoint3D o)
        {
            return new Point3D(Y * o.Z - Z * o.Y, Z * o.X - X * o.Z, X * o.Y - Y * o.X);
        }

        public IIsmPoint3D Times(double f) { return new Point3D(X * f, Y * f, Z * f); }

        internal Point3D Unit()
        {
            double length = Math.Sqrt(X * X + Y * Y + Z * Z);
            return length == 0 ? this : new Point3D(X / length, Y / length, Z / length);
        }

        public override bool Equals(object obj)
        {
            IIsmPoint3D p = obj as IIsmPoint3D;
            return p != null && p.X == X && p.Y == Y && p.Z == Z;
        }

        public override int GetHashCode() { return X.GetHashCode() ^ (Y.GetHashCode() * 397) ^ (Z.GetHashCode() * 7919); }
    }

    internal sealed class ClosedPolyline3D : IIsmCurve3D
    {
        private readonly List<IIsmPoint3D> points = new List<IIsmPoint3D>();

        public ClosedPolyline3D(IIsmPoint3D[] vertices)
        {
            points.AddRange(vertices);
            if (vertices.Length > 0 && !vertices[0].Equals(vertices[vertices.Length - 1]))
                points.Add(vertices[0]);
        }

        public IsmCurve3DType CurveType { get { return IsmCurve3DType.POLYLINE; } }

        public IList<IIsmPoint3D> ControlPoints() { return new List<IIsmPoint3D>(points); }

        public IIsmPoint3D ControlPoint(int index) { return points[index]; }

        public IIsmPoint3D StartPoint { get { return points[0]; } }

        public IIsmPoint3D StartDirection { get { return Direction(0); } }

        public IIsmPoint3D EndDirection { get { return Direction(points.Count - 2); } }

        private IIsmPoint3D Direction(int segment)
        {
            IIsmPoint3D a = points[segment], b = points[segment + 1];
            return new Point3D(b.X - a.X, b.Y - a.Y, b.Z - a.Z).Unit();
        }

        public IIsmCurve3D Offset(IIsmPoint3D v)
        {
            return new ClosedPolyline3D(points.ConvertAll(p => (IIsmPoint3D)new Point3D(p.X + v.X, p.Y + v.Y, p.Z + v.Z)).ToArray());
        }
    }
}
