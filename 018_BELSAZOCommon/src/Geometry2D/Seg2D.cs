/*
 * Models a directed 2D line segment. It stores a start point and an end point, and caches a unit
 * direction and a scalar dis that the distance, projection and offset queries rely on. The
 * constructors, the endpoint setters and Move all rebuild this cache, so it stays consistent
 * whenever the endpoints change through them. Intersection and on-line tests are passed to
 * GeometryEngine2D. Equality compares the endpoints in order, within a tolerance. A
 * FigureHandle/FigureID pair and an untyped Tag carry caller data alongside the geometry.
 */
using System;
using BELSAZO.Common.Types;

namespace BELSAZO.Common.Geometry2D
{
    /// <summary>
    /// Being a struct, a default Seg2D has a zero dir and fails IsValid, which is what NullSeg2D
    /// returns; its FigureHandle is null and its FigureID is 0, unlike the -1 set by the
    /// constructors.
    /// </summary>
    public struct Seg2D
    {
        private Point2D sttPoint;
        private Point2D endPoint;

        /// <summary>
        /// Unit vector from sttPoint to endPoint, or (1,0) when the two points coincide.
        /// </summary>
        private Vector2D dir;
        /// <summary>
        /// The start point's ^ product with dir, cached so GetDisSign needs only one product per
        /// queried point.
        /// </summary>
        private double dis;

        /// <summary>
        /// Caller-owned value; the constructors reset it to a boxed 0, so Clone does not carry it
        /// over.
        /// </summary>
        private object tag;

        private string _figureHandle;
        private int _figureID;

        public string FigureHandle
        {
            get { return _figureHandle; }
            set { _figureHandle = value; }
        }

        public int FigureID
        {
            get { return _figureID; }
            set { _figureID = value; }
        }

        /// <summary>
        /// Seg2D의 생성자
        /// pt1에서 pt2로 향하는 방향벡터를 갖는 원점과의 거리 관계
        /// </summary>
        public Seg2D(Point2D pt1, Point2D pt2)
        {
            sttPoint = pt1;
            endPoint = pt2;
            // A zero-length segment would make Normalize meaningless, so it falls back to the x
            // axis; dis and the distance queries then still work against a horizontal line through
            // that point.
            if (pt1 != pt2) dir = (pt2 - pt1).Normalize();
            else dir = new Vector2D(1, 0);
            dis = pt1.ToVector ^ dir;
            tag = 0;

            _figureHandle = string.Empty;
            _figureID = -1;
        }
        public Seg2D(string handle, Point2D pt1, Point2D pt2) : this(pt1, pt2)
        {
            _figureHandle = handle;
            _figureID = -1;
        }
        /// <summary>
        /// Copies the geometry and figure identity but deliberately starts Tag at 0.
        /// </summary>
        public Seg2D(Seg2D line)
        {
            sttPoint = line.SttPoint;
            endPoint = line.EndPoint;
            dir = line.Direction;
            dis = line.dis;
            tag = 0;

            _figureHandle = line._figureHandle;
            _figureID = line._figureID;
        }

        public Vector2D Direction { get { return dir; } }
        public Point2D SttPoint
        {
            get { return sttPoint; }
            set
            {
                sttPoint = value;
                SetAxes();
            }
        }
        public Point2D EndPoint
        {
            get { return endPoint; }
            set
            {
                endPoint = value;
                SetAxes();
            }
        }
        public Point2D MidPoint
        {
            get { return (SttPoint + EndPoint) / 2.0; }
        }
        public object Tag { get { return tag; } set { tag = value; } }
        public double Length { get { return SttPoint.Distance(EndPoint); } }

        #region SetAxes(), IsValid()
        /// <summary>
        /// Must run after any endpoint change, otherwise dir and dis describe the old line and
        /// GetDistance, GetNormalPos and Offset give stale answers.
        /// </summary>
        private void SetAxes()
        {
            if (sttPoint != endPoint) dir = (endPoint - sttPoint).Normalize();
            else dir = new Vector2D(1, 0);
            dis = sttPoint.ToVector ^ dir;
        }

        /// <summary>
        /// A default-constructed segment fails here because its dir is zero.
        /// </summary>
        public bool IsValid()
        {
            return !SttPoint.IsNull && !EndPoint.IsNull && !dir.IsNull(0.001);
        }

        public static Seg2D NullSeg2D() { return new Seg2D(); }

