/*
 * Represents a circular arc in 3D by its center, start point, end point and radius, lying in the
 * Plane of its Geometry base. The constructors first fix that plane and convert their inputs into
 * its local coordinates with GetCoord. They then work out the arc there and map the results back
 * with GetCoordInGlobal. When a constructor rejects its input, it shows a message box and returns
 * with the field defaults. Outline, GetOutline and GetArc2D derive points or a 2D arc from the
 * stored points.
 */
namespace BELSAZO.Common.Geometry3D
{
	using System;
    using BELSAZO.Common.Geometry2D;

	/// <summary>
	/// Summary description for Arc3D.
	/// </summary>
	public class Arc3D : Geometry
	{
        /// <summary>
        /// These defaults remain when a constructor returns early, and radius then stays 0.
        /// </summary>
        private Point3D center = new Point3D();
        private Point3D sPoint = new Point3D();
        private Point3D ePoint = new Point3D();
		private double radius;

		public Point3D Center{get{return center;}}
		public double Radius{get{return radius;}}
		public Point3D SPoint{get{return sPoint;}}
		public Point3D EPoint{get{return ePoint;}}
		public Arc2D ToArc2D{get{return GetArc2D(Plane);}}
		/// <summary>
		/// Angle between the center-to-start and center-to-end vectors, converted from radians to
		/// degrees, so a quarter circle gives 90.
		/// </summary>
		public double BetweenAngle
		{
			get
			{
				return GeometricOperations.GetAngle(new Vector(center, sPoint), new Vector (center, ePoint)) * 180 / Math.PI;
			}
		}
		/// <summary>
		/// Same as GetOutline(18).
		/// </summary>
		public override Point3DList Outline
		{
			get
			{
				ArcIntersect pArc = new ArcIntersect(center, sPoint, ePoint);
				return MathRebar.GetArcPointsInPlane(pArc, 18);
			}
		}


		/// <summary>
		/// ±âº» »ý¼ºÀÚ
		/// </summary>
		/// <param name="centerPt"></param>
		/// <param name="startPt"></param>
		/// <param name="endPt"></param>
		public Arc3D(Point3D centerPt, Point3D startPt, Point3D endPt)
		{
            // If building the plane through the three points throws, a message is shown and
            // construction stops.
            try
            {
                Plane = new Plane3D(centerPt, startPt, endPt);
            }
            catch
            {
                System.Windows.Forms.MessageBox.Show("Error : Plane阑 积己且 荐 绝嚼聪促.");
                return;
            }

            center = centerPt;
            sPoint = startPt;
            radius = centerPt.GetDistance(startPt);

            Point3D centerLPt = Plane.GetCoord(centerPt);
            Point3D startLPt = Plane.GetCoord(startPt);
            Point3D endLPt = Plane.GetCoord(endPt);

            // The end point is rebuilt rather than stored: the local start is rotated about the
            // local center around the plane's z axis by the angle endPt makes, so the end lies at
            // the start's radius. Example: center (0,0,0), start (10,0,0) and end (0,5,0) give
            // radius 10 and an end 10 from the center, not 5.
            double betweenAngle = GeometricOperations.GetAngle(new Vector(centerLPt, startLPt), new Vector(centerLPt, endLPt));
            endLPt = startLPt.RotateTransformByZaxis(centerLPt, betweenAngle);

            ePoint = Plane.GetCoordInGlobal(endLPt);
		}

		/// <summary>
		/// Y-Z Æò¸éÀÌ ±âº»ÀÎ Arc »ý¼º
		/// </summary>
		/// <param name="plane"></param>
		/// <param name="centerPt"></param>
		/// <param name="startPt"></param>
		/// <param name="degAngle"></param>
		public Arc3D(Plane3D plane, Point3D centerPt, Point3D startPt, double degAngle)
		{
			if(plane == null)
			{
                System.Windows.Forms.MessageBox.Show("Error : Plane is null.");
				return;
			}

			// Cloning keeps later changes to the caller's plane from moving this arc.
			Plane = plane.Clone();
			center = centerPt;
			sPoint = startPt;
			radius = centerPt.GetDistance(startPt);


			Point3D centerLPt = Plane.GetCoord(centerPt);
            Point3D startLPt = Plane.GetCoord(startPt);
            // degAngle is in degrees while the rotation takes radians, so 90 becomes π/2.
            double radAngle = degAngle * Math.PI / 180;

            Point3D endLPt = startLPt.RotateTransformByZaxis(centerLPt, radAngle);

			ePoint = Plane.GetCoordInGlobal(endLPt);
		}

		/// <summary>
		/// Y-Z Æò¸éÀÌ ±âº»ÀÎ Arc »ý¼º
		/// </summary>
		/// <param name="centerPt"></param>
		/// <param name="startPt"></param>
		/// <param name="degAngle"></param>
        public Arc3D(Point3D centerPt, Point3D startPt, double degAngle) : this(new Plane3D(), centerPt, startPt, degAngle)
		{

		}

