namespace BELSAZO.Common.Geometry2D
{
    /// <summary>
    /// Infinite line through one point with a unit direction. Signs follow Seg2D: a positive
    /// distance or offset is on the left of the direction.
    /// </summary>
    public struct Line2D
    {
        private Point2D pos;
        private Vector2D dir;

        public Point2D GetOnePos { get { return pos; } }
        public Vector2D GetDir { get { return dir; } }

        /// <summary>
        /// Line through pt1 towards pt2. Equal points give the direction (1,0), as in Seg2D.
        /// </summary>
        public Line2D(Point2D pt1, Point2D pt2)
            : this(pt1, pt2 - pt1)
        {
        }

        public Line2D(Point2D pt, Vector2D direction)
        {
            pos = pt;
            dir = direction.IsNull(1e-12) ? new Vector2D(1, 0) : direction / ~direction;
        }

        public Line2D GetOffset(double offset)
        {
            return new Line2D(pos + dir.RotateL90 * offset, dir);
        }

        /// <summary>
        /// Signed distance, positive on the left of the direction.
        /// </summary>
        public double GetDisSign(Point2D pt)
        {
            return dir ^ (pt - pos);
        }

        /// <summary>
        /// Foot of the perpendicular from pt.
        /// </summary>
        public Point2D GetNormalPos(Point2D pt)
        {
            return pos + dir * ((pt - pos) * dir);
        }

        public void ReverseDir()
        {
            dir = -dir;
        }
    }
}
