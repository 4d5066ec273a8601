/*
 * Represents a 2D circular arc by center, radius, start angle and a signed sweep angle, so the end
 * angle is always start plus sweep and the sweep's sign sets the turning direction. Three of the
 * constructors derive these four values from points plus a bulge, from three points, or from two
 * points with a center and direction; each reads the start angle and sweep from the vectors
 * running from the center to the end points. Points, bulge, length and bounds are recomputed on
 * each read rather than stored. Normalize turns a negative sweep into a positive one over the same
 * arc, and Mirror and BoundRect call it, so both change the instance.
 */
using System;

namespace BELSAZO.Common.Geometry2D
{
    /// <summary>
    /// Arc2D structure defines an arc to be drawn.
    /// </summary>
    public struct Arc2D
    {
        /// <summary>
        /// Shared tolerance, used both for angles in radians (full-circle and sweep tests) and for
        /// distances (point equality, radius match, chord side).
        /// </summary>
        private const double TOL = 0.0001;

        #region Geomeric Member

        private Point2D center;							// 원호의 중심
        private double radius;							// 반지름 (양의 값)
        private double startAng;						// 시작 끝각
        /// <summary>
        /// Signed: positive or negative picks the direction that GetIncludeAng measures in
        /// throughout the type.
        /// </summary>
        private double sweepAng;						// 호의 각

        #endregion

        #region Property
        /// <summary>
        /// Arc의 중심
        /// </summary>
        public Point2D Center
        {
            get { return center; }
            set { center = value; }
        }

        /// <summary>
        /// Arc의 반지름 (양의 값)
        /// </summary>
        public double Radius
        {
            get { return radius; }
            set { radius = value; }
        }