        public Point2D_List Outline
        {
            get
            {
                Point2D_List pts = new Point2D_List();
                pts.Add(sttPoint);
                pts.Add(endPoint);
                return pts;
            }
        }

        public Line2D ToLine2D { get { return new Line2D(SttPoint, EndPoint); } }

        public Seg2D Clone() { return new Seg2D(this); }
        #endregion

        #region IsIntersect(), IntersectPoint(), GetDistance(), GetNormalPos(), GetNearestPoint(), Offset(), Move(), Rotate(), IsOnLine()
        public bool IsIntersect(Point2D pt1, Point2D pt2)
        {
            Point2D csPt;
            // Only a positive CrossSegSeg result counts as a hit; zero and negative results are
            // both treated as no intersection.
            int result = GeometryEngine2D.CrossSegSeg(sttPoint, EndPoint, pt1, pt2, out csPt);

            return result > 0;
        }
        public bool IsIntersect(Seg2D seg)
        {
            return IsIntersect(seg.SttPoint, seg.EndPoint);
        }

        public Point2D IntersectPoint(Point2D pt1, Point2D pt2)
        {
            Point2D csPt;
            int result = GeometryEngine2D.CrossSegSeg(sttPoint, EndPoint, pt1, pt2, out csPt);
            if (result > 0) return csPt;
            // When the segments do not meet, the result is a default Point2D, so callers should
            // check IsIntersect first.
            return new Point2D();
        }
        public Point2D IntersectPoint(Seg2D seg)
        {
            return IntersectPoint(seg.SttPoint, seg.EndPoint);
        }

        public double GetDistance(Point2D pos)
        {
            return Math.Abs(GetDisSign(pos));
        }
        /// <summary>
        /// Signed counterpart of GetDistance. It measures against the infinite line through the
        /// segment, not the segment itself, so points beyond either end still get a perpendicular
        /// value.
        /// </summary>
        public double GetDisSign(Point2D pos)
        {
            return dis - (pos.ToVector ^ dir);
        }

        public Point2D GetNormalPos(Point2D pos)
        {
            // Moves pos by its signed distance along the right-hand normal of dir, which lands it
            // on the segment's infinite line.
            return pos + dir.RotateR90 * GetDisSign(pos);
        }

        public Seg2D Offset(double offset)
        {
            // The left-hand normal of dir, so a positive offset moves to the left of the
            // start-to-end direction.
            Vector2D normal = dir.RotateL90;
            return new Seg2D(sttPoint + normal * offset, endPoint + normal * offset)
            {
                FigureHandle = this.FigureHandle,
                FigureID = this.FigureID
            };
        }
        /// <summary>
        /// Translates the whole segment so that its start point lands on point while keeping its
        /// length and direction.
        /// </summary>
        public void Move(Point2D point)
        {
            Vector2D vector = new Vector2D(sttPoint, point);
            Move(vector);
        }
        public void Move(Vector2D vector)
        {
            Move(vector, 1);
        }
        /// <summary>
        /// The shift is vector scaled by dist, so Move(v, 2) moves twice as far as Move(v).
        /// </summary>
        public void Move(Vector2D vector, double dist)
        {
            sttPoint += dist * vector;
            endPoint += dist * vector;
            SetAxes();
        }

        public Seg2D Rotate(Point2D origin, double radian)
        {
            // Goes through the property setters so SetAxes runs. The result keeps default
            // FigureHandle and FigureID, unlike Offset.
            Seg2D ret = new Seg2D();
            ret.SttPoint = SttPoint.Rotate(origin, radian);
            ret.EndPoint = EndPoint.Rotate(origin, radian);
            return ret;
        }
        public Seg2D Rotate(double radian)
        {
            return Rotate(new Point2D(0, 0), radian);
        }

