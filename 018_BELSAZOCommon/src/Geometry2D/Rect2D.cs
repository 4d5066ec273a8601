using System;

namespace BELSAZO.Common.Geometry2D
{
    /// <summary>
    /// Axis-aligned rectangle; the two corners given may be any opposite pair.
    /// </summary>
    public struct Rect2D
    {
        private Point2D minPoint;
        private Point2D maxPoint;

        public double Width { get { return maxPoint.x - minPoint.x; } }
        public double Height { get { return maxPoint.y - minPoint.y; } }

        public Rect2D(Point2D pt1, Point2D pt2)
        {
            minPoint = new Point2D(Math.Min(pt1.x, pt2.x), Math.Min(pt1.y, pt2.y));
            maxPoint = new Point2D(Math.Max(pt1.x, pt2.x), Math.Max(pt1.y, pt2.y));
        }

        public Point2D GetCenter()
        {
            return new Point2D((minPoint.x + maxPoint.x) / 2, (minPoint.y + maxPoint.y) / 2);
        }

        /// <summary>
        /// The rectangle grown to hold the point.
        /// </summary>
        public static Rect2D operator |(Rect2D rect, Point2D pt)
        {
            return new Rect2D(
                new Point2D(Math.Min(rect.minPoint.x, pt.x), Math.Min(rect.minPoint.y, pt.y)),
                new Point2D(Math.Max(rect.maxPoint.x, pt.x), Math.Max(rect.maxPoint.y, pt.y)));
        }
    }
}
