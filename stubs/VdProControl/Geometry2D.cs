// Stand-in for the drawing engine's plane geometry: picking and intersections, worked on the figures'
// outlines (curves as fine point chains) in the x-y plane.
using System;
using System.Collections.Generic;
using MiviTro.Geometry;
using MiviTro.Professional.vdPrimaries;
using M = MiviTro.Professional.vdFigures;

namespace VdProControl
{
    internal static class Geometry2D
    {
        public static double SegmentDistance(gPoint p, gPoint a, gPoint b)
        {
            double dx = b.x - a.x, dy = b.y - a.y, len2 = dx * dx + dy * dy;
            double t = len2 < 1e-24 ? 0 : Math.Max(0, Math.Min(1, ((p.x - a.x) * dx + (p.y - a.y) * dy) / len2));
            double ex = a.x + t * dx - p.x, ey = a.y + t * dy - p.y;
            return Math.Sqrt(ex * ex + ey * ey);
        }

        /// <summary>Plane distance from a point to the figure's outline.</summary>
        public static double Distance(vdFigure f, gPoint p)
        {
            List<gPoint> pts = f.Outline();
            if (pts.Count == 1) return SegmentDistance(p, pts[0], pts[0]);
            double d = double.MaxValue;
            for (int i = 0; i + 1 < pts.Count; i++) d = Math.Min(d, SegmentDistance(p, pts[i], pts[i + 1]));
            return d;
        }

        /// <summary>
        /// Crossing points of two outlines. Option 1/2/3 extends the first/second/both figure(s) when it is a line.
        /// </summary>
        public static List<gPoint> Intersections(vdFigure f1, vdFigure f2, int option)
        {
            List<gPoint> a = f1.Outline(), b = f2.Outline(), result = new List<gPoint>();
            bool ext1 = (option & 1) != 0 && f1 is M.vdLine, ext2 = (option & 2) != 0 && f2 is M.vdLine;
            for (int i = 0; i + 1 < a.Count; i++)
                for (int j = 0; j + 1 < b.Count; j++)
                {
                    gPoint p = Cross(a[i], a[i + 1], b[j], b[j + 1], ext1, ext2);
                    if (p != null && !result.Exists(q => q.Distance3D(p) < 1e-9)) result.Add(p);
                }
            return result;
        }

        private static gPoint Cross(gPoint a, gPoint b, gPoint c, gPoint d, bool extAB, bool extCD)
        {
            double rx = b.x - a.x, ry = b.y - a.y, sx = d.x - c.x, sy = d.y - c.y, den = rx * sy - ry * sx;
            if (Math.Abs(den) < 1e-15) return null;
            double t = ((c.x - a.x) * sy - (c.y - a.y) * sx) / den, u = ((c.x - a.x) * ry - (c.y - a.y) * rx) / den;
            const double e = 1e-12;
            if ((!extAB && (t < -e || t > 1 + e)) || (!extCD && (u < -e || u > 1 + e))) return null;
            return new gPoint(a.x + t * rx, a.y + t * ry, a.z + t * (b.z - a.z));
        }
    }
}