		/// <summary>
		/// XY Æò¸éÀÌ ±âº»ÀÎ Arc »ý¼º
		/// </summary>
        /// <param name="plane"></param>
		/// <param name="centerPt"></param>
		/// <param name="radius"></param>
		/// <param name="startAngle"></param>
		/// <param name="endAngle"></param>
		public Arc3D(Plane3D plane, Point3D centerPt, double radius, double startAngle, double endAngle)
		{
            if (plane == null)
            {
                System.Windows.Forms.MessageBox.Show("Error : Plane is null.");
                return;
            }

            Plane = plane.Clone();
            center = centerPt;
            this.radius = radius;

            Point3D centerLPt = Plane.GetCoord(centerPt);
            // Both ends come from rotating the point one radius along local +x, so angles are
            // measured from local +x and radius is used as given. Example: radius 5 and startAngle
            // 0 put the start 5 along local x.
            Point3D refPnt = centerLPt.OffsetX(radius);
            Point3D startLPt = refPnt.RotateTransformByZaxis(centerLPt, MathTool.RAD(startAngle));
            Point3D endLPt = centerLPt.OffsetX(radius).RotateTransformByZaxis(centerLPt, MathTool.RAD(endAngle));

            sPoint = Plane.GetCoordInGlobal(startLPt);
            ePoint = Plane.GetCoordInGlobal(endLPt);
		}

		/// <summary>
		/// XY Æò¸éÀÌ ±âº»ÀÎ Arc »ý¼º
		/// </summary>
		/// <param name="centerPt"></param>
		/// <param name="radius"></param>
		/// <param name="startAngle"></param>
		/// <param name="endAngle"></param>
        public Arc3D(Point3D centerPt, double radius, double startAngle, double endAngle)
            : this(new Plane3D(), centerPt, radius, startAngle, endAngle)
		{
		}

        /// <summary>
        /// »ý¼º ÇÔ¼ö
        /// </summary>
        /// <param name="arcPnts">arc »ý¼ºÁ¡ (sPnt, midPnt, ePnt)</param>
        public Arc3D(Point3D[] arcPnts)
        {
            // Exactly three points are required: start, middle and end.
            if(arcPnts == null || arcPnts.Length != 3)
            {
                System.Windows.Forms.MessageBox.Show("Error : Arc甫 积己窍扁 困秦辑绰 3俺狼 痢捞 鞘夸钦聪促.");
                return;
            }

            if (GeometricOperations.Check3PointsMakeALine(arcPnts[0], arcPnts[1], arcPnts[2]))
            {
                System.Windows.Forms.MessageBox.Show("Error : 技痢捞 窍唱狼 流急惑俊 粮犁钦聪促.");
                return;
            }

            try
            {
                Plane = new Plane3D(arcPnts[0], arcPnts[1], arcPnts[2]);
            }
            catch
            {
                System.Windows.Forms.MessageBox.Show("Error : Plane阑 积己且 荐 绝嚼聪促.");
                return;
            }

            Point3D[] lPnts = new Point3D[5];
            lPnts[0] = Plane.GetCoord(arcPnts[0]);
            lPnts[1] = Plane.GetCoord(arcPnts[1]);
            lPnts[2] = Plane.GetCoord(arcPnts[2]);

            // Midpoints of the chords p0–p1 and p1–p2; the center lies on the perpendicular
            // bisector through each.
            lPnts[3] = (lPnts[0] + lPnts[1]) / 2;
            lPnts[4] = (lPnts[1] + lPnts[2]) / 2;

            // Crossing a chord with the local z axis gives the in-plane direction perpendicular to
            // that chord.
            Vector vecA = new Vector(lPnts[3], lPnts[1]).VectorProduct(new Vector(lPnts[3], lPnts[3].OffsetZ(1)));
            Vector vecB = new Vector(lPnts[4], lPnts[2]).VectorProduct(new Vector(lPnts[4], lPnts[4].OffsetZ(1)));

            Plane3D secPlane = new Plane3D(lPnts[4], vecB, new Vector(0, 0, 1));

            // The first bisector line meets a plane holding the second bisector and the z axis at
            // the local center.
            Point3D centPnt = secPlane.GetIntersectPoint(lPnts[3], vecA);

            // The outer points are ordered by their angle from +X about the local center, and the
            // smaller becomes sPoint. The middle point is not kept, and equal angles give
            // arcPnts[2] for both ends.
            double angStart = GeometricOperations.GetAngle(Vector.PosXAxis, new Vector(centPnt, lPnts[0]).Normalize);
            double angEnd = GeometricOperations.GetAngle(Vector.PosXAxis, new Vector(centPnt, lPnts[2]).Normalize);

            center = Plane.GetCoordInGlobal(centPnt);
            sPoint = angStart < angEnd ? arcPnts[0].Clone() : arcPnts[2].Clone();
            ePoint = angStart > angEnd ? arcPnts[0].Clone() : arcPnts[2].Clone();

            radius = center.GetDistance(sPoint);            
        }

		/// <summary>
		/// get outline points of the arc divided by divAngle
		/// </summary>
		/// <param name="divAngle"></param>
		/// <returns></returns>
		public Point3DList GetOutline(double divAngle)
		{
			ArcIntersect pArc = new ArcIntersect(center, sPoint, ePoint);
			return MathRebar.GetArcPointsInPlane(pArc, divAngle);
		}

		public Arc2D GetArc2D(Plane3D plane)
		{
			Point2D pStPt, pMdPt, pEdPt;
			Arc2D pArc;
			
			// Start, the third outline point and end are projected into the given plane's local
			// coordinates and turned into 2D points for a three-point Arc2D; Outline is recomputed
			// here.
			Point3D sPtsLocal = plane.GetCoord(SPoint);
			pStPt = sPtsLocal.ToPoint2D;
			Point3D mPtsLocal = plane.GetCoord(Outline[2]);
			pMdPt = mPtsLocal.ToPoint2D;
			pEdPt = plane.GetCoord(EPoint).ToPoint2D;
			
			pArc = new Arc2D(pStPt, pMdPt, pEdPt);
			return pArc;
		}
	}
}