        /// <summary>
        /// Arc의 시작 각도
        /// </summary>
        public double StartAng
        {
            get { return startAng; }
            set { startAng = value; }
        }
        /// <summary>
        /// Arc의 종료 각도
        /// </summary>
        public double EndAng
        {
            // Not wrapped into a range; e.g. start 3π/2 with sweep π gives 5π/2.
            get { return startAng + sweepAng; }
        }
        public double SweepAng
        {
            get { return sweepAng; }
            set { sweepAng = value; }
        }
        #endregion
        #region Computed Property
        /// <summary>
        /// A sweep within TOL of a full turn in either direction counts as a whole circle.
        /// </summary>
        public bool IsCircle { get { return Math.Abs(sweepAng) + TOL > 2 * Math.PI; } }
        public Point2D SttPoint { get { return this.Center + Vector2D.GetVector(this.StartAng) * this.Radius; } }
        public Point2D EndPoint { get { return this.Center + Vector2D.GetVector(this.EndAng) * this.Radius; } }
        public double Bulge
        {
            get
            {
                // Point halfway along the arc, at the start angle plus half the signed sweep.
                Point2D cenPt = this.Center + Vector2D.GetVector(this.StartAng + this.SweepAng / 2) * this.Radius;
                // Combines the unit chord direction with the vector from the start point to the
                // mid-arc point through ^, then negates it; the side of the chord that the mid-arc
                // point lies on decides the sign.
                double det = -(((this.EndPoint - this.SttPoint).Normalize()) ^ (cenPt - this.SttPoint));
                return det;
            }
        }
        public double Length
        {
            // Absolute value, so a clockwise arc still has a positive length; e.g. radius 2 and
            // sweep -π/2 give π.
            get { return Math.Abs(this.sweepAng * this.radius); }
        }
        #endregion
        #region Constructors
        /// <summary>
        /// Arc2D 생성자
        /// </summary>
        public Arc2D(Point2D cen, double r, double sttAng, double swpAng)
        {
            this.center = cen;
            this.radius = r;
            this.startAng = sttAng;
            this.sweepAng = swpAng;
        }
        /// <summary>
        /// two point, bulge를 이용하여 arc2D 생성
        /// </summary>
        /// <param name="sttPoint"></param>
        /// <param name="endPoint"></param>
        /// <param name="bulge"></param>
        public Arc2D(Point2D sttPoint, Point2D endPoint, double bulge)
        {
            // The center comes from the chord and bulge, but the radius and start angle are then
            // read from the start point alone.
            this.center = GeometryEngine2D.CenterOfArc(sttPoint, endPoint, bulge);
            Vector2D spVec = sttPoint - this.center;
            Vector2D epVec = endPoint - this.center;
            this.radius = ~spVec;
            this.startAng = spVec.GetRad2PI;
            // The bulge's sign picks the direction in which the included angle is measured.
            this.sweepAng = spVec.Normalize().GetIncludeAng(epVec.Normalize(), (bulge > 0 ? true : false)).GetRad2PI;
            // Gives the sweep the bulge's sign; a bulge of zero makes Math.Sign return 0 and so
            // gives a zero sweep.
            this.sweepAng *= Math.Sign(bulge);
        }
        /// <param name="sttPoint"></param>
        /// <param name="midPoint"></param>
        /// <param name="endPoint"></param>
        public Arc2D(Point2D sttPoint, Point2D midPoint, Point2D endPoint)
        {
            Point2D cen;
            GeometryEngine2D.CenterOfCircle(sttPoint, midPoint, endPoint, out cen);
            this.center = cen;
            Vector2D spVec = sttPoint - this.center;
            Vector2D epVec = endPoint - this.center;
            this.radius = ~spVec;
            this.startAng = spVec.GetRad2PI;
            // The sign of the ^ of the chord vector and the start-to-mid vector tells which side
            // of the chord the middle point lies on; a negative value is taken as
            // counterclockwise.
            bool _isCCW = ((endPoint - sttPoint) ^ (midPoint - sttPoint)) < 0;
            // Measures the included angle in that direction and makes it negative in the clockwise
            // case.
            this.sweepAng = spVec.Normalize().GetIncludeAng(epVec.Normalize(), _isCCW).GetRad2PI * (_isCCW ? 1 : -1);
        }
        /// <summary>
        /// two point, 원호중심, 회전방향을 이용하여 arc2D 생성 
        /// </summary>
        /// <param name="sttPoint"></param>
        /// <param name="endPoint"></param>
        /// <param name="cenPoint"></param>
        /// <param name="isCCW"></param>
        public Arc2D(Point2D sttPoint, Point2D endPoint, Point2D cenPoint, bool isCCW)
        {
            // The bulge is used only for its sign, which picks the measuring direction and the
            // sweep's sign; the given center is kept rather than recomputed.
            double _blg = GeometryEngine2D.BulgeOfArc(sttPoint, endPoint, cenPoint, isCCW);
            this.center = cenPoint;
            Vector2D spVec = sttPoint - this.center;
            Vector2D epVec = endPoint - this.center;
            this.radius = ~spVec;
            this.startAng = spVec.GetRad2PI;
            this.sweepAng = spVec.Normalize().GetIncludeAng(epVec.Normalize(), (_blg > 0 ? true : false)).GetRad2PI * Math.Sign(_blg);
        }
        #endregion
        #region MemberFunc
        /// <summary>
        /// SweepAng가 양의 방향이 되도록 하여 반환
        /// </summary>
        public void Normalize()
        {
            // E.g. start π/2 with sweep -π/2 becomes start 0 with sweep π/2, the same points
            // traced the other way; a zero or positive sweep is left unchanged.
            if (this.SweepAng < 0)
            {
                this.StartAng = MathTool.NormalizeAngle(this.StartAng + this.SweepAng, true);
                this.SweepAng = -this.SweepAng;
            }
        }
        /// <summary>
        /// 원호를 mirroring
        /// </summary>
        /// <param name="mrLine"></param>
        public void Mirror(Line2D mrLine)
        {
            this.Center = this.Center.GetMirror(mrLine);
            // Reflects the start direction as a unit vector rather than the start point, since the
            // center has already moved.
            this.StartAng = Vector2D.GetVector(this.StartAng).GetMirror(mrLine).GetRad2PI;
            // Reflection reverses the turning direction, so the sweep changes sign; Normalize then
            // makes it positive again by moving the start to the other end.
            this.SweepAng = -this.SweepAng;
            this.Normalize();
        }
        /// <summary>
        /// 원호의 반지름을 줄임
        /// </summary>
        public void Shrink(double radiusShrink)
        {
            // Changes only the radius; the center and angles stay, so both end points move along
            // their radial lines.
            this.radius -= radiusShrink;
        }
        /// <summary>
        /// 원호의 반지름을 늘림
        /// </summary>
        public void Enlarge(double radiusShrink)
        {
            this.radius += radiusShrink;
        }
        #endregion
        #region Tranlate
        /// <summary>
        /// arc를 polyline으로 변환
        /// </summary>
        public Polyline2D ToPoly(int verCount)
        {
            // Splits the signed sweep into verCount - 1 equal steps; e.g. verCount 5 and sweep π
            // give π/4 per step and three interior points.
            double _divAng = (this.EndAng - this.StartAng) / (verCount - 1);
            Polyline2D _poly = new Polyline2D();
            // The end points come from SttPoint and EndPoint rather than from the loop; with
            // verCount below 3 the loop is skipped and only these two vertices are returned.
            _poly.AddVertex(this.SttPoint);
            for (int i = 1; i < verCount - 1; i++)
            {
                Point2D ptCoor = this.center;
                ptCoor.x += this.radius * Math.Cos(this.StartAng + _divAng * i);
                ptCoor.y += this.radius * Math.Sin(this.StartAng + _divAng * i);
                _poly.AddVertex(ptCoor);
            }
            _poly.AddVertex(this.EndPoint);
            return _poly;
        }
        /// <summary>
        /// 3차원 plane에서 arc2d를 기술하는 3차원 좌표로 변환
        /// </summary>
        /// <param name="plane">기술하고자 하는 plane</param>
        public BELSAZO.Common.Geometry3D.Arc3D ToArc3D(BELSAZO.Common.Geometry3D.Plane3D plane)
        {
            // Each 2D point is lifted to 3D and mapped from plane coordinates to global ones; the
            // Arc3D is built from center, start and end, and no sweep or direction value is passed
            // to it.
            BELSAZO.Common.Geometry3D.Point3D cen = plane.GetCoordInGlobal(this.Center.ToPoint3D);
            BELSAZO.Common.Geometry3D.Point3D spt = plane.GetCoordInGlobal(this.SttPoint.ToPoint3D);
            BELSAZO.Common.Geometry3D.Point3D ept = plane.GetCoordInGlobal(this.EndPoint.ToPoint3D);
            BELSAZO.Common.Geometry3D.Arc3D _arc = new BELSAZO.Common.Geometry3D.Arc3D(cen, spt, ept);
            return _arc;
        }
        #endregion
        #region Get Function
        public Rect2D BoundRect
        {
            get
            {
                // Normalizes the arc itself, so reading this property rewrites StartAng and
                // SweepAng of a clockwise arc.
                this.Normalize();
                double endAng = this.StartAng + this.SweepAng;
                // Starts from the box around both end points, then adds each axis extreme that the
                // arc passes.
                Rect2D bRect = new Rect2D(this.SttPoint, this.EndPoint);
                // Tests the eight multiples of π/2 from 0 to 7π/2, so an arc whose end angle
                // passes 2π still catches its extremes; e.g. start 3π/2 with sweep π adds the
                // points at 3π/2, 2π and 5π/2.
                for (double angdiv = 0; angdiv < 4 * Math.PI; angdiv += Math.PI / 2d)
                {
                    if (this.StartAng <= angdiv && angdiv <= endAng)
                    {
                        Point2D _pt = this.Center + Vector2D.GetVector(angdiv) * this.Radius;
                        bRect |= _pt;
                    }
                }
                return bRect;
            }
        }
        /// <summary>
        /// boundary 외곽선에 포함되는지를 판단
        /// </summary>
        /// <param name="dir"></param>
        public bool IsInBoundDir(Vector2D dir)
        {
            // The angle from the start direction to dir is measured in the arc's own turning
            // direction.
            Vector2D _sVec = Vector2D.GetVector(this.startAng);
            double _ang = _sVec.GetIncludeAng(dir, (this.sweepAng > 0 ? true : false)).GetRad2PI;
            // A result within TOL of a full turn means dir matches the start direction, and that
            // counts as inside.
            if (_ang + TOL > 2 * Math.PI)
                return true;
            else
                return Math.Abs(this.sweepAng) + TOL > _ang;
        }
        /// <summary>
        /// boundary에 포함되는지를 판단
        /// </summary>
        /// <param name="pos"></param>
        /// <return>0 : 원호</return>
        /// <return>1 : 원호 안</return>
        /// <return>-1 : 원호 밖</return>
        public int IsInBoundPos(Point2D pos, bool isChord)
        {
            // Distance from the center to pos, reused for the radial test at the end.
            double posrad = ~(pos - this.center);
            if (isChord == true)
            {
                // Chord mode: a point more than TOL to the side of the chord that the sweep's sign
                // marks returns -1; points on the other side fall through to the radial test.
                Line2D cordLin = new Line2D(this.SttPoint, this.EndPoint);
                double disSign = cordLin.GetDisSign(pos) * Math.Sign(sweepAng);
                if (disSign > TOL)
                    return -1;
            }
            else
            {
                // Sector mode: the end points count as on the arc, the center as inside, and any
                // direction outside the sweep as outside, all before the radius is compared.
                if (pos.Equals(this.SttPoint, TOL) || pos.Equals(this.EndPoint, TOL)) return 0;
                if (posrad < TOL)
                    return 1;
                else if (IsInBoundDir((pos - this.center).Normalize()) == false)
                    return -1;
            }
            // Radial test: within TOL of the radius gives 0, otherwise sign(radius - distance);
            // e.g. radius 5 gives 1 at distance 3 and -1 at distance 7.
            if (Math.Abs(posrad - this.radius) < TOL)
                return 0;
            else
                return Math.Sign(this.radius - posrad);
        }
        #endregion
    }
}
