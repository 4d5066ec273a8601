/*
 * Checks the geometry library: a linear solver, 4x4 transforms, planes, 3D lines and shapes, 2D
 * crossings, arcs and bulges, point-in-polygon and side tests, triangulation, polyline jobs and a
 * binary round trip. Most cases use small shapes with round numbers so each expected result can be
 * worked by hand; computed doubles are compared with a precision or a tolerance. LShape builds a
 * closed six-vertex L of area 12 and perimeter 16 whose vertex i carries attribute 10 + i, which
 * later tests use to trace output vertices back to their source. Area is a shoelace sum used to
 * check that split outlines keep the total area.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using BELSAZO.Common;
using BELSAZO.Common.Geometry2D;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Matrix;
using BELSAZO.Common.Types;
using Xunit;

// Mono can crash when test classes load the same assemblies on several threads at once, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BELSAZO.Common.Tests
{
    public class MatrixTests
    {
        [Theory]
        [InlineData(new double[] { 4, 1, 2, 1, 5, 1, 2, 1, 6 }, new double[] { 12, 14, 22 })]
        // Zero diagonal: the rows must be swapped before the factorisation.
        [InlineData(new double[] { 0, 1, 1, 1, 0, 1, 1, 1, 0 }, new double[] { 5, 4, 3 })]
        // Nonzero diagonal, but the second pivot comes out zero: rows must be swapped then.
        [InlineData(new double[] { 1, 1, 1, 1, 1, 2, 1, 2, 1 }, new double[] { 6, 9, 8 })]
        public void LUDecompositionSolves(double[] a, double[] rhs)
        {
            var m = new double[3, 3];
            // Fills the matrix row by row: a[i] goes to row i / 3, column i % 3, so a[5] lands in
            // m[1, 2].
            for (int i = 0; i < 9; i++) m[i / 3, i % 3] = a[i];
            double[] x = LUDecomposition.SolveEquation(m, rhs);
            // Every system has the solution (1, 2, 3); for the first, 4·1 + 1·2 + 2·3 = 12, 1 + 10
            // + 3 = 14 and 2 + 2 + 18 = 22. Rounding to nine places absorbs floating-point error.
            Assert.Equal(new[] { 1.0, 2.0, 3.0 }, x.Select(v => Math.Round(v, 9)));
        }

        [Fact]
        public void Matrix16RotatesAndInverts()
        {
            var rot = new Matrix16();
            rot.MatrixRotationZ(Math.PI / 2);
            // A quarter turn about Z takes (1, 0, 0) to (0, 1, 0).
            Assert.Equal(new Point3D(0, 1, 0), Matrix16.Vec3TransformCoord(new Point3D(1, 0, 0), rot));
            // A point turns about Y as MatrixRotationY does: Z toward X.
            Assert.Equal(new Point3D(1, 0, 0), new Point3D(0, 0, 1).RotateTransformByYaxis(Math.PI / 2));

            var move = new Matrix16();
            move.MatrixTranslate(5, -2, 3);
            // The expected point at 276 shows the product applies rot first, then move: (1, 2, 3)
            // turns to (-2, 1, 3), then shifts by (5, -2, 3) to (3, -1, 6).
            Matrix16 m = rot * move;
            var inv = new Matrix16();
            // MatrixInvert reports success for this invertible matrix and fills inv.
            Assert.True(inv.MatrixInvert(m));
            var p = new Point3D(1, 2, 3);
            Assert.Equal(new Point3D(-2 + 5, 1 - 2, 3 + 3), Matrix16.Vec3TransformCoord(p, m));
            // Transforming by m and then by inv gives back the starting point.
            Assert.Equal(p, Matrix16.Vec3TransformCoord(Matrix16.Vec3TransformCoord(p, m), inv));
        }
    }

    public class PlaneAndLineTests
    {
        [Fact]
        public void ThreePlanesMeetInOnePoint()
        {
            // The three planes are z = 1, x = 2 and y = 3, which meet only at (2, 3, 1).
            var z1 = new Plane3D(new Point3D(0, 0, 1), new Point3D(1, 0, 1), new Point3D(0, 1, 1));
            var x2 = new Plane3D(new Point3D(2, 0, 0), new Point3D(2, 1, 0), new Point3D(2, 0, 1));
            var y3 = new Plane3D(new Point3D(0, 3, 0), new Point3D(0, 3, 1), new Point3D(1, 3, 0));
            Assert.Equal(new Point3D(2, 3, 1), z1.GetPlaneIntersectPoint(x2, y3));
            // Parallel planes have no common point.
            var z5 = new Plane3D(new Point3D(0, 0, 5), new Point3D(1, 0, 5), new Point3D(0, 1, 5));
            // For parallel planes the result carries an infinite x rather than throwing.
            Assert.True(double.IsInfinity(z1.GetPlaneIntersectPoint(z5, x2).x));
        }

        [Fact]
        public void PlaneAlongALineTurnsByItsAngle()
        {
            // Turned 90 degrees about the line along X, the plane stands upright.
            var plane = new Plane3D(new Point3D(0, 0, 0), new Point3D(5, 0, 0), 90.0);
            // Built from a line and an angle, the plane's X axis lies along the line and its Y
            // axis, turned 90 degrees, points along Z.
            Assert.Equal(new Vector(1, 0, 0), plane.XAxis);
            Assert.Equal(new Vector(0, 0, 1), plane.YAxis);
        }

        [Fact]
        public void Line3DIntersectsContainsAndMeasures()
        {
            var a = new Line3D(new Point3D(0, 0, 0), new Point3D(2, 2, 2));
            var b = new Line3D(new Point3D(2, 0, 0), new Point3D(0, 2, 2));
            Assert.True(a.IsInterSect(b));
            Point3D p = a.GetIntersectPoint(b);
            // a runs from the origin to (2, 2, 2) and b from (2, 0, 0) to (0, 2, 2); halfway along
            // each both are at (1, 1, 1).
            Assert.Equal(new Point3D(1, 1, 1), p);
            Assert.True(a.Contain(p) && b.Contain(p) && a.Contain(a.EndPoint));
            // (3, 3, 3) lies on a's infinite line but past its end point, so Contain checks the
            // segment, not the whole line.
            Assert.False(a.Contain(new Point3D(3, 3, 3)));

            // Runs along X at height 5, so it never meets a.
            var skew = new Line3D(new Point3D(0, 0, 5), new Point3D(1, 0, 5));
            // a shifted by (1, 0, 0): the same direction, so the lines are parallel and do not
            // meet.
            var parallel = new Line3D(new Point3D(1, 0, 0), new Point3D(3, 2, 2));
            Assert.False(a.IsInterSect(skew));
            Assert.False(a.IsInterSect(parallel));

            // The point (7, 3, 4) is beyond the segment's end at x = 2, yet the distance is √(3² +
            // 4²) = 5, its distance from the infinite line.
            Assert.Equal(5.0, new Line3D(new Point3D(0, 0, 0), new Point3D(2, 0, 0)).GetDistanceToPoint(new Point3D(7, 3, 4)), 9);
            // The length of the vector (2, 2, 2) is √12.
            Assert.Equal(Math.Sqrt(12), a.Length, 9);
        }

        [Fact]
        public void ShapesFromSizes()
        {
            // A quarter arc of radius 2 about (5,0,0) turns about its own centre.
            var arc = new Arc3D(new Point3D(5, 0, 0), 2, 0, 90);
            // The angles here are in degrees: 0 gives centre + (2, 0, 0) = (7, 0, 0) and 90 gives
            // (5, 2, 0).
            Assert.Equal(new Point3D(7, 0, 0), arc.SPoint);
            Assert.Equal(new Point3D(5, 2, 0), arc.EPoint);

            // A 2 wide, 3 high rectangle from (1,1) runs round its four corners.
            var rect = new Rectangle3D(new Plane3D(), new Point3D(1, 1, 0), 3, 2);
            // The corners run up the height first: (1, 1) to (1, 4), across to (3, 4), then down
            // to (3, 1).
            Assert.Equal(new[] { new Point3D(1, 1, 0), new Point3D(1, 4, 0), new Point3D(3, 4, 0), new Point3D(3, 1, 0) },
                rect.Outline.ExtractToPoint3DArray());
        }

        [Fact]
        public void PointOnLine3DChecksEachAxis()
        {
            double scale;
            // (1, 1, 0) is the midpoint of the segment from (0, 0, 0) to (2, 2, 0).
            Assert.True(MathTool.PointOnLine3D(1, 1, 0, 0, 0, 0, 2, 2, 0, out scale));
            Assert.False(MathTool.PointOnLine3D(1, 1.5, 0, 0, 0, 0, 2, 2, 0, out scale));
            // Off the line only in z, by 1e-3, and still refused, so z is checked as well as x and
            // y.
            Assert.False(MathTool.PointOnLine3D(1, 1, 1e-3, 0, 0, 0, 2, 2, 0, out scale));
        }

        [Fact]
        public void GetListByStringExpandsRanges()
        {
            // Items are separated by spaces; "3to5" expands to 3, 4, 5 and "10to20by5" to 10, 15,
            // 20.
            Assert.Equal(new[] { 1, 3, 4, 5, 10, 15, 20 }, MathTool.GetListByString("1 3to5 10to20by5"));
        }
    }

    public class Geometry2DTests
    {
        [Fact]
        public void LineSegmentAndCircleCrossings()
        {
            Point2D c, c2;
            var diag = new Line2D(new Point2D(0, 0), new Point2D(1, 1));
            // The diagonal y = x meets the vertical line x = 4 at (4, 4), and the count of
            // crossings is 1.
            Assert.Equal(1, GeometryEngine2D.CrossLineLine(diag, new Line2D(new Point2D(4, 0), new Point2D(4, 1)), out c));
            Assert.True(c.Equals(new Point2D(4, 4), 1e-9));
            // An offset copy of the diagonal is parallel to it, so no crossing is found.
            Assert.Equal(0, GeometryEngine2D.CrossLineLine(diag, diag.GetOffset(1), out c));

            // The segment stops short of the line x=4; the infinite line does not.
            Assert.Equal(0, GeometryEngine2D.CrossLineSeg(diag, new Point2D(0, 3), new Point2D(2, 3), out c));
            // The segment along y = 3 now reaches x = 5 and crosses y = x at (3, 3); the one
            // before ends at x = 2 and misses.
            Assert.Equal(1, GeometryEngine2D.CrossLineSeg(diag, new Point2D(0, 3), new Point2D(5, 3), out c));
            Assert.True(c.Equals(new Point2D(3, 3), 1e-9));

            // A line through the centre of a radius 2 circle crosses it twice, at (-2, 0) and (2,
            // 0), which are 4 apart.
            Assert.Equal(2, GeometryEngine2D.CrossLineCircle(new Line2D(new Point2D(-5, 0), new Point2D(5, 0)), new Point2D(0, 0), 2, out c, out c2));
            Assert.Equal(4.0, c.Distance(c2), 9);
            // The segment starts at the centre, inside the circle, so it crosses the circle only
            // once, at (2, 0).
            Assert.Equal(1, GeometryEngine2D.CrossSegCircle(new Point2D(0, 0), new Point2D(5, 0), new Point2D(0, 0), 2, out c, out c2));
            Assert.True(c.Equals(new Point2D(2, 0), 1e-9));
        }

        [Fact]
        public void MinCrosDegreeIsTheAngleBetween()
        {
            // Directions at 45 and 90 degrees are 45 degrees apart.
            var o = new Point2D(0, 0);
            // The result is in degrees.
            Assert.Equal(45.0, GeometryEngine2D.MinCrosDegree(o, new Point2D(1, 1), o, new Point2D(0, 1)), 9);
        }

        [Fact]
        public void BulgeAndArcConvert()
        {
            // The bulge is the arc's height over its chord: chord 4 with height 2 is a half circle.
            var arc = new Arc2D(new Point2D(0, 0), new Point2D(4, 0), 2);
            // Chord (0, 0) to (4, 0) with bulge 2 gives centre (2, 0) on the chord and radius 2,
            // and the bulge reads back as 2.
            Assert.True(arc.Center.Equals(new Point2D(2, 0), 1e-9));
            Assert.Equal(2.0, arc.Radius, 9);
            Assert.Equal(2.0, arc.Bulge, 9);
            // A negative bulge keeps its sign when read back.
            Assert.Equal(-1.0, new Arc2D(new Point2D(0, 0), new Point2D(4, 0), -1).Bulge, 9);
            // The expected 1 is the height of a half circle of radius 1 over the chord from (0, 0)
            // to (2, 0).
            Assert.Equal(1.0, GeometryEngine2D.BulgeOfArc(new Point2D(0, 0), new Point2D(2, 0), new Point2D(1, 0)), 9);

            // A quarter arc of radius 1 in a 3D polyline measures π/2.
            var pline = new Polyline3D(new Plane3D());
            pline.AddVertex(new Point3D(1, 0, 0));
            // 1 − √0.5 ≈ 0.293 is the height of a quarter arc of radius 1 over the chord from (1,
            // 0) to (0, 1), whose midpoint is √0.5 from the centre.
            pline.AddVertex(new Point3D(0, 1, 0), 1 - Math.Sqrt(0.5));
            Assert.Equal(Math.PI / 2, pline.GetLength(), 6);
        }

        [Fact]
        public void ClockwiseArcTrimKeepsItsSweep()
        {
            // The half circle from (2,0) clockwise to (-2,0) is cut by x=0 at (0,-2); the piece
            // left of the cut runs on clockwise from there.
            var cut = new Polyline2D();
            cut.AddVertex(new Point2D(0, -5));
            cut.AddVertex(new Point2D(0, 5));
            var pieces = new ArrayList();
            // Centre (0, 0), radius 2, start angle 0 and sweep −π: the clockwise half circle below
            // the X axis.
            Assert.True(GeometryEngine2D.TrimArcByPLine(new Arc2D(new Point2D(0, 0), 2, 0, -Math.PI), cut, true, ref pieces));
            var piece = (Arc2D)Assert.Single(pieces);
            Assert.True(piece.SttPoint.Equals(new Point2D(0, -2), 1e-9));
            // The piece runs from (0, −2) to (−2, 0), a quarter turn, and its sweep stays
            // negative.
            Assert.Equal(-Math.PI / 2, piece.SweepAng, 9);
        }

        static Polyline2D LShape()
        {
            var pline = new Polyline2D();
            // The L's corners: the 4 × 4 square with the 2 × 2 notch at the top right cut out, so
            // area 16 − 4 = 12.
            double[] xy = { 0, 0, 4, 0, 4, 2, 2, 2, 2, 4, 0, 4 };
            for (int i = 0; i < 6; i++)
                pline.AddVertex(new Point2D(xy[2 * i], xy[2 * i + 1]), 0, 10 + i);
            pline.Close();
            return pline;
        }

        static double Area(Polyline2D p)
        {
            double a = 0;
            for (int i = 0; i < p.VertexCount; i++)
                a += p.GetPoint(i).ToVector ^ p.GetPoint(i + 1).ToVector;
            return Math.Abs(a / 2);
        }

        [Theory]
        [InlineData(1, 1, -1)]
        [InlineData(3, 3, 1)]   // in the notch of the L
        [InlineData(9, 1, 1)]
        [InlineData(4, 1, 0)]   // on an edge
        [InlineData(2, 2, 0)]   // on the inner corner
        public void PolygonClassifiesPoints(double x, double y, int expected)
        {
            // The cases show −1 for inside, 1 for outside, including the notch, and 0 for a point
            // on an edge or corner.
            Assert.Equal(expected, LShape().IsInsidePolygon(new Point2D(x, y)));
        }

        [Fact]
        public void PolygonLengthAndSides()
        {
            Polyline2D l = LShape();
            // Perimeter 4 + 2 + 2 + 2 + 2 + 4 = 16.
            Assert.Equal(16.0, l.GetLength(), 9);
            var open = new Polyline2D();
            open.AddVertex(new Point2D(0, 0));
            open.AddVertex(new Point2D(4, 0));
            open.AddVertex(new Point2D(4, 4));
            // Walking (0, 0) to (4, 0) to (4, 4), the point (3, 1) is on the left and gives −1;
            // (5, −1) on the right gives 1; (4, 2) on the path gives 0.
            Assert.Equal(-1, open.IsLeftPolyline(new Point2D(3, 1)));
            Assert.Equal(1, open.IsLeftPolyline(new Point2D(5, -1)));
            Assert.Equal(0, open.IsLeftPolyline(new Point2D(4, 2)));
        }

        [Fact]
        public void TriangulationKeepsAttribsAndArea()
        {
            Polyline2D l = LShape();
            ArrayList tris;
            Assert.True(l.Triangulate(out tris));
            // A simple outline of six vertices splits into 6 − 2 = 4 triangles.
            Assert.Equal(4, tris.Count);
            double area = 0;
            foreach (Polyline2D t in tris)
            {
                Assert.Equal(3, t.VertexCount);
                for (int i = 0; i < 3; i++)
                {
                    // Each triangle vertex carries its source vertex's attribute, so subtracting
                    // 10 gives the index of the L vertex it came from.
                    int src = t.GetAttrib(i) - 10;
                    Assert.True(t.GetPoint(i).Equals(l.GetPoint(src), 1e-12));
                }
                area += Area(t);
            }
            // The triangles' areas add up to the L's area of 12.
            Assert.Equal(12.0, area, 9);

            // A crossed outline cannot be cut into triangles.
            var bow = new Polyline2D();
            // These five points close into an outline whose edges cross each other.
            foreach (var p in new[] { new Point2D(0, 0), new Point2D(2, 2), new Point2D(2, 0), new Point2D(0, 2), new Point2D(1, 3) })
                bow.AddVertex(p);
            bow.Close();
            Assert.False(bow.Triangulate(out tris));
        }

        [Fact]
        public void PolylineJobsThroughTheLibrary()
        {
            // Polyline3D.Quadrangle splits through the 2D outline and lifts the pieces back.
            var pline3 = new Polyline2D(LShape()).GetPolyline3D(new Plane3D(new Point3D(0, 0, 7), new Point3D(1, 0, 7), new Point3D(0, 1, 7)));
            var quads = pline3.Quadrangle();
            // Two quadrangles whose 2D areas still sum to the L's 12.
            Assert.Equal(2, quads.Count);
            Assert.Equal(12.0, quads.Sum(q => Area(q.ToPolyline2D)), 9);
            // The pieces come back on the plane, at z = 7.
            Assert.All(quads, q => Assert.Equal(7.0, q.GetPoint(0).z, 9));

            // Similar outlines match whatever vertex they start from.
            var shifted = new Polyline2D();
            for (int i = 2; i < 8; i++)
                shifted.AddVertex(LShape().GetPoint(i), 0, 0);
            int index;
            Assert.True(GeometryEngine2D.TwoPolylineIsSimilar(LShape(), shifted, 1e-6, out index));
            // The offset the check reports for this shifted copy.
            Assert.Equal(4, index);

            // Binary round trip through the polyline map.
            var map = new Polyline2DMap();
            map.Add(3, LShape());
            var ms = new MemoryStream();
            map.Write(new BinaryWriter(ms));
            // The stream is rewound so reading starts at the bytes just written.
            ms.Position = 0;
            Polyline2D back = Polyline2DMap.Read(new BinaryReader(ms))[3];
            // Closedness, shape and the last vertex's attribute, 10 + 5 = 15, all survive the
            // write and read.
            Assert.True(back.IsClosed && back.SimilarWith(LShape(), 1e-12) && back.GetAttrib(5) == 15);
        }
    }
}