        /// <summary>
        /// Distances are perpendicular to the infinite line, and ties keep the earliest point. If
        /// every distance is at least 10000000, pts[0] is returned. An empty array throws on
        /// pts[j].
        /// </summary>
        public Point2D GetNearestPoint(Point2D[] pts)
        {
            double curDist = 0.0;
            double minDist = 0.0;
            int j = 0;
            int nPts = pts.Length;

            minDist = 10000000; ;

            for (int i = 0; i < nPts; i++)
            {
                curDist = GetDistance(pts[i]);

                if (minDist > curDist)
                {
                    minDist = curDist;
                    j = i;
                }
            }
            return pts[j];
        }
        public bool IsOnLine(Point2D pt)
        {
            // Tests against the extended line with a fixed 1e-06 tolerance, so points beyond the
            // endpoints can still pass.
            return GeometryEngine2D.IsPointOfExtendedLine2D(SttPoint, EndPoint, pt, 1e-06);
        }
        public bool IsOnLine(Seg2D seg)
        {
            return IsOnLine(seg.SttPoint) && IsOnLine(seg.EndPoint);
        }
        public bool IsOnLine(Point2D pt, double dTol)
        {
            return GeometryEngine2D.IsPointOfExtendedLine2D(SttPoint, EndPoint, pt, dTol);
        }
        public bool IsOnLine(Seg2D seg, double dTol)
        {
            return IsOnLine(seg.SttPoint, dTol) && IsOnLine(seg.EndPoint, dTol);
        }
        #endregion

        #region ==연산, != 연산, ~ 연산, Equals(), GetHashCode(), ToString()
        public static bool operator ==(Seg2D line1, object obj2)
        {
            // A struct boxed to object is never null, so these two checks come down to returning
            // false whenever obj2 is null.
            if (((object)line1 == null) && (obj2 == null)) return true;
            if (((object)line1 == null) || (obj2 == null)) return false;
            if (!(obj2 is Seg2D)) return false;
            return line1.Equals(((Seg2D)obj2));
        }
        public static bool operator !=(Seg2D line1, object obj2)
        {
            return !(line1 == obj2);
        }
        public static bool operator ==(Seg2D line1, Seg2D line2)
        {
            return line1 == (object)line2;
        }
        public static bool operator !=(Seg2D line1, Seg2D line2)
        {
            return line1 != (object)line2;
        }
        public static double operator ~(Seg2D line)
        {
            return line.Length;
        }

        public override bool Equals(object o)
        {
            return Equals(o, 0.0001);
        }
        /// <summary>
        /// Endpoints are compared in order, so a segment and its reverse are not equal.
        /// </summary>
        public bool Equals(object o, double tolerance)
        {
            if (o == null)
                return false;

            if (!(o is Seg2D))
                return false;

            Seg2D line = (Seg2D)o;

            return sttPoint.Equals(line.SttPoint, tolerance) && endPoint.Equals(line.EndPoint, tolerance);
        }


        public override int GetHashCode()
        {
            // Coordinates are rounded to one decimal before hashing, a coarser grid than the
            // 0.0001 tolerance Equals uses.
            double[] values = new double[] { 
                Math.Round(sttPoint.x,1), 
                Math.Round(sttPoint.y,1),
                Math.Round(endPoint.x,1), 
                Math.Round(endPoint.y,1) };

            int hash = HashCodeUtil.SEED;
            for (int i = 0; i < 4; i++)
            {
                hash = HashCodeUtil.Hash(hash, values[i]);
            }

            return hash;
        }
        public override string ToString()
        {
            return string.Format("SP:{0} EP:{1}", sttPoint.ToString("F1"), endPoint.ToString("F1"));
        }
        #endregion

        #region GetPoints(), GetBounds(), Overlaps(), GetLength()
        public Point2D_List GetPoints()
        {
            return Outline;
        }

        public Rect2D GetBounds()
        {
            return new Rect2D(SttPoint, EndPoint);
        }

        public bool Overlaps(Seg2D seg)
        {
            return Overlaps(seg, 0);
        }
        public bool Overlaps(Seg2D seg, double boundTol)
        {
            // Requires the ^ product of the two unit directions to be zero, so opposite directions
            // also pass.
            bool bEqDir = Constants.EqualsZero(Direction ^ seg.Direction);

            // Each distance is measured to the other segment's infinite line. Collinear segments
            // therefore pass even when their spans do not share any part, as long as one endpoint
            // lies within boundTol of the other's line.
            return bEqDir &&
                (Constants.EqualLessthan(GetDistance(seg.SttPoint), boundTol)
                || Constants.EqualLessthan(GetDistance(seg.EndPoint), boundTol)
                || Constants.EqualLessthan(seg.GetDistance(SttPoint), boundTol)
                || Constants.EqualLessthan(seg.GetDistance(EndPoint), boundTol));
        }
        public double GetLength()
        {
            return sttPoint.Distance(endPoint);
        }
        #endregion
    }

}
