/*
 * Static 2D geometry routines built on Point2D, Vector2D, Line2D, Arc2D and Polyline2D: section
 * classification, scaling, a convex hull, bounding boxes, interval arithmetic, angles in degrees,
 * distances, perpendicular feet, intersections, arc centres and bulges, trimming, merging,
 * coordinate-system conversion and polyline comparison. Low-level primitives (Point2Line,
 * CrossLineLine, CrossLineCircle, CrossCircleCircle, IsOnSeg) feed the segment and arc filters,
 * which feed the polyline intersection and trimming routines. TrimPLineByPLine is then reused by
 * TrimPLineByLine and by the merge methods, and the hull walk pairs GetDownPnt with the private
 * GetMinXDegree. No fields are declared, so calls share no state and need no particular order;
 * many comparisons use a fixed tolerance of 0.01.
 */
using System;
using BELSAZO.Common.Types;

namespace BELSAZO.Common.Geometry2D
{
	/// <summary>
	/// Holds only static methods plus an empty constructor, so an instance adds no behaviour.
	/// </summary>
	public class GeometryEngine2D
	{
		public GeometryEngine2D()
		{
		}

		/// <summary>
		/// 根据截面坐标点表获取截面类型：
		/// -1:错误
		///  0:一个中心点（方）
		///  1:两个点（圆形）
		///  2:三个点（三角形，等边）
		///  3:三个点（三角形，等腰）
		///  4:三个点（三角形，不等边）
		///  5:四个以上点
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns>截面类型,读取错误返回-1</returns>
		public static int GetSectionType(Point2D_List pntList)
		{
			// The point count decides the type first; only exactly three points reach the
			// side-length tests.
			if (pntList.Count<1)
				return (-1);
			if (pntList.Count==1)
				return (0);
			if (pntList.Count==2)
				return (1);
			if (pntList.Count==3)
			{
				// Each distance is truncated to an int before comparison, so equality means equal
				// integer parts: sides 3.2, 3.9 and 3.5 all become 3 and give type 2, while 2.9,
				// 3.0 and 4.5 become 2, 3 and 4 and give type 4.
				int dist12=(int)Dist2P(pntList[0],pntList[1]);
				int dist23=(int)Dist2P(pntList[1],pntList[2]);
				int dist31=(int)Dist2P(pntList[2],pntList[0]);
				if ((dist12==dist23)&&(dist12==dist31))
					return (2);
				// Reached only when the three are not all equal, so any single matching pair, such
				// as 5, 5 and 8, gives type 3.
				if ((dist12==dist23)||(dist23==dist31)||(dist12==dist31))
					return (3);
				return (4);
			}
			if (pntList.Count>3)
			{
				System.Windows.Forms.MessageBox.Show("还未实现");
			}
			return (-1);
		}
		#region 坐标转换
		/// <summary>
		/// 按比例转换坐标点。
		/// </summary>
		/// <param name="basePnt"></param>
		/// <param name="scale"></param>
		/// <param name="changePnt"></param>
		/// <returns></returns>
		public static Point2D GetLocalPoint(Point2D basePnt, double scale, Point2D changePnt)
		{
			// Scales changePnt about basePnt: result = base + (change − base) · scale. Base (1,1),
			// scale 2 and change (3,2) give (5,3); scale 1 returns changePnt's position and scale
			// 0 returns basePnt's.
			Point2D pnt=basePnt;
			pnt.x+=(changePnt.x-basePnt.x)*scale;
			pnt.y+=(changePnt.y-basePnt.y)*scale;
			return (pnt);
		}

		/// <summary>
		/// 按比例转换多义线。
		/// </summary>
		/// <param name="basePnt"></param>
		/// <param name="scale"></param>
		/// <param name="changePline"></param>
		/// <returns></returns>
		public static Polyline2D GetLocalPline(Point2D basePnt, double scale, Polyline2D changePline)
		{
			Polyline2D pLine=new Polyline2D();
			for(int i=0;i<changePline.VertexCount;i++)
			{
				Point2D pnt=changePline.GetPoint(i);
				pnt=GetLocalPoint(basePnt,scale,pnt);
				// Each vertex keeps its bulge and attribute as they are; only positions are scaled
				// about basePnt.
				pLine.AddVertex(pnt,changePline.GetBulge(i),changePline.GetAttrib(i));
			}
			// Closure is taken from the source so a closed outline stays closed.
			if (changePline.IsClosed)
				pLine.Close();
			return (pLine);
		}
		#endregion
		#region 和块相关的几何算法(凸包)
		/// <summary>
		/// 获取包络线
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public static Polyline2D GetEnvelopePline(Point2D_List pntList)
		{
			// A hull needs at least three points; smaller inputs give null rather than an empty
			// polyline.
			if (pntList.Count<3)
				return (null);

			// The gift-wrapping walk starts from the lowest point (leftmost among near-equal y),
			// which lies on the hull.
			Point2D downPnt = GetDownPnt(pntList);
			Point2D pnt2 = downPnt;
			// A virtual previous point 10 units to the left makes the first reference heading
			// point along +x, so the first pick is the point with the smallest turn from that
			// heading as measured by Degree.
			Point2D virPnt = new Point2D(pnt2.x-10, pnt2.y);
			Polyline2D pLine = new Polyline2D();
			pLine.AddVertex(pnt2);
			Point2D pnt3 = GetMinXDegree(virPnt, pnt2, pntList);

			// The walk stops when the next pick lies within tolerance 1 of the start, or after
			// 10000 steps, which bounds the loop if it never gets back to the start.
			for (int j = 0; ((!pnt3.Equals(downPnt,1)) && (j < 10000)); j++)
			{
				// The window shifts: the current vertex becomes the previous point and the new
				// pick the current vertex before the next search.
				virPnt = pnt2;
				pnt2 = pnt3;
				pLine.AddVertex(pnt2);
				pnt3 = GetMinXDegree(virPnt, pnt2, pntList);
			}
			// The closing edge back to the start comes from Close, so the start vertex is not
			// appended a second time.
			pLine.Close();
			return (pLine);
		}
		#endregion

		#region 和矩形相关的几何算法
		/// <summary>
		/// 逆时针获得矩形四个点（起点buttom-left,第二个end-left,第3个end-right,第四个buttom-right）
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public static Rect2D GetBoundRec(Point2D_List pntList)
		{
			// pnt1 accumulates (min x, max y) and pnt2 (max x, min y), the top-left and
			// bottom-right corners; the seeds are the extreme doubles so the first point replaces
			// them. An empty list leaves the seeds in place.
			Point2D pnt1=new Point2D(Double.MaxValue,Double.MinValue);
			Point2D pnt2=new Point2D(Double.MinValue,Double.MaxValue);
			foreach(Point2D pnt in pntList)
			{
				if (pnt.x < pnt1.x)
					pnt1.x = pnt.x;
				if (pnt.y > pnt1.y)
					pnt1.y = pnt.y;
				if (pnt.x > pnt2.x)
					pnt2.x = pnt.x;
				if (pnt.y < pnt2.y)
					pnt2.y = pnt.y;
			}
			return (new Rect2D(pnt1,pnt2));
		}

		/// <summary>
		/// 获取多段线的外包矩形
		/// </summary>
		/// <param name="pline"></param>
		/// <returns></returns>
		public static Rect2D GetBoundRec(Polyline2D pline)
		{
			// Only vertex positions are collected, so arc bulges between vertices do not widen the
			// rectangle.
			Point2D_List pntList=new Point2D_List();
			for (int i = 0; i < pline.VertexCount; i++)
				pntList.Add(pline.GetPoint(i));
			return (GetBoundRec(pntList));
		}

		/// <summary>
		/// 寻找最下的坐标点
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public static Point2D GetDownPnt(Point2D_List pntList)
		{
			// Seeded from element 0, so the list must not be empty.
			Point2D curPnt=pntList[0];
			foreach(Point2D pnt in pntList)
			{
				// A strictly lower y wins outright; a y within 0.01 of the current one wins only
				// with a smaller x. Current (5,0) then (2,0.004) selects (2,0.004).
				if (pnt.y < curPnt.y)
					curPnt=pnt;
				else if ((Math.Abs(pnt.y-curPnt.y) < 0.01)&&(pnt.x<curPnt.x))
					curPnt = pnt;
			}
			return (curPnt);
		}
		#endregion
		#region 和相交相关的几何算法
		/// <summary>
		/// 获取与基准点在基准点和前一点连线的左边第一个(偏移度数最小的点即为最左的点)。
		/// </summary>
		/// <param name="prePnt"></param>
		/// <param name="basePnt"></param>
		/// <param name="pntList"></param>
		/// <returns></returns>
		private static Point2D GetMinXDegree(Point2D prePnt,Point2D basePnt,Point2D_List pntList)
		{
			// Any turn below 360 degrees beats the seed; if every point is skipped the default
			// Point2D is returned.
			double dMinDegree=360;
			double deg;
			Point2D minPnt;
			minPnt=new Point2D();
			foreach (Point2D thisPnt in pntList)
			{
				// Points within 1 of the current vertex, or on the segment from the previous
				// vertex to it, are excluded, which removes the vertex just left and points lying
				// on the edge already walked.
				if ((basePnt.Equals(thisPnt,1))||IsOnSeg(thisPnt,prePnt,basePnt,1))
					continue;
				// Turn from heading prePnt→basePnt to heading basePnt→thisPnt, in degrees from 0
				// to 360: heading 350° followed by heading 20° gives 20 − 350 = −330, wrapped to
				// 30.
				deg=Degree(prePnt,basePnt,basePnt,thisPnt);
				if (deg<0)
					deg+=360;
				// Candidates within 1 degree of the current best count as ties: the candidate
				// replaces the best when the best lies on the segment from prePnt to the candidate
				// (tolerance 1).
				if (deg<dMinDegree)
				{
					minPnt=thisPnt;
					dMinDegree=deg;
				}
				else if ((Math.Abs(deg-dMinDegree)<1)&&(IsOnSeg(minPnt,prePnt,thisPnt,1)))
					minPnt=thisPnt;
			}
			return (minPnt);
		}
		#endregion

		#region 和面积相关的几何算法
		/// <summary>
		/// 获取两个相交矩形的公共矩形
		/// </summary>
		/// <param name="term1"></param>
		/// <param name="term2"></param>
		/// <returns></returns>
		public static Point2D GetTermIntersect(Point2D term1, Point2D term2)
		{
			// A Point2D here carries an interval, x its lower end and y its upper end. The overlap
			// of (2,8) and (5,10) is (5,8); for disjoint intervals x ends up above y.
			double x = Math.Max(term1.x, term2.x);
			double y = Math.Min(term1.y, term2.y);
			return (new Point2D(x, y));
		}

		/// <summary>
		/// 获取以三点组成的三角形长度（以第一点为起始点顺时针转过第三点的高度,第一点和第二点是两个公共点）
		/// </summary>
		/// <param name="px1"></param>
		/// <param name="py1"></param>
		/// <param name="px2"></param>
		/// <param name="py2"></param>
		/// <param name="px3"></param>
		/// <param name="py3"></param>
		/// <returns></returns>
		public static double GetLength(
			double px1, double py1, 
			double px2, double py2, 
			double px3, double py3)
		{
			// Signed distance of the third point from the line through the first two: |P1P3| times
			// the sine of the angle turned from P1→P2 to P1→P3. P1 (0,0), P2 (1,0), P3 (2,3) give
			// an angle near 0.983 rad and |P1P3| near 3.606, so 3.0; P3 (2,−3) gives −3.0.
			Vector2D termL = new Vector2D(
				px2 - px1, 
				py2 - py1);
			Vector2D termFront = new Vector2D(px3 - px1, py3 - py1);
			double lengthBase = termL.GetRad2PI;
			double lengthFront = termFront.GetRad2PI;
			// Adding 2π keeps the included angle in [0, 2π) when P1→P3 has a smaller GetRad2PI
			// angle than P1→P2.
			double includeAng = (lengthFront >= lengthBase) ? lengthFront - lengthBase : lengthFront + 2*Math.PI - lengthBase;
			return (termFront.AbsoluteValue * Math.Sin(includeAng));
		}

		/// <summary>
		/// 获取以两点及一点组成的三角形长度（以第一点为起始点顺时针转过第三点的高度,第一点和第二点是两个公共点）
		/// </summary>
		/// <param name="startPt"></param>
		/// <param name="lastPt"></param>
		/// <param name="target"></param>
		/// <returns></returns>
		public static double GetLength(
			Point2D startPt, 
			Point2D lastPt, 
			Point2D target)
		{
			// Unpacks the coordinates and defers to the numeric overload.
			return (GetLength(startPt.x, startPt.y, lastPt.x, lastPt.y, target.x, target.y));
		}

		/// <summary>
		/// 获取两个相交矩形的相加矩形
		/// </summary>
		/// <param name="term1"></param>
		/// <param name="term2"></param>
		/// <returns></returns>
		public static Point2D GetTermAddition(Point2D term1, Point2D term2)
		{
			// Smaller lower end and larger upper end: (2,8) and (5,10) give (2,10); any gap
			// between the two intervals is covered too.
			double x = Math.Min(term1.x, term2.x);
			double y = Math.Max(term1.y, term2.y);
			return (new Point2D(x, y));
		}

		/// <summary>
		/// 获取基准矩形减去相交矩形（相交处过短）产生的矩形序列（一个或零个）
		/// </summary>
		/// <param name="termBase"></param>
		/// <param name="termSub"></param>
		/// <returns></returns>
		public static Point2D_List GetTermSubtract(Point2D termBase, Point2D termSub)
		{
			Point2D_List pntList = new Point2D_List();
			// Left remainder: base from its lower end up to where sub begins, capped at base's
			// upper end. Base (0,10) minus sub (3,5) adds (0,3).
			double yLimit = Math.Min(termSub.x, termBase.y);
			if (termBase.x < yLimit)
				pntList.Add(new Point2D(termBase.x, yLimit));
			// Right remainder: from where sub ends, at least base's lower end, to base's upper
			// end; the same example adds (5,10). A sub strictly inside base yields two pieces, a
			// sub (0,10) covering base (3,5) yields none, and sub (12,15) against base (0,10)
			// yields (0,10) alone.
			double xLimit = Math.Max(termSub.y, termBase.x);
			if (xLimit < termBase.y)
				pntList.Add(new Point2D(xLimit, termBase.y));

			return (pntList);
		}

		/// <summary>
		/// 获取基准矩形减去相交矩形序列（相交处过短）产生的矩形序列
		/// </summary>
		/// <param name="termBase"></param>
		/// <param name="termSubList"></param>
		/// <returns></returns>
		public static Point2D_List GetTermSubtract(Point2D termBase, Point2D_List termSubList)
		{
			// The list starts as the base interval and each sub interval is removed from every
			// current piece in turn; with no subs the base is returned alone.
			Point2D_List pntList = new Point2D_List();
			pntList.Add(termBase);
			for (int i = 0; i < termSubList.Count; i++)
			{
				Point2D term1 = termSubList[i];
				for (int j = 0; j < pntList.Count; j++)
				{
					Point2D term2 = pntList[j];
					Point2D_List outList = GetTermSubtract(term2, term1);
					// Each piece is replaced in place by its remainders: after RemoveAt, j steps
					// back and then advances once per inserted piece, so the scan resumes past
					// them and the same sub is not applied to them again. Base (0,10) with sub
					// (3,5): [(0,10)] becomes [(0,3),(5,10)] and j ends at 1.
					pntList.RemoveAt(j);
					j--;
					for (int k = 0; k < outList.Count; k++)
					{
						pntList.Insert(j + 1, outList[k]);
						j++;
					}
				}
			}

			return (pntList);
		}
		#endregion
		#region 角度
		/// <summary>
		/// Direction of the origin→point vector in degrees, converted from GetRad2PI by
		/// MathTool.DEG.
		/// </summary>
		public static double Degree(Point2D point)
		{
			double deg=MathTool.DEG(point.ToVector.GetRad2PI);
			return (deg);
		}
		/// <summary>
		/// Direction of sttPoint→endPoint in degrees.
		/// </summary>
		public static double Degree(Point2D sttPoint,Point2D endPoint)
		{
			return (Degree((endPoint-sttPoint).ToPoint2D));
		}

		/// <summary>
		/// 返回从P1到P2和从P3到P4的角度
		/// </summary>
		/// <param name="sttPoint1"></param>
		/// <param name="endPoint1"></param>
		/// <param name="sttPoint2"></param>
		/// <param name="endPoint2"></param>
		/// <returns></returns>
		public static double Degree(Point2D sttPoint1,Point2D endPoint1,Point2D sttPoint2,Point2D endPoint2)
		{
			// Turn from the first direction to the second, wrapped into [0, 360) and snapped to 0
			// within 0.01: first direction 350° and second 10° give −340, then 20.
			double dCrossDegree=Degree(sttPoint2,endPoint2)-Degree(sttPoint1,endPoint1);
			if (Math.Abs(dCrossDegree)<0.01)
				return (0);
			if (dCrossDegree<0)
				dCrossDegree=360+dCrossDegree;
			if (dCrossDegree>=360)
				dCrossDegree=dCrossDegree-360;
			// Checked again after wrapping, so a raw difference of −359.995, which wraps to 0.005,
			// is also reported as 0.
			if (Math.Abs(dCrossDegree)<0.01)
				dCrossDegree=0;
			return (dCrossDegree);
		}

		/// <summary>
		/// 获取两向量的最小夹角
		/// </summary>
		/// <param name="sttPoint1"></param>
		/// <param name="endPoint1"></param>
		/// <param name="sttPoint2"></param>
		/// <param name="endPoint2"></param>
		/// <returns></returns>
		public static double MinCrosDegree(Point2D sttPoint1,Point2D endPoint1,Point2D sttPoint2,Point2D endPoint2)
		{
			// Smallest angle between the two directions via AbsMinDeg, where exactly opposite
			// directions count as 0.
			double dCrossDegree=Degree(sttPoint2,endPoint2);
			double dDeg=Degree(sttPoint1,endPoint1);
			return (AbsMinDeg(dCrossDegree,dDeg));
		}
		/// <summary>
		/// 反射点
		/// </summary>
		/// <param name="pt"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		public static bool Mirror(ref Point2D pt,Point2D sttPoint,Point2D endPoint)
		{
			// A point on the line is its own mirror image, so false is returned and pt is left as
			// it is; IsOnLine also reports true when any two of the three points coincide.
			if (IsOnLine(pt,sttPoint,endPoint))
				return (false);
			// Builds a perpendicular through pt (line direction plus 90°, in radians) and
			// intersects it with the mirror line to get the foot point1.
			double deg=Degree(sttPoint,endPoint)*Math.PI/180+Math.PI/2;
			Point2D point1;
			CrossLineLine(new Line2D(sttPoint,endPoint),new Line2D(pt,new Point2D(pt.x+Math.Cos(deg),pt.y+Math.Sin(deg))),out point1);
			// pt then moves twice its distance toward the foot. For pt (1,2) and the line
			// (0,0)–(4,0): foot (1,0), distance 2, heading 270°, result (1,−2).
			deg=Degree(pt,point1)*Math.PI/180;
			double dist=Dist2P(pt,point1);
			pt.x=pt.x+2*dist*Math.Cos(deg);
			pt.y=pt.y+2*dist*Math.Sin(deg);
			return (true);
		}

		/// <summary>
		/// 求两角度间的最小绝对值
		/// </summary>
		/// <param name="deg1"></param>
		/// <param name="deg2"></param>
		/// <returns></returns>
		public static double AbsMinDeg(double deg1,double deg2)
		{
			// Difference of two angles in degrees folded into [0,180]: 10 and 350 give 340, then
			// 20. Only an exact 180 maps to 0, so 179.99 stays.
			double dReturn=Math.Abs(deg1-deg2);
			// Repeated subtraction handles differences of several turns; exactly 360 stays here
			// and becomes 0 through the min below.
			while (dReturn>360)
				dReturn-=360;
			dReturn=Math.Min(dReturn,360-dReturn);
			if (dReturn==180)
				dReturn=0;
			return (dReturn);
		}
		#endregion
		#region 距离/位移
		/// <summary>
		/// 两点之间的距离
		/// </summary>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <returns></returns>
		public static double Dist2P(Point2D sttPoint,Point2D endPoint)
		{
			// Length of the difference vector; ~ is used as a vector's length throughout this
			// class.
			Vector2D vector;
			vector=(sttPoint-endPoint);
			return (~vector);
		}
		/// <summary>
		/// 点到直线距离
		/// </summary>
		/// <param name="point"></param>
		/// <param name="line"></param>
		/// <returns></returns>
		public static double DistPL(Point2D point,Line2D line)
		{
			// Distance to the infinite line, measured to the foot given by Point2Line.
			Point2D po=Point2Line(point,line);
			return (~(po-point));
		}
		/// <summary>
		/// 点到线段距离计算
		/// </summary>
		/// <param name="point"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <returns></returns>
		public static double DistPS(Point2D point,Point2D sttPoint,Point2D endPoint)
		{
			int iFL;
			double side;
			Point2D pointv;
			// Fixed 0.01 band handed to Point2Seg; it only affects which end code comes back.
			double line_range=0.01;
			Point2Seg(point,sttPoint,endPoint,line_range,out pointv,out side,out iFL);
			double dist=0;
			// A foot beyond the start (−3) or beyond the end (3) measures to that endpoint; any
			// other code, including −2 and 2 for feet within the band of an end, measures to the
			// foot.
			if (iFL == -3)//FL_OF_S_S
				dist=Dist2P(point,sttPoint);
			else if (iFL == 3)//FL_OF_S_E
				dist=Dist2P(point,endPoint);
			else
				dist=Dist2P(point,pointv);

			return (dist);
		}
		/// <summary>
		/// 平面上两点沿定方向的距离
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <returns></returns>
		public static double Dist2PByLine(Point2D p1,Point2D p2,Point2D sttPoint,Point2D endPoint)
		{
			int iFL;
			double side;
			Point2D p1src,p2src;
			double line_range=0.01;
			// Both points are projected onto the infinite line through sttPoint and endPoint and
			// the feet's separation is returned; p1 (0,5) and p2 (3,−2) against the x axis give 3.
			// The side and code outputs are discarded.
			Point2Seg(p1,sttPoint,endPoint,line_range,out p1src,out side,out iFL);
			Point2Seg(p2,sttPoint,endPoint,line_range,out p2src,out side,out iFL);
			return (Dist2P(p1src,p2src));
		}

		public static double Dist2PByLine(Point2D p1,Point2D p2,Line2D line)
		{
			// Same along-line distance, projecting with Point2Line onto a Line2D.
			Point2D p1src=Point2Line(p1,line);
			Point2D p2src=Point2Line(p2,line);
			return (Dist2P(p1src,p2src));
		}
		#endregion
		#region 求多义线的最大垂线长度
		/// <summary>
		/// 求多义线投影到一直线的最大距离
		/// </summary>
		/// <param name="polyline"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <returns></returns>
		public static double MaxLengthOfPoly2Line(Polyline2D polyline,Point2D sttPoint,Point2D endPoint)
		{
			// A zero-length polyline or coincident direction points give 0 before any Line2D is
			// built.
			if (polyline.GetLength()==0)
				return (0);
			if (sttPoint==endPoint)
				return (0);
			return (MaxLengthOfPoly2Line(polyline,new Line2D(sttPoint,endPoint)));
		}
		/// <summary>
		/// 求多义线投影到一直线的最大距离
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="line"></param>
		/// <returns></returns>
		public static double MaxLengthOfPoly2Line(Polyline2D pLine,Line2D line)
		{
			// Reads ObjCount + 1 positions, indices 0 to ObjCount.
			if (pLine.ObjCount==0)
				return (0);
			double	dLength=0;
			Point2D pnt;
			Point2D_List crossList=new Point2D_List();
			int iCount=pLine.ObjCount;
			for (int i = 0; i <= iCount; i++)
			{
				// Only vertices are projected, so arc bulges do not extend the result.
				pnt=pLine.GetPoint(i);
				pnt=Point2Line(pnt,line);
				crossList.Add(pnt);
			}
			if ( crossList.Count > 0)
			{
				// All ordered pairs, each point with itself included, are measured and
				// MathTool.Max picks the largest, the length of the vertices' shadow on the line:
				// projections at 0, 4 and 1 along the line give 4.
				System.Collections.ArrayList lenList=new System.Collections.ArrayList();
				for(int i=0;i<crossList.Count;i++) 
				{
					pnt=crossList[i];
					for(int j=0;j<crossList.Count;j++)
						lenList.Add(Dist2P(pnt,crossList[j]));
				}
				dLength=(double)MathTool.Max(lenList);
			}
			return (dLength);
		}
		#endregion

		#region 和图形结构相关的几何算法
		/// <summary>
		/// 获取图形内部的点
		/// </summary>
		/// <param name="pntList">图形按序矩阵</param>
		/// <param name="index">顶点序列</param>
		/// <param name="inDistance">距顶点的最大距离</param>
		/// <returns></returns>
		public static Point2D GetPointInVertex(Point2D_List pntList,int index,double inDistance)
		{
			// Needs at least three points, otherwise the default Point2D comes back; index must
			// lie in [0, Count).
			if (pntList.Count < 3)
				return (new Point2D());
			// Neighbours wrap around, so index 0 pairs with the last point and the last point with
			// point 0.
			int iPrePos = index - 1;
			if (iPrePos < 0)
				iPrePos = pntList.Count - 1;
			int iNextPos = index + 1;
			if (iNextPos > pntList.Count - 1)
				iNextPos = 0;
			Line2D line1 = new Line2D(pntList[iPrePos], pntList[index]);
			Line2D line2 = new Line2D(pntList[index], pntList[iNextPos]);
			// Both edges are shifted by inDistance with GetOffset; their intersection is
			// inDistance from both edges near the vertex, on whichever side GetOffset and the
			// vertex order select.
			line1 = line1.GetOffset(inDistance);
			line2 = line2.GetOffset(inDistance);
			Point2D ptCross;
			ptCross = new Point2D();
			// The return code is ignored: for parallel offset edges CrossLineLine yields the
			// default Point2D, which is then returned.
			CrossLineLine(line1,line2,out ptCross);
			return (ptCross);
		}

		/// <summary>
		/// 获取图形内部的点
		/// </summary>
		/// <param name="pntList">图形按序矩阵</param>
		/// <param name="index">顶点序列</param>
		/// <param name="inDistance">距顶点的最大距离</param>
		/// <returns></returns>
		public static Point2D GetPointInVertex(Point2D[] pntList,int index,double inDistance)
		{
			// Array form of the same computation, using Length in place of Count.
			if (pntList.Length < 3)
				return (new Point2D());
			int iPrePos = index - 1;
			if (iPrePos < 0)
				iPrePos = pntList.Length - 1;
			int iNextPos = index + 1;
			if (iNextPos > pntList.Length - 1)
				iNextPos = 0;
			Line2D line1 = new Line2D(pntList[iPrePos], pntList[index]);
			Line2D line2 = new Line2D(pntList[index], pntList[iNextPos]);
			line1 = line1.GetOffset(inDistance);
			line2 = line2.GetOffset(inDistance);
			Point2D ptCross;
			ptCross = new Point2D();
			CrossLineLine(line1,line2,out ptCross);
			return (ptCross);
		}

		/// <summary>
		/// 获取垂直方向上的两点,垂直方向为以 PT1 到 PT2 方向左转或右转 90 度的方向
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <param name="Distance"></param>
		/// <param name="bLeft"></param>
		/// <returns></returns>
		public static Point2D[] GetVerticalPoints(Point2D pt1,Point2D pt2,double Distance,bool bLeft)
		{
			// Endpoints within 0.01 have no direction, so two origin points are returned.
			if (pt1.Equals(pt2,0.01))
			{
				Point2D[] vPoints=new Point2D[2];
				vPoints[0]=new Point2D(0, 0);
				vPoints[1]=new Point2D(0, 0);
				return (vPoints);
			}
			Vector2D vPt1 = new Vector2D(pt1.x, pt1.y); 
			Vector2D vPt2 = new Vector2D(pt2.x, pt2.y); 
			// Chord vector pt1→pt2; its unit vector turned 90° left or right and scaled by
			// Distance gives the sideways offset.
			Vector2D v1 = vPt2 + -vPt1;
			Vector2D normalizedVector = v1.Normalize();	
			Vector2D vDirection =bLeft ? normalizedVector.RotateL90 : normalizedVector.RotateR90;
			Vector2D vOffset = vDirection * Distance;
			Point2D[] vPoints2=new Point2D[2];
			vPoints2[0]=new Point2D(vOffset.x + pt1.x, vOffset.y + pt1.y);
			// The second point is the first plus the full chord, so the pair is the input segment
			// shifted sideways, parallel and of the same length.
			vPoints2[1]=new Point2D(vPoints2[0].x + v1.x, vPoints2[0].y + v1.y);
			return (vPoints2);
		}
		#endregion

		#region 直线和平面图形相关的几何算法
		/// <summary>
		/// 获取相交点
		/// </summary>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <param name="P3"></param>
		/// <param name="P4"></param>
		/// <param name="IntersectPoint"></param>
		/// <returns></returns>
		public static bool GetIntersectPointByExtendedBothLine(Point2D P1,Point2D P2,Point2D P3, Point2D P4, ref Point2D IntersectPoint)  
		{	
			// Intersection of the two infinite lines. r is the cross product of the direction
			// vectors and r1 its negation, so both tests reject the same near-parallel cases, with
			// GMU2D.IsZero at 0.0001.
			double x43 = P4.x-P3.x;	
			double x21 = P2.x-P1.x;
			double y43 = P4.y-P3.y;	
			double y21 = P2.y-P1.y;	
			double r = x43*y21-x21*y43;	
			double r1 = x21*y43 - x43*y21;
			if(!GMU2D.IsZero(r,0.0001)&&!GMU2D.IsZero(r1,0.0001))		
			{			
				// sita1 is the parameter along P1→P2. P1 (0,0), P2 (2,0), P3 (1,−1), P4 (1,1) give
				// r = −4 and sita1 = 0.5, so the point is (1,0).
				double sita1 = (x43*P3.y + y43*P1.x-y43*P3.x - x43*P1.y)/r;
				double sita2 = (x21*P1.y + y21*P3.x-x21*P3.y - y21*P1.x)/r1;
				IntersectPoint.x = P1.x + x21*sita1;
				IntersectPoint.y = P1.y + y21*sita1;
				return true;		
			}		
			// Parallel lines report (0,0) together with false; callers must check the return value
			// rather than the point.
			IntersectPoint.SetValue(0,0);
			return false;	
		}  
		/// <summary>
		/// 两线段相交点
		/// </summary>
		/// <param name="P1x"></param>
		/// <param name="P1y"></param>
		/// <param name="P2x"></param>
		/// <param name="P2y"></param>
		/// <param name="P3x"></param>
		/// <param name="P3y"></param>
		/// <param name="P4x"></param>
		/// <param name="P4y"></param>
		/// <param name="crossPtx"></param>
		/// <param name="crossPty"></param>
		/// <returns></returns>
		public static bool GetIntersectPointByExtendedBothLine(double P1x,double P1y,
			double P2x,double P2y,
			double P3x,double P3y, 
			double P4x,double P4y,
			out double crossPtx,out double crossPty)  
		{
			// Same computation on raw coordinates, with GMU2D.IsZero at its default tolerance.
			double x43 = P4x-P3x;	
			double x21 = P2x-P1x;
			double y43 = P4y-P3y;	
			double y21 = P2y-P1y;	
			double r = x43*y21-x21*y43;	
			double r1 = x21*y43 - x43*y21;
			if(!GMU2D.IsZero(r)&&!GMU2D.IsZero(r1 ))		
			{			
				double sita1 = (x43*P3y + y43*P1x-y43*P3x - x43*P1y)/r;
				double sita2 = (x21*P1y + y21*P3x-x21*P3y - y21*P1x)/r1;
				crossPtx = P1x + x21*sita1;
				crossPty = P1y + y21*sita1;
				return true;		
			}		
			crossPtx=0;
			crossPty=0;
			return false;	
		}
		/// <summary>
		/// 延伸第一条线与第二条线求得的交点（规定是P1->P2与P3->P4）
		/// </summary>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <param name="P3"></param>
		/// <param name="P4"></param>
		/// <param name="IntersectPoint"></param>
		/// <returns></returns>
		public static bool GetIntersectPointByExtendedFirstLine(Point2D P1,Point2D P2,Point2D P3, Point2D P4, ref Point2D IntersectPoint)  
		{	
			double x43 = P4.x-P3.x;	
			double x21 = P2.x-P1.x;
			double y43 = P4.y-P3.y;	
			double y21 = P2.y-P1.y;	
			double sita2,sita1;
			double r = x43*y21-x21*y43;	
			double r1 = x21*y43 - x43*y21;
			// Parallelism is tested here against exact zero, with no tolerance.
			if(r!=0&&r1 !=0)		
			{			
				sita1 = (x43*P3.y + y43*P1.x - y43*P3.x - x43*P1.y)/r;
				// sita2 is the parameter along P3→P4; the point is accepted only when it falls on
				// that segment, 0 to 1 with 0.00001 slack, while P1→P2 may be extended either way.
				// The example above gives sita2 = 0.5.
				sita2 = (x21*P1.y + y21*P3.x - x21*P3.y - y21*P1.x)/r1;
				if(sita2>-0.00001 && sita2<1.00001)
				{
					IntersectPoint.x = P1.x + x21*sita1;
					IntersectPoint.y = P1.y + y21*sita1;
					return true;
				}			
			}	
			IntersectPoint.x=0;
			IntersectPoint.y=0;
			return false;	
		} 

		/// <summary>
		/// 判断某点是否在某直线上（spline to determine whether the point at a straight line）
		/// </summary>
		/// <param name="pos"></param>
		/// <param name="bound1"></param>
		/// <param name="bound2"></param>
		/// <returns></returns>
		public static bool IsOnSeg(Point2D pos,Point2D bound1,Point2D bound2)
		{
			// Uses the default tolerance 0.01.
			return (IsOnSeg(pos,bound1,bound2,0.01));
		}
		public static bool IsOnSeg(Point2D pos,Point2D bound1,Point2D bound2,double tolerance)
		{
			// Endpoints within tolerance count as on the segment before any other test.
			if (pos.Equals(bound1,tolerance))
				return (true);
			if (pos.Equals(bound2,tolerance))
				return (true);
			// pos must lie inside the segment's bounding box enlarged by tolerance, which rejects
			// points on the line's extension.
			if (	(pos.x>=MathTool.Min(new double[]{bound1.x,bound2.x})-tolerance)
				&&(pos.x<=MathTool.Max(new double[]{bound1.x,bound2.x})+tolerance)
				&&(pos.y>=MathTool.Min(new double[]{bound1.y,bound2.y})-tolerance)
				&&(pos.y<=MathTool.Max(new double[]{bound1.y,bound2.y})+tolerance))
			{
				// Then its distance to the foot on the infinite line must not exceed tolerance.
				Point2D temp=Point2Line(pos,new Line2D(bound1,bound2));
				if (Dist2P(pos,temp)<=tolerance)
					return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判断某点是否在某直线上，这个在线段的意思不是严格在线段上，而是最近的交点就是在这个线段带宽上
		/// </summary>
		/// <param name="pos"></param>
		/// <param name="bound1"></param>
		/// <param name="bound2"></param>
		/// <returns></returns>
		public static int IsOnSeg2(Point2D pos,Point2D bound1,Point2D bound2,double tolerance)
		{
			// Same tests as IsOnSeg, but the answer says where: 1 at bound1, 2 at bound2, 0
			// between them, −1 elsewhere. The endpoint checks run first, so a point near both ends
			// of a very short segment reports 1.
			if (pos.Equals(bound1,tolerance))
				return (1);
			if (pos.Equals(bound2,tolerance))
				return (2);
			if (	(pos.x>=MathTool.Min(new double[]{bound1.x,bound2.x})-tolerance)
				&&(pos.x<=MathTool.Max(new double[]{bound1.x,bound2.x})+tolerance)
				&&(pos.y>=MathTool.Min(new double[]{bound1.y,bound2.y})-tolerance)
				&&(pos.y<=MathTool.Max(new double[]{bound1.y,bound2.y})+tolerance))
			{
				Point2D temp=Point2Line(pos,new Line2D(bound1,bound2));
				if (Dist2P(pos,temp)<=tolerance)
					return (0);
			}
			return (-1);
		}

		/// <summary>
		/// 判断给定点在边界线的左边或者右边
		/// </summary>
		/// <param name="tarPt"></param>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <returns></returns>
		public static bool IsLeftPositionWithLineDir(Point2D tarPt,Point2D pt1,Point2D pt2)
		{
			// termLine and vLinedir are both pt1→pt2; a second point 10 units from tarPt along the
			// RotateL90 normal gives a perpendicular through tarPt, whose crossing with the
			// boundary line is sectionPt.
			Vector2D termLine = new Vector2D(pt1, pt2);
			Vector2D vLinedir = new Vector2D(pt1, pt2);
			Vector2D vTarDir=vLinedir.RotateL90;
			Point2D vTarOffset = (vTarDir.Normalize() * 10).ToPoint2D;
			Point2D targetPt=new Point2D(tarPt.x+vTarOffset.x,tarPt.y+vTarOffset.y);
			Point2D sectionPt=new Point2D();
			bool crossExisted=GetIntersectPointByExtendedBothLine(pt1,pt2,tarPt,targetPt,ref sectionPt);
			if (crossExisted==true )
			{
				// lastPt lies far ahead of pt2 along the line, so vl follows the line direction
				// from sectionPt and vm points from sectionPt to tarPt; the point is reported left
				// when vm.GetAngle(vl) is below π.
				Point2D lastPt=new Point2D(pt2.x + termLine.x * 10000000, 
					pt2.y + termLine.y * 10000000);
				Vector2D vl = new Vector2D(sectionPt, lastPt);
				Vector2D vm = new Vector2D(sectionPt, tarPt);
				double cosA = vm.GetAngle(vl);
				if (cosA < Math.PI)
					return (true);
				return (false);
			}
			else
			{
				// Without an intersection the decision falls back on coordinates: with pt1 left of
				// pt2, left means above pt1; with pt1 right of pt2, below pt1; equal x returns
				// false.
				if (	(pt1.x<pt2.x && tarPt.y>pt1.y)
					||	(pt1.x>pt2.x && tarPt.y<pt1.y))
					return (true);
				return (false);
			}
		}

		/// <summary>
		/// 判断pt0是否在边界线的左边,p0在P1P2线的左边, 则返回true.
		/// </summary>
		/// <param name="p0"></param>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <returns></returns>
		public static bool IsLeftToLine(Point2D p0,Point2D p1,Point2D p2)
		{
			// A point on either end counts as left.
			if ((p0 == p1) || (p0 == p2))
				return true;
			Vector2D lvector;
			Vector2D pvector;
			Vector2D lvector2 = p2 - p1;
			lvector = lvector2.Normalize();
			pvector =  (p0 - p1).Normalize() ;
			// Both vectors are normalized, so only the sign of the cross product matters; a
			// negative pvector ^ lvector is reported as left.
			if ((pvector ^ lvector) < 0)
				return true;
			return false;
		}

		/// <summary>
		/// 判断三点共线
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <param name="p3"></param>
		/// <returns></returns>
		public static bool IsOnLine(Point2D p1,Point2D p2,Point2D p3)
		{
			// Any two points within 0.01 of each other make the three collinear.
			if (p1.Equals(p2,0.01))
				return (true);
			if (p1.Equals(p3,0.01))
				return (true);
			if (p2.Equals(p3,0.01))
				return (true);
			// The raw cross product is twice the triangle area, so the allowed offset of p1 from
			// the line through p2 and p3 is 0.01 divided by |p3 − p2|: about 0.0001 for points 100
			// apart.
			if (Math.Abs((p1-p2)^(p3-p2))<0.01)
			{
				return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判读是否在圆上
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="cenPnt"></param>
		/// <param name="rad"></param>
		/// <returns></returns>
		public static bool IsOnCir(Point2D p1,Point2D cenPnt,double rad)
		{
			// Only the radial distance is compared, within 0.01 of rad.
			double dist=Dist2P(p1,cenPnt);
			if (Math.Abs(dist-rad)<0.01)
			{
				return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判断点是否在圆弧上
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="arc"></param>
		/// <returns></returns>
		public static bool IsOnArc(Point2D p1,Arc2D arc)
		{
			return (IsOnArc(p1,arc,0.01));
		}
		public static bool IsOnArc(Point2D p1,Arc2D arc,double dTol)
		{
			// Checks the circle only: any point within dTol of the radius passes, whatever the
			// arc's angular extent.
			double dist=Dist2P(p1,arc.Center);
			if (Math.Abs(dist-arc.Radius)<dTol)
			{
				return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判断某点是否在某圆弧里
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="arc"></param>
		/// <param name="dTol"></param>
		/// <returns></returns>
		public static bool IsOnTrueArc(Point2D p1,Arc2D arc,double dTol)
		{
			// Adds the extent check: the direction from the centre to p1 must pass
			// Arc2D.IsInBoundDir.
			if (!IsOnArc(p1,arc,dTol))
				return (false);
			Vector2D v1=new Vector2D(arc.Center,p1);
			return (arc.IsInBoundDir(v1));
		}

		/// <summary>
		/// 判断三点共线
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <param name="p3"></param>
		/// <param name="tolerance"></param>
		/// <returns></returns>
		public static bool IsOnLine(Point2D p1,Point2D p2,Point2D p3,double tolerance)
		{
			if (p1.Equals(p2,tolerance))
				return (true);
			if (p1.Equals(p3,tolerance))
				return (true);
			if (p2.Equals(p3,tolerance))
				return (true);
			// Same raw cross-product test as the three-point overload, with the caller's tolerance
			// used for both coincidence and the product.
			if (Math.Abs((p1-p2)^(p3-p2))<tolerance)
			{
				return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判断点是否在线上
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="line"></param>
		/// <returns></returns>
		public static bool IsOnLine(Point2D p1,Line2D line)
		{
			Point2D p2=line.GetOnePos;
			// The product equals the distance from the line only when GetDir has unit length, the
			// same condition Point2Line relies on.
			if (Math.Abs((p1-p2)^line.GetDir)<0.01)
			{
				return (true);
			}
			return (false);
		}
		/// <summary>
		/// 判断点是否在线上
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <param name="targetPt"></param>
		/// <returns></returns>
		public static bool IsInLine2D(Point2D pt1,Point2D pt2,Point2D targetPt)
		{
			// isOnLine false means the endpoints themselves do not count, so only the segment
			// interior qualifies.
			return (IsPointOfLine2D(pt1,pt2,targetPt,false));
		}
		/// <summary>
		/// 判断某点是不是二维直线上的点
		/// </summary>
		/// <param name="bound1"></param>
		/// <param name="bound2"></param>
		/// <param name="targetPt"></param>
		/// <param name="isOnLine"></param>
		/// <returns></returns>
		public static bool IsPointOfLine2D(Point2D bound1, Point2D bound2, Point2D targetPt, bool isOnLine)
		{
			// Endpoints within 0.0001 return the caller's choice, isOnLine.
			if (targetPt.Equals(bound1,0.0001))
				return (isOnLine);
			if (targetPt.Equals(bound2,0.0001))
				return (isOnLine);

			Vector2D termFirst = bound1 - targetPt;
			Vector2D normalVector1 = termFirst.Normalize();
			Vector2D normalVector2 = (bound2 - targetPt).Normalize();
			// Unit vectors from targetPt to each end that are parallel (cross within 0.0001) yet
			// not equal point opposite ways, so targetPt lies strictly between the ends; on the
			// extension both vectors are equal and the test fails.
			if (GMU2D.IsZero(normalVector1 ^ normalVector2, 0.0001) && !normalVector1.Equals(normalVector2))
				return (true);
			return (false);
		}

		/// <summary>
		/// 判断某点是否在线上 1:左边 0:线上 -1:右边
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <param name="targetPt"></param>
		/// <returns></returns>
		public static int PointToLine(Point2D pt1, Point2D pt2, Point2D targetPt)
		{
			// Cross product of pt1→targetPt with pt1→pt2, in IsLeftToLine's operand order but
			// unnormalized, so the 0.000001 zero band scales with both vector lengths.
			Vector2D v1 = new Vector2D(pt1, targetPt);
			Vector2D v2 = new Vector2D(pt1, pt2);
			double dProduct = v1 ^ v2;
			if (Math.Abs(dProduct) < 0.000001)
				return (0);
			if (dProduct < 0)
				return (-1);
			return (1);
		}

		/// <summary>
		/// 判断两条直线是否平等
		/// </summary>
		/// <param name="firstpnt1"></param>
		/// <param name="firstpnt2"></param>
		/// <param name="secondpnt1"></param>
		/// <param name="secondpnt2"></param>
		/// <returns></returns>
		public static bool IsParallel(Point2D firstpnt1,Point2D firstpnt2,Point2D secondpnt1,Point2D secondpnt2)
		{
			Line2D firstLine=new Line2D(firstpnt1,firstpnt2);
			Line2D secondLine=new Line2D(secondpnt1,secondpnt2);
			if (IsOnLine(firstpnt1,firstpnt2,secondpnt1) && IsOnLine(firstpnt1,firstpnt2,secondpnt2))
				return (true);
			Point2D crossPt;
			// Lines not lying on each other are parallel exactly when CrossLineLine finds no
			// crossing, i.e. their direction cross product is below 0.001.
			if (CrossLineLine(firstLine,secondLine,out crossPt)>0)
				return (false);
			return (true);
		}

		/// <summary>
		/// 判断某点是否在直线的延长线上
		/// </summary>
		/// <param name="bound1">直线起点</param>
		/// <param name="bound2">直线终点</param>
		/// <param name="targetPt">目标点</param>
		/// <returns></returns>
		public static bool IsPointOfExtendedLine2D(Point2D bound1,Point2D bound2,Point2D targetPt,double tol)
		{
			// The endpoint checks use a fixed 0.01; tol applies only to the cross product of the
			// two unit vectors, which is near zero anywhere on the infinite line, beyond either
			// end as well as between them.
			if (targetPt.Equals(bound1,0.01))
				return (true);
			if (targetPt.Equals(bound2,0.01))
				return (true);

			Vector2D termFirst = bound1 - targetPt;
			Vector2D termSecond = bound2 - targetPt;
			if (Constants.EqualWithinTolerance(termFirst.Normalize() ^ termSecond.Normalize(), 0, tol))
				return (true);
			return (false);
		}
		#endregion

		#region 生成和圆弧段相关的几何算法
		/// <summary>
		/// 由圆弧上的不共线的三点求圆心
		/// </summary>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <param name="P3"></param>
		/// <param name="cross"></param>
		/// <returns></returns>
		public static bool CenterOfCircle(Point2D P1,Point2D P2,Point2D P3,out Point2D cross)
		{
			// Midpoints of chords P1P2 and P2P3, with directions perpendicular to each chord, form
			// the two perpendicular bisectors; their crossing is the centre. (1,0), (0,1), (−1,0)
			// give (0,0).
			Point2D pointm1=(P1+P2.ToVector)/2;
			Point2D pointm2=(P2+P3.ToVector)/2;
			Vector2D vector1,vector2;
			Vector2D term_0 = P1 - P2;
			Vector2D term_1 = term_0.Normalize();
			vector1 = term_1.RotateL90;
			Vector2D term_2 = P2 - P3;
			vector2 = term_2.Normalize().RotateL90;
			// Collinear points give parallel bisectors, so false comes back with cross at the
			// default Point2D.
			if (CrossLineLine(new Line2D(pointm1,vector1),new Line2D(pointm2,vector2),out cross)==0)
				return (false);
			return (true);
		}

		/// <summary>
		/// 由圆弧上的两点及弧度组成圆心
		/// </summary>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="bulge"></param>
		/// <returns></returns>
		public static Point2D CenterOfArc(Point2D sttPoint, Point2D endPoint, double bulge)
		{
			// bulge here is the arc height s over the chord midpoint. With half-chord h the radius
			// is (h² + s²)/(2s) and the centre lies (h² − s²)/(2s) from the midpoint along
			// RotateL90 of the unit chord. Chord (−1,0)–(1,0) with s = 1 gives offset 0; s = 0.5
			// gives 0.75 (radius 1.25); s above h gives a negative offset, the centre on the other
			// side. s must be nonzero.
			Point2D midPt=(sttPoint+endPoint.ToVector)/2;
			double dR1=~(sttPoint-midPt); 
			double dDist=(dR1*dR1-bulge*bulge)/(2*bulge);
			Point2D cen = midPt + (endPoint - sttPoint).Normalize().RotateL90 * dDist;
			return (cen);
		}

		/// <summary>
		/// 根据圆弧的两点和半径组成圆弧。
		/// </summary>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="radius"></param>
		/// <param name="inside"></param>
		/// <returns></returns>
		public static double BulgeOfArc(Point2D sttPoint,Point2D endPoint,double radius, bool inside)
		{
			// Produces the signed arc height that CenterOfArc consumes; the sign of radius carries
			// into the result.
			int iSignR=Math.Sign(radius);
			double absRadius=Math.Abs(radius);
			double dHF=~(endPoint-sttPoint)/2;
			if (dHF > absRadius + 0.01)// chord must be smaller than 2 times the radius
				return (0);
			else if (Math.Abs(dHF - absRadius) < 0.01)
				return (radius);
			else
			{
				// Minor-arc height |r| − √(r² − h²), signed like radius; a half-chord equal to the
				// radius within 0.01 is a semicircle and returns radius directly. Chord 8 with
				// radius 5: h = 4, √9 = 3, height 2.
				double res=(absRadius - Math.Sqrt(absRadius*absRadius - dHF*dHF)) * iSignR;
				// inside false selects the major arc, whose height is the diameter minus the minor
				// one: 10 − 2 = 8 in the example, and −10 − (−2) = −8 for radius −5.
				if (!inside)
					res=radius*2-res;
				return (res);
			}
		}

		/// <summary>
		/// 圆弧凸度计算
		/// </summary>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="center"></param>
		/// <returns></returns>
		public static double BulgeOfArc(Point2D sttPoint, Point2D endPoint, Point2D center)
		{
			// Defaults to counterclockwise.
			bool isCCW=true;
			return (BulgeOfArc(sttPoint,endPoint,center,isCCW));
		}
		public static double BulgeOfArc(Point2D sttPoint, Point2D endPoint, Point2D center,bool isCCW)
		{
			// isLeft is true when the centre is on the positive side of the chord's cross product;
			// the minor arc is chosen when that matches isCCW (bool ^ is exclusive or, so !(a ^ b)
			// is equality). The radius is the start-to-centre distance, negated for clockwise
			// arcs.
			bool isLeft=((endPoint-sttPoint)^(center-sttPoint))>0;
			bool inSide=!(isLeft^isCCW);
			return (BulgeOfArc(sttPoint,endPoint,~(sttPoint-center)*(isCCW?1:-1),inSide));
		}
		#endregion
		#region 和基本图形变换有关的几何算法
		#region 基本移动算法
		/// <summary>
		/// 求垂足
		/// </summary>
		/// <param name="point"></param>
		/// <param name="line"></param>
		/// <returns></returns>
		public static Point2D Point2Line(Point2D point,Line2D line)
		{
			Point2D point0;
			Vector2D vector0;
			point0=line.GetOnePos;
			vector0=line.GetDir;
			Point2D crossPoint;
			// point0 + dir·((point − point0)·dir), with * between vectors as the dot product; this
			// is the perpendicular foot only when GetDir has unit length, otherwise the step along
			// the line is scaled by its squared length.
			crossPoint= point0 + vector0 * ((point - point0) * vector0);
			return (crossPoint);
		}
		/// <summary>
		/// 求X轴成某个角度的垂足
		/// </summary>
		/// <param name="point"></param>
		/// <param name="line"></param>
		/// <param name="angel"></param>
		/// <returns></returns>
		public static Point2D Point2Line(Point2D point, Line2D line, double angel)
		{
			// angel is in degrees from the X axis; a near-zero value returns the perpendicular
			// foot rather than casting a horizontal line.
			if (Math.Abs(angel) < 0.01)
				return (Point2Line(point,line));
			double angelRad = MathTool.RAD(angel);
			Line2D line2 =new Line2D(point, Vector2D.GetVector(angelRad));
			Point2D crossPt;
			// Otherwise a line through point at that absolute angle is crossed with line; a
			// parallel cast returns the default Point2D.
			if (CrossLineLine(line2, line, out crossPt) > 0)
				return (crossPt);
			return (new Point2D());
		}
		/// <summary>
		/// 求点到线段的垂足
		/// </summary>
		/// <param name="point"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="line_range"></param>
		/// <param name="pointV"></param>
		/// <param name="side"></param>
		/// <param name="iFL"></param>
		/// <returns></returns>
		public static int Point2Seg(Point2D point,Point2D sttPoint,Point2D endPoint,double line_range,out Point2D pointV,out double side,out int iFL)
		{
			double x1 = sttPoint.x;		
			double y1 = sttPoint.y;
			double x2 = endPoint.x;		
			double y2 = endPoint.y;		
			double x0 = point.x;		
			double y0 = point.y;
			double x = 0,y =0;
			int iOnLine=0;
			double line_right = line_range;

			// temp/side is |cos| of the segment direction; below 0.001 the segment counts as
			// vertical and the foot is (x1, y0). A zero-length segment also gives 0 here and takes
			// the same branch.
			double temp = Math.Abs(x2-x1);
			double l = Math.Abs( (x2-x1)*(x2-x1) + (y2-y1)*(y2-y1) ); //求距离的平方
			side = Math.Sqrt(l);//求距离
			double d;
			if (side != 0)
			{
				d = temp/side;
			}
			else
			{
				d = temp;
			}
			if (d < 0.001)
			//平行于X轴X无增量
			{
				x= x1;
				y=y0;
			}
			else
			{
				// Slope form: with slope k, x solves the perpendicular condition and y follows
				// from the line equation. Segment (0,0)–(10,0) and point (−3,2) give k = 0 and
				// foot (−3,0).
				temp = (y2-y1)/(x2-x1);
				x = (y0*temp + x0 - (y1-x1*temp)*temp)/(temp*temp +1);
				y = temp*(x-x1) + y1;
			}
			pointV=new Point2D(x, y);

			//求点到点,点到线的距离
			temp = x1*y2 - x2*y1 + x2*y0 - x0*y2 + x0*y1 - x1*y0;
			// temp is the cross product (end − stt) × (point − stt), so side becomes a signed
			// distance, positive when point is left of stt→end: 20/10 = 2 in the example. A
			// zero-length segment gets the plain unsigned distance to sttPoint instead.
			if(side == 0)
			//点到点的距离
			{
				side = Math.Abs((x0-x1)*(x0-x1) + (y0-y1)*(y0-y1));
				side = Math.Sqrt(side);
			}
			else
			//点到线的距离
			{
				side = temp/side;
			}
			// d keeps |side| for the return value; side itself goes back to the caller signed.
			d = Math.Abs(side);	/* Absolute Side */
			iFL = (int) 0;		/* First or last point, FL_OF_NOT */
			// sideDist1 is the segment length, sideDist2 start→foot and sideDist3 foot→end; the
			// foot lies on the segment when the last two add up to the first within 0.01.
			double sideDist1 = Math.Sqrt((x2-x1)*(x2-x1) + (y2-y1)*(y2-y1));
			double sideDist2 = Math.Sqrt((x-x1)*(x-x1) + (y-y1)*(y-y1));
			double sideDist3 = Math.Sqrt((x2-x)*(x2-x) + (y2-y)*(y2-y));
			// Outside the segment the codes are −3 (beyond the start) and 3 (beyond the end)
			// unless the foot is within line_range of an end. In the example 3 + 13 ≠ 10 and 3 <
			// 13, so −3.
			if (Math.Abs(sideDist1-(sideDist2+sideDist3))<0.01)
			//点投影在线段上.
			{
				// On the segment: within line_range of an end gives −2 or 2, otherwise −1 or 1 by
				// which half holds the foot, and 0 only at the exact middle.
				if (sideDist2 < line_right)
					iFL = (int)(-2);//FL_OF_F
				else if (sideDist3 < line_right)
					iFL = (int)2;//FL_OF_L
				else if (sideDist2 < sideDist3)
					iFL = (int)(-1);//FL_OF_F_OV
				else if (sideDist2 > sideDist3)
					iFL = (int)1;//FL_OF_OV
				else
					iFL = (int)0;//FL_OF_NOT
			}
			else if (sideDist2 < line_right)
				iFL = (int) (-2);//FL_OF_F
			else if (sideDist3 < line_right)
				iFL = (int)2;//FL_OF_L
			else if (sideDist2 < sideDist3)
				iFL = (int)(-3);//FL_OF_S_S
			else if (sideDist2 > sideDist3)
				iFL = (int)3;//FL_OF_S_E
			else
				iFL = (int)0;//FL_OF_NOT

			// 1 when the point lies within line_range of the infinite line, else 0; the example
			// returns 0 since |side| = 2.
			if (d > line_right)
				iOnLine = 0;
			else
				iOnLine = 1;

			return (iOnLine);
		}

		/// <summary>
		/// 求点到弧的垂足
		/// </summary>
		/// <param name="point"></param>
		/// <param name="arc"></param>
		/// <param name="line_range"></param>
		/// <param name="pointV"></param>
		/// <param name="side"></param>
		/// <param name="iFL"></param>
		/// <returns></returns>
		public static int Point2Arc(Point2D point,Arc2D arc,double line_range,out Point2D pointV,out double side,out int iFL)
		{
			Point2D cen,sb,se;
			cen=arc.Center;
			sb=arc.SttPoint;
			se=arc.EndPoint;
			// A line from the centre through point meets the arc's circle radially; the crossing
			// CrossLineArc leaves in cross1 becomes the foot pointV.
			Line2D line=new Line2D(cen,point);
			Point2D cross1,cross2;
			CrossLineArc(line,arc,out cross1,out cross2);
			pointV=cross1;
			// The foot's direction in radians is compared with StartAng and EndAng; the codes
			// mirror Point2Seg: −2/2 near an end, −1/1 inside the range, −3/3 outside, chosen by
			// the nearer end.
			double deg=MathTool.RAD(Degree(cen,pointV));
			double distcene=Dist2P(sb,pointV);
			double distende=Dist2P(se,pointV);
			if(distcene<line_range)
				iFL=(int)(-2);//FL_OF_F;
			else if (distende<line_range)
				iFL=(int)2;//FL_OF_L;
			else if (deg>arc.StartAng&&deg<arc.EndAng)
				iFL=(distcene<distende)?(int)(-1):(int)1;//FL_OF_F_OV:FL_OF_OV;
			else
				iFL=(distcene<distende)?(int)(-3):(int)3;//FL_OF_S_S:FL_OF_S_E;
			// side is negative when point is closer to the centre than the radius, positive
			// otherwise.
			side=Dist2P(point,pointV);
			if (Dist2P(cen,point)<arc.Radius)
				side=-side;
			int iOnArc=0;
			// 1 when point lies within line_range of the foot.
			if (Dist2P(point,pointV)<line_range)
				iOnArc=1;

			return (iOnArc);
		}

		/// <summary>
		/// 绕支点逆时针旋转
		/// </summary>
		/// <param name="point"></param>
		/// <param name="pivot"></param>
		/// <param name="angle"></param>
		public static void PointRotate(ref Point2D point,Point2D pivot,double angle)
		{
			// angle is in degrees; it becomes a unit direction vector that Point2D.Rotate applies
			// about pivot.
			double anglerad=MathTool.RAD(angle);
			Vector2D vAngle=Vector2D.GetVector(anglerad);
			point=point.Rotate(pivot,vAngle);
		}

		/// <summary>
		/// 把某个点按直线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="line"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLine(Point2D point,Line2D line,double dist)
		{
			// The direction is normalized, so dist is a length in drawing units and a negative
			// dist moves backwards; the next two overloads take the direction from two points or a
			// vector.
			Vector2D dir=(Vector2D)line.GetDir;
			return (point+dir.Normalize()*dist);
		}

		/// <summary>
		/// 把某个点按直线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLine(Point2D point,Point2D sttPoint,Point2D endPoint,double dist)
		{
			Vector2D dir=(Vector2D)(endPoint-sttPoint);
			return (point+dir.Normalize()*dist);
		}

		/// <summary>
		/// 把某个点按直线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="dir"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLine(Point2D point,Vector2D dir,double dist)
		{
			return (point+dir.Normalize()*dist);
		}

		/// <summary>
		/// 把某个点按直线垂线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="line"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLineV(Point2D point,Line2D line,double dist)
		{
			Vector2D dir=(Vector2D)line.GetDir;
			// Moves sideways from the line, along RotateL90 of its direction normalized, by dist;
			// the next two overloads do the same from two points or a vector.
			return (point+dir.RotateL90.Normalize()*dist);
		}

		/// <summary>
		/// 把某个点按直线垂线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLineV(Point2D point,Point2D sttPoint,Point2D endPoint,double dist)
		{
			Vector2D dir=(Vector2D)(endPoint-sttPoint);
			return (point+dir.RotateL90.Normalize()*dist);
		}

		/// <summary>
		/// 把某个点按直线垂线上的位移移动,正方向为line的方向,负方向则相反。
		/// </summary>
		/// <param name="point"></param>
		/// <param name="dir"></param>
		/// <param name="dist"></param>
		/// <returns></returns>
		public static Point2D MovePointByLineV(Point2D point,Vector2D dir,double dist)
		{
			return (point+dir.RotateL90.Normalize()*dist);
		}
		/// <summary>
		/// 线段偏移
		/// </summary>
		/// <param name="sttPoint"></param>
		/// <param name="endPoint"></param>
		/// <param name="dist1"></param>
		/// <param name="dist2"></param>
		public static void LineOffset(ref Point2D sttPoint,ref Point2D endPoint,double dist1,double dist2)
		{
			// A segment of length 0.01 or less has no usable direction, so the perpendicular shift
			// below is not attempted.
			double length=Dist2P(sttPoint,endPoint);
			if (length<=0.01)
			{
				sttPoint.Offset(dist1,dist1);
				endPoint.Offset(dist2,dist2);
				return;
			}
			// (cosx, sinx) is the unit direction and (−sin, cos)·dist that direction turned 90°
			// counterclockwise, so positive distances shift left. Segment (0,0)–(10,0) with dist1
			// 2 and dist2 3 becomes (0,2)–(10,3).
			double cosx=(endPoint.x-sttPoint.x)/length;
			double sinx=(endPoint.y-sttPoint.y)/length;
			double disx1=-dist1*sinx;
			double disy1=dist1*cosx;
			double disx2=-dist2*sinx;
			double disy2=dist2*cosx;
			sttPoint=sttPoint.Offset(disx1,disy1);
			endPoint=endPoint.Offset(disx2,disy2);
		}
		/// <summary>
		/// 多段线偏移
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="dist"></param>
		public static void PolyOffset(ref Polyline2D pLine,double dist)
		{
			// Replaces the caller's reference with the polyline GetOffsetPLine returns.
			pLine=pLine.GetOffsetPLine(dist);
		}
		#endregion
		#region 点序组
		/// <summary>
		/// 排序
		/// </summary>
		/// <param name="pointList"></param>
		/// <param name="dir"></param>
		public static void SortObjByDir(ref DoubleObjList pointList,Vector2D dir)
		{
			// Each key is the dot product of the entry's position vector with dir, its coordinate
			// along dir; the list is then sorted ascending on those keys and Optimize is called
			// with 0.01.
			for(int i=0;i<pointList.Count;i++)
			{
				Point2D point=pointList.GetObjPoint2D(i);
				pointList.SetDouble(i,point.ToVector*dir);
			}
			pointList.Sort();
			pointList.Optimize(0.01);
		}
		/// <summary>
		/// 按方向排序
		/// </summary>
		/// <param name="pointList"></param>
		/// <param name="dir"></param>
		public static void SortObjByDir(ref Point2DObjList pointList,Vector2D dir)
		{
			// Delegates to Point2DObjList.SortDir.
			pointList.SortDir(dir);
		}
		/// <summary>
		/// 按角度排序
		/// </summary>
		/// <param name="pointList"></param>
		/// <param name="center"></param>
		/// <param name="isCCW"></param>
		/// <param name="isCircle"></param>
		public static void SortObjByAngle(DoubleObjList pointList, Point2D center,bool isCCW,bool isCircle)
		{
			int i;
			Point2D point;
			// Keys start as each entry's GetRad2PI angle about center.
			for(i=0;i<pointList.Count;i++)
			{
				point=pointList.GetObjPoint2D(i);
				pointList.SetDouble(i,(point-center).GetRad2PI);
			}
			if (!isCircle)
			{
				// For an arc rather than a full circle the first entry must be the arc start and
				// the last the arc end, as TrimArcByPLine arranges; their keys bound the sweep.
				double	sttAngle=pointList.GetDouble(0);
				double	endAngle=pointList.GetDouble(pointList.LastIndex);
				for(i=1;i<pointList.Count;i++)
				{
					double dValue=pointList.GetDouble(i);
					// A counterclockwise sweep crossing angle 0 (start key above end key) lifts
					// every later key at or below the end key by 2π: in degree terms, start 300°
					// and end 60° turn a crossing at 30° into 390° and the end into 420°, so keys
					// rise along the sweep.
					if (isCCW && sttAngle > endAngle && dValue <= endAngle)
						pointList.SetDouble(i,dValue+2 * Math.PI);
					// A clockwise sweep crossing 0 (start key below end key) lowers keys at or
					// above the end key by 2π instead.
					if (!isCCW && sttAngle < endAngle && dValue >= endAngle)
						pointList.SetDouble(i,dValue-2 * Math.PI);
				}
			}
			// Clockwise keys are negated so the ascending sort follows the sweep.
			if (!isCCW)
			{
				for(i=0;i<pointList.Count;i++)
					pointList.SetDouble(i,-pointList.GetDouble(i));
			}
			// Sorted ascending, then Optimize with a 0.000001 tolerance.
			pointList.Sort();
			pointList.Optimize(0.000001);
		}
		#endregion
		#region 求形体的面积 By Faces
		/// <summary>
		/// 求三角形的面积s
		/// </summary>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <param name="p3"></param>
		/// <returns></returns>
		public  static double TringleArea(Point2D p1,Point2D p2,Point2D p3)
		{
			// Collinear points, per IsOnLine with its 0.01 tolerances, give 0; otherwise half the
			// absolute cross product of two edge vectors.
			if (IsOnLine(p1,p2,p3))
				return (0);
			return (Math.Abs((p2-p1)^(p3-p1))/2);
		}
		#endregion
		#region 求两个图形的相交点
		/// <summary>
		/// 计算两直线的交点
		/// </summary>
		/// <param name="line1"></param>
		/// <param name="line2"></param>
		/// <param name="cross"></param>
		/// <returns></returns>
		public static int	CrossLineLine(Line2D line1,Line2D line2,out Point2D cross)
		{
			Point2D point0,point1;
			point0=line1.GetOnePos;
			point1=line2.GetOnePos;
			double temp1,k;
			// cdir is the cross product of the two directions; below 0.001 in magnitude the lines
			// count as parallel and 0 is returned with the default Point2D. The threshold is
			// absolute, so it also depends on the direction lengths.
			double cdir=line1.GetDir^line2.GetDir;
			if (Math.Abs(cdir)<0.001)
			{
				cross=new Point2D();
				return (0);
			}
			// k solves (point0 + k·d1 − point1) × d2 = 0, the step along line1 that lands on
			// line2; 1 is returned for the single crossing.
			temp1=line2.GetDir^(point0-point1);
			k=temp1/cdir;
			cross= point0 + line1.GetDir * k;
			return (1);
		}
		/// <summary>
		/// 计算线与圆的交点
		/// </summary>
		/// <param name="line"></param>
		/// <param name="cen"></param>
		/// <param name="R"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossLineCircle(Line2D line,Point2D cen,double R,out Point2D cross1, out Point2D cross2)
		{
			Point2D point0=line.GetOnePos;
			Vector2D dir=line.GetDir;
			// Foot of the centre on the line, assuming unit GetDir as in Point2Line, and its
			// distance rt from the centre.
			Point2D cross=point0 + dir * ((cen - point0) * dir);
			double rt=~(cross-cen);
			// A line farther than R + 0.01 misses; within 0.01 of R it is snapped to a tangent so
			// the square root below never sees a small negative number.
			if (rt-R>0.01)
			{
				cross1=cross2=new Point2D();
				return (0);
			}
			if (Math.Abs(rt-R) < 0.01)
				rt=R;
			double dist=Math.Sqrt(R*R-rt*rt);
			// cross1 lies behind the foot along the line direction and cross2 ahead. Line y = 3
			// heading +x, centre (0,0), R = 5: foot (0,3), half-chord 4, crossings (−4,3) and
			// (4,3). A tangent puts the same point in both and returns 1.
			cross1 = cross - dir * dist;
			cross2= cross + dir * dist;
			if (dist == 0)
				return (1);
			return (2);
		}
		/// <summary>
		/// 求两个圆的交点
		/// </summary>
		/// <param name="cen1"></param>
		/// <param name="R1"></param>
		/// <param name="cen2"></param>
		/// <param name="R2"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossCircleCircle(Point2D cen1,double R1,Point2D cen2,double R2,out Point2D cross1, out Point2D cross2)
		{
			// Concentric circles within 0.01, identical ones included, report no crossing.
			double d=~(cen2-cen1);
			if (Math.Abs(d)<0.01)
			{
				cross1=cross2=new Point2D();
				return (0);
			}
			// d1 is the distance from cen1 along the centre line to the common chord. Centres
			// (0,0) and (8,0), both radius 5: d1 = 64/16 = 4, h = 3, crossings (4,±3), cross1 on
			// the RotateL90 side and cross2 on the RotateR90 side.
			double d1=(R1*R1-R2*R2+d*d)/(2*d);
			// |d1| beyond R1 by up to 0.01 is clamped to a tangent; farther out the circles are
			// apart or nested and 0 is returned.
			if (Math.Abs(d1) > R1)
			{
				if (Math.Abs(d1) - R1 > 0.01)
				{
					cross1=cross2=new Point2D();
					return (0);
				}
				else
					d1=R1*Math.Sign(d1);
			}
			double h=Math.Sqrt(R1*R1-d1*d1);
			Vector2D dir=(cen2-cen1).Normalize();
			Point2D cen3=cen1+dir*d1;
			cross1=cen3+dir.RotateL90*h;
			cross2=cen3+dir.RotateR90*h;
			if (h==0)
				return(1);
			else
				return (2);
		}
		/// <summary>
		/// 求线和线段的交点
		/// </summary>
		/// <param name="line"></param>
		/// <param name="sttP"></param>
		/// <param name="endP"></param>
		/// <param name="cross"></param>
		/// <returns></returns>
		public static int	CrossLineSeg(Line2D line,Point2D sttP,Point2D endP,out Point2D cross)
		{
			// The crossing of the two infinite lines counts only if IsOnSeg, at 0.01, places it on
			// the segment.
			if (CrossLineLine(line,new Line2D(sttP,endP),out cross)==0)
				return (0);
			if (IsOnSeg(cross,sttP,endP))
				return (1);
			return (0);
		}
		/// <summary>
		/// 求线段和线段的交点
		/// </summary>
		/// <param name="sttP1"></param>
		/// <param name="endP1"></param>
		/// <param name="sttP2"></param>
		/// <param name="endP2"></param>
		/// <param name="cross"></param>
		/// <returns></returns>
		public  static int	CrossSegSeg(Point2D sttP1,Point2D endP1,Point2D sttP2,Point2D endP2,out Point2D cross)
		{
			// Crossing of the two infinite lines, kept only if it lies on both segments.
			if (CrossLineLine(new Line2D(sttP1,endP1),new Line2D(sttP2,endP2),out cross)==0)
				return (0);
			if (IsOnSeg(cross,sttP1,endP1)&&IsOnSeg(cross,sttP2,endP2))
				return (1);
			return (0);
		}
		/// <summary>
		/// 求圆与线段的交点
		/// </summary>
		/// <param name="sttP"></param>
		/// <param name="endP"></param>
		/// <param name="center"></param>
		/// <param name="R"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossSegCircle(Point2D sttP,Point2D endP,Point2D center,double R,out Point2D cross1, out Point2D cross2)
		{
			// Each line-circle crossing off the segment lowers the count; when only cross2
			// survives it is moved into cross1, so a single result is read from cross1.
			int iCount= CrossLineCircle(new Line2D(sttP,endP),center,R,out cross1,out cross2);
			if (iCount==0)
				return (0);
			if (!IsOnSeg(cross1,sttP,endP))
				iCount--;
			if (!IsOnSeg(cross2,sttP,endP))
				iCount--;
			else if (iCount==1)
				cross1=cross2;
			return (iCount);
		}
		/// <summary>
		/// 求线和圆弧的交点
		/// </summary>
		/// <param name="line"></param>
		/// <param name="arc"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossLineArc(Line2D line,Arc2D arc,out Point2D cross1,out Point2D cross2)
		{
			int iCount=CrossLineCircle(line,arc.Center,arc.Radius,out cross1,out cross2);
			if (iCount==0)
				return (0);

			// A crossing within 0.01 of the centre has no direction and skips the extent check;
			// any other crossing must pass IsInBoundDir, with cross2 moved into cross1 when it is
			// the only one left.
			Vector2D vTemp=cross1-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				if (!arc.IsInBoundDir(vTemp.Normalize()))
					iCount--;
			}

			vTemp=cross2-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				if (!arc.IsInBoundDir(vTemp.Normalize()))
					iCount--;
				else if (iCount==1)
					cross1=cross2;
			}

			return (iCount);
		}
		/// <summary>
		/// 求线段和弧的交点
		/// </summary>
		/// <param name="sttP"></param>
		/// <param name="endP"></param>
		/// <param name="arc"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossSegArc(Point2D sttP,Point2D endP,Arc2D arc,out Point2D cross1,out Point2D cross2)
		{
			int iCount=CrossLineCircle(new Line2D(sttP,endP),arc.Center,arc.Radius,out cross1,out cross2);
			if (iCount==0)
				return (0);

			// Segment and arc membership are gathered for both crossings; a crossing must pass
			// both to be counted, and one at the centre fails the arc test because its flag stays
			// false.
			bool interFlag=IsOnSeg(cross1,sttP,endP);
			bool interFlag2=IsOnSeg(cross2,sttP,endP);

			bool onarcFlag=false;
			Vector2D vTemp=cross1-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag=arc.IsInBoundDir(vTemp.Normalize());
			}

			bool onarcFlag2=false;
			vTemp=cross2-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag2=arc.IsInBoundDir(vTemp.Normalize());
			}

			if ((!interFlag) || (!onarcFlag))
				iCount--;

			if ((!interFlag2) || (!onarcFlag2))
				iCount--;
			else if (iCount==1)
				cross1=cross2;
			return (iCount);
		}
		/// <summary>
		/// 求圆和圆弧的交点
		/// </summary>
		/// <param name="center"></param>
		/// <param name="R"></param>
		/// <param name="arc"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossCircleArc(Point2D center,double R,Arc2D arc,out Point2D cross1,out Point2D cross2)
		{
			// Circle-circle crossings filtered by the arc's directional extent, with the same move
			// of cross2 into cross1.
			int iCount=	CrossCircleCircle(center,R,arc.Center,arc.Radius,out cross1,out cross2);
			if (iCount==0)
				return (0);

			Vector2D vTemp=cross1-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				if (!arc.IsInBoundDir(vTemp.Normalize()))
					iCount--;
			}

			vTemp=cross2-arc.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				if (!arc.IsInBoundDir(vTemp.Normalize()))
					iCount--;
				else if (iCount==1)
					cross1=cross2;
			}

			return (iCount);
		}
		/// <summary>
		/// 求弧与弧的交点
		/// </summary>
		/// <param name="arc1"></param>
		/// <param name="arc2"></param>
		/// <param name="cross1"></param>
		/// <param name="cross2"></param>
		/// <returns></returns>
		public static int	CrossArcArc(Arc2D arc1,Arc2D arc2,out Point2D cross1,out Point2D cross2)
		{
			// Each circle crossing must lie within the directional extent of both arcs; flags for
			// a crossing at a centre stay false.
			int iCount=	CrossCircleCircle(arc1.Center,arc1.Radius,arc2.Center,arc2.Radius,out cross1,out cross2);
			if (iCount==0)
				return (0);
			bool onarcFlag1=false;
			Vector2D vTemp=cross1-arc1.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag1=arc1.IsInBoundDir(vTemp.Normalize());
			}

			bool onarcFlag12=false;
			vTemp=cross2-arc1.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag12=arc1.IsInBoundDir(vTemp.Normalize());
			}

			bool onarcFlag2=false;
			vTemp=cross1-arc2.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag2=arc2.IsInBoundDir(vTemp.Normalize());
			}

			bool onarcFlag22=false;
			vTemp=cross2-arc2.Center;
			if (Math.Abs(vTemp.x)>0.01 || Math.Abs(vTemp.y)>0.01)
			{
				onarcFlag22=arc2.IsInBoundDir(vTemp.Normalize());
			}
			if ((!onarcFlag1) || (!onarcFlag2))
				iCount--;

			if ((!onarcFlag12) || (!onarcFlag22))
				iCount--;
			else if (iCount==1)
				cross1=cross2;

			return (iCount);
		}
		/// <summary>
		/// 求折线和直线的交点
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="line"></param>
		/// <param name="crossList"></param>
		/// <returns></returns>
		public static int CrossPolylineLine(Polyline2D pLine, Line2D line, ref Point2D_List crossList)
		{
			// Crossings are collected with their segment indices first, then only the points are
			// copied out.
			Point2DObjList objList=new Point2DObjList();
			int iCount=CrossPolylineLine(pLine,line,ref objList);
			crossList.Clear();
			for(int i=0;i<iCount;i++)
				crossList.Add(objList.GetPoint2D(i));
			return (iCount);
		}
		/// <summary>
		/// 求折线和圆弧的交点
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="arc"></param>
		/// <param name="crossList"></param>
		/// <returns></returns>
		public static int CrossPolylineArc(Polyline2D pLine,Arc2D arc,ref Point2D_List crossList)
		{
			Point2D cross1,cross2,sttPoint,endPoint;
			int iCount,i;
			crossList.Clear();
			int vCount=pLine.ObjCount;
			// Walks each segment from vertex i−1 to vertex i; straight ones go through
			// CrossSegArc, curved ones through CrossArcArc.
			for(i=1;i<=vCount;i++)
			{
				sttPoint=pLine.GetPoint(i-1);
				endPoint=pLine.GetPoint(i);
				if (pLine.IsLine(i))
				{
					iCount=CrossSegArc(sttPoint,endPoint,arc,out cross1,out cross2);
					// Points crossList.Contains already reports are not added again, such as one
					// crossing found on both segments that meet at a vertex; the return value is
					// the number stored.
					if (iCount==1 && !crossList.Contains(cross1))
						crossList.Add(cross1);
					else if (iCount==2)
					{
						if (!crossList.Contains(cross1))
							crossList.Add(cross1);
						if (!crossList.Contains(cross2))
							crossList.Add(cross2);
					}
				}
				else
				{
					iCount=CrossArcArc(arc,pLine.GetArc(i),out cross1,out cross2);
					if (iCount==1 && !crossList.Contains(cross1))
						crossList.Add(cross1);
					else if (iCount==2)
					{
						if (!crossList.Contains(cross1))
							crossList.Add(cross1);
						if (!crossList.Contains(cross2))
							crossList.Add(cross2);
					}
				}
			}
			return (crossList.Count);
		}
		/// <summary>
		/// 求折线和圆的交点
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="center"></param>
		/// <param name="R"></param>
		/// <param name="crossList"></param>
		/// <returns></returns>
		public static int CrossPolylineCircle(Polyline2D pLine,Point2D center,double R,ref Point2D_List crossList)
		{
			Point2D cross1,cross2,sttPoint,endPoint;
			int iCount,i;
			crossList.Clear();
			int vCount=pLine.ObjCount;
			// Same walk as CrossPolylineArc, against a full circle.
			for(i=1;i<=vCount;i++)
			{
				sttPoint=pLine.GetPoint(i-1);endPoint=pLine.GetPoint(i);
				if (pLine.IsLine(i))
				{
					iCount=CrossSegCircle(sttPoint,endPoint,center,R,out cross1,out cross2);
					if (iCount==1 && !crossList.Contains(cross1))
						crossList.Add(cross1);
					else if (iCount==2)
					{
						if (!crossList.Contains(cross1))
							crossList.Add(cross1);
						if (!crossList.Contains(cross2))
							crossList.Add(cross2);
					}
				}
				else
				{
					iCount=CrossCircleArc(center,R,pLine.GetArc(i),out cross1,out cross2);
					if (iCount==1 && !crossList.Contains(cross1))
						crossList.Add(cross1);
					else if (iCount==2)
					{
						if (!crossList.Contains(cross1))
							crossList.Add(cross1);
						if (!crossList.Contains(cross2))
							crossList.Add(cross2);
					}
				}
			}
			return (crossList.Count);
		}

		/// <summary>
		/// 求折线和直线交点
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="line"></param>
		/// <param name="crossObjList"></param>
		/// <returns></returns>
		public static int CrossPolylineLine(Polyline2D pLine,Line2D line,ref Point2DObjList crossObjList)
		{
			// The output list is emptied first, so it holds only this call's crossings.
			crossObjList.RemoveAll();
			Point2D cross1,cross2,sttPoint,endPoint;
			int iCount,i;
			int vCount=pLine.ObjCount;
			for(i=1;i<=vCount;i++)
			{
				sttPoint=pLine.GetPoint(i-1);
				endPoint=pLine.GetPoint(i);
				cross2=new Point2D();
				if (pLine.IsLine(i-1))
					iCount=CrossLineSeg(line,sttPoint,endPoint,out cross1);
				else
				{
					// For an arc segment the line is turned to run the same way as the chord, so
					// when both crossings lie on the arc, cross1, behind the foot along the line,
					// comes before cross2 along the segment.
					if (line.GetDir*(endPoint-sttPoint)<0)
						line.ReverseDir();
					iCount=CrossLineArc(line,pLine.GetArc(i-1),out cross1,out cross2);
				}
				for(int j=0;j<iCount;j++)
				{
					Point2D cross11=(j==0?cross1:cross2);
					int iLastPnt=crossObjList.Count;
					// Only the previously stored point is compared, within 0.01, which drops the
					// duplicate found at a vertex shared by consecutive segments; each stored
					// point keeps its segment index i−1.
					if (iLastPnt>0 && cross11.Equals(crossObjList.GetPoint2D(iLastPnt-1),0.01))
							continue;
					crossObjList.Add(cross11,i-1);
				}
			}
			return (crossObjList.Count);
		}

		/// <summary>
		/// 求一个多段线与一线段的交点
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <param name="crossList"></param>
		/// <returns></returns>
		public static int CrossPolylineSeg(Polyline2D pLine,Point2D P1,Point2D P2,ref Point2D_List crossList)
		{
			// Crossings with the infinite line through P1 and P2 are filtered to those on the
			// segment P1P2.
			Point2DObjList crossObjList=new Point2DObjList();
			Line2D line=new Line2D(P1,P2);
			int iCount=CrossPolylineLine(pLine,line,ref crossObjList);
			crossList.Clear();
			for(int i=0;i<iCount;i++)
			{
				Point2D pnt=crossObjList.GetPoint2D(i);
				if (IsOnSeg(pnt,P1,P2))
					crossList.Add(pnt);
			}
			return (crossList.Count);
		}
		#endregion
		#region 根据边界剪切线段,弧,多段线
		/// <summary>
		/// 根据边界剪切线段
		/// </summary>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <param name="boundPLine"></param>
		/// <param name="isInside"></param>
		/// <param name="lineList"></param>
		/// <returns></returns>
		public static bool TrimSegByPLine(Point2D P1,Point2D P2,Polyline2D boundPLine,bool isInside,ref System.Collections.ArrayList lineList)
		{
			// A degenerate segment returns false before lineList is cleared, so its old contents
			// stay.
			if (P1.Equals(P2,0.01))
				return(false);
			lineList.Clear();
			DoubleObjList pointList=new DoubleObjList();
			// The list holds P1, every crossing with the boundary edges, then P2.
			pointList.AddObject(P1);
			Point2D p1,p2,cross,cross2;
			int iCount,i;
			int vCount=boundPLine.ObjCount;
			for(i=1;i<=vCount;i++)
			{
				p1=boundPLine.GetPoint(i-1);
				p2=boundPLine.GetPoint(i);
				cross2=new Point2D();
				if (boundPLine.IsLine(i)==true)
					iCount=CrossSegSeg(P1,P2,p1,p2,out cross);
				else
					iCount=CrossSegArc(P1,P2,boundPLine.GetArc(i),out cross,out cross2);
				if (iCount>0)
					pointList.AddObject(cross);
				if (iCount>1)
					pointList.AddObject(cross2);
			}
			pointList.AddObject(P2);
			// With one crossing the order P1, cross, P2 is already right; two or more crossings
			// are sorted by their coordinate along P1→P2.
			if (pointList.Count>3)
				SortObjByDir(ref pointList,(P2-P1).Normalize());
			int iFlag=0;
			for(i=1;i<pointList.Count;i++)
			{
				Point2D p11=pointList.GetObjPoint2D(i-1);
				Point2D p22=pointList.GetObjPoint2D(i);
				// Coincident neighbours within 0.01 form no piece.
				if (p11.Equals(p22,0.01))
					continue;
				// Each piece is judged by its midpoint: IsInsidePolygon for a closed boundary,
				// IsLeftPolyline for an open one.
				Point2D midP=(p11+p22.ToVector)/2;
				if (boundPLine.IsClosed)
					iCount = boundPLine.IsInsidePolygon(midP);
				else
					iCount = boundPLine.IsLeftPolyline(midP);
				// A piece is kept when the test returns −1 with isInside true, or 1 with isInside
				// false; any other value drops it. Kept pieces are stored as consecutive start/end
				// pairs.
				if ((Math.Abs(iCount)==1) && !((iCount < 0) ^ isInside) )
				{
					lineList.Add(p11);
					lineList.Add(p22);
					iFlag++;
				}
			}
			// false means the segment came through whole: no crossing and the single piece P1–P2
			// kept. Any crossing, or a segment dropped entirely, returns true.
			if (iFlag!=1 || pointList.Count>2)
				return (true);
			return (false);
		}
		/// <summary>
		/// 根据边界剪切弧线：参数
		/// </summary>
		/// <param name="arc"></param>
		/// <param name="boundPLine"></param>
		/// <param name="isInside">是否保存边界内部.(FALSE:边界交点以外)</param>
		/// <param name="arcList"></param>
		/// <returns></returns>
		public static bool TrimArcByPLine(Arc2D arc,Polyline2D boundPLine,bool isInside,ref System.Collections.ArrayList arcList)
		{
			// A zero sweep is no arc; false is returned and arcList keeps its old contents.
			if (Math.Abs(arc.SweepAng)<0.000001)
				return(false);
			bool isCCW=arc.SweepAng>0;
			arcList.Clear();
			DoubleObjList angleList=new DoubleObjList();
			// A full circle has no start or end, so only crossings enter the list.
			if (!arc.IsCircle)
				angleList.AddObject(arc.SttPoint);
			Point2D p1,p2,cross1,cross2;
			int iCount,i;
			int vCount=boundPLine.ObjCount;
			for(i=1;i<=vCount;i++)
			{
				p1=boundPLine.GetPoint(i-1);
				p2=boundPLine.GetPoint(i);
				cross2=new Point2D();
				// Full circles use the circle intersection routines; partial arcs use the arc
				// routines, which already drop crossings outside the arc's extent.
				if (arc.IsCircle)
				{
					if (boundPLine.IsLine(i)==true)
						iCount=CrossSegCircle(p1,p2,arc.Center,arc.Radius,out cross1,out cross2);
					else
						iCount=CrossCircleArc(arc.Center,arc.Radius,boundPLine.GetArc(i),out cross1,out cross2);
				}
				else
				{
					if (boundPLine.IsLine(i)==true)
						iCount=CrossSegArc(p1,p2,arc,out cross1,out cross2);
					else
						iCount=CrossArcArc(arc,boundPLine.GetArc(i),out cross1,out cross2);
				}
				// Contain keeps each crossing once.
				if (iCount>0 && !angleList.Contain(cross1))
					angleList.AddObject(cross1);
				if (iCount>1 && !angleList.Contain(cross2))
					angleList.AddObject(cross2);
			}
			if (!arc.IsCircle && !angleList.Contain(arc.EndPoint))
				angleList.AddObject(arc.EndPoint);
			// Entries are ordered along the sweep; for a partial arc the start is first and the
			// end last, as SortObjByAngle expects.
			if (angleList.Count>1)
				SortObjByAngle(angleList,arc.Center,arc.SweepAng>0,arc.IsCircle);
			int iCount2;
			// A full circle with fewer than two crossings is kept or dropped whole, decided by
			// testing its centre point: dropped returns true with arcList empty, kept returns
			// false with the circle added.
			if (arc.IsCircle && angleList.Count < 2)
			{
				if (boundPLine.IsClosed)
					iCount=boundPLine.IsInsidePolygon(arc.Center);
				else
					iCount=boundPLine.IsLeftPolyline(arc.Center);
				if ((Math.Abs(iCount)!=1) || ((iCount < 0) ^ isInside))
				{
					return (true);
				}
				arcList.Add(arc);
				return (false);
			}
			// The first crossing is repeated at the end so the last piece wraps round to it.
			if (arc.IsCircle)
				angleList.AddObject(angleList.GetObject(0));
			iCount2=0;
			for (i = 1; i < angleList.Count; i++)
			{
				Point2D p11 = angleList.GetObjPoint2D(i - 1);
				Point2D p22 = angleList.GetObjPoint2D(i);
				if (p11.Equals(p22,0.01))
					continue;
				// The chord midpoint pushed out to the radius is the circle point between p11 and
				// p22 that gets tested; a midpoint at the centre, when the ends are exactly
				// opposite, is tested as the centre itself.
				Point2D midPt = (p22.ToVector + p11) / 2;
				Point2D cPt;
				Vector2D cVector;
				if (midPt.Equals(arc.Center))
				{
					cPt=arc.Center;
				}
				else
				{
					Vector2D term = midPt - arc.Center;
					cVector = term.Normalize();
					cPt= arc.Center + cVector * arc.Radius;
				}
				if (boundPLine.IsClosed)
					iCount = boundPLine.IsInsidePolygon(cPt);
				else
					iCount = boundPLine.IsLeftPolyline(cPt);
				if ((Math.Abs(iCount)==1) && !((iCount < 0) ^ isInside))
				{
					Vector2D vTerm1=p11-arc.Center;
					Vector2D v1=vTerm1.Normalize();
					Vector2D vTerm3=p22-arc.Center;
					Vector2D v3=vTerm3.Normalize();
					// Kept pieces become new arcs: start angle from v1, sweep from v1 to v3 in the
					// arc's own turning direction, signed like the original sweep; sweeps under
					// 0.000001 are skipped.
					double dSweepAngle=v1.GetIncludeAng(v3,isCCW).GetRad2PI*Math.Sign(arc.SweepAng);
					if (Math.Abs(dSweepAngle)<0.000001)
						continue;
					arcList.Add(new Arc2D(arc.Center,arc.Radius,v1.GetRadSignPI,dSweepAngle));
					iCount2++;
				}
			}
			// As in TrimSegByPLine, false means the arc came through whole: one piece, no
			// crossings, not a circle. Other outcomes return true.
			if (iCount2!=1)
				return (true);
			if (arcList.Count<1)
				return (false);
			if (arc.IsCircle || angleList.Count>2)
				return (true);
			return (false);
		}
		/// <summary>
		/// 根据边界剪切折线：参数
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="boundPLine"></param>
		/// <param name="isInside">是否保存边界内部.(FALSE:边界交点以外)</param>
		/// <param name="pLineList"></param>
		/// <returns></returns>
		public static bool TrimPLineByPLine(Polyline2D pLine,Polyline2D boundPLine,bool isInside,ref System.Collections.ArrayList pLineList)
		{
			pLineList.Clear();
			int vCount=pLine.ObjCount;
			bool iCross=false;
			// Segment i runs from vertex i to i+1; each is trimmed on its own and every kept piece
			// becomes a two-vertex polyline.
			for(int i=0;i<vCount;i++)
			{
				Point2D sttPoint = pLine.GetPoint(i);
				Point2D endPoint = pLine.GetPoint(i + 1);
				int sttAttrib = pLine.GetAttrib(i);
				int endAttrib = pLine.GetAttrib(i + 1);
				bool iCount;
				System.Collections.ArrayList arrayList=new System.Collections.ArrayList();
				if (pLine.IsLine(i)==true)
				{
					iCount=TrimSegByPLine(sttPoint,endPoint,boundPLine,isInside,ref arrayList);
					for(int j=0;j<arrayList.Count;j+=2)
					{
						Polyline2D boundPLine2=new Polyline2D();	
						Point2D sttPoint2=(Point2D)arrayList[j];
						Point2D endPoint2=(Point2D)arrayList[j+1];
						// A piece end equal to the original vertex keeps that vertex's attribute;
						// ends created at crossings get the AddVertex defaults.
						if (sttPoint2 == sttPoint)
							boundPLine2.AddVertex(sttPoint2, 0.0, sttAttrib);
						else
							boundPLine2.AddVertex(sttPoint2);
						if (endPoint2 == endPoint)
							boundPLine2.AddVertex(endPoint2, 0.0, endAttrib);
						else
							boundPLine2.AddVertex(endPoint2);
						pLineList.Add(boundPLine2);
					}
				}
				else
				{
					iCount=TrimArcByPLine(pLine.GetArc(i),boundPLine,isInside,ref arrayList);
					for (int j = 0; j < arrayList.Count; j++)
					{
						Polyline2D boundPLine2=new Polyline2D();
						Arc2D arc=(Arc2D)arrayList[j];
						// Arc pieces carry their bulge on the first vertex.
						if (arc.SttPoint == sttPoint)
							boundPLine2.AddVertex(arc.SttPoint,arc.Bulge, sttAttrib);
						else
							boundPLine2.AddVertex(arc.SttPoint,arc.Bulge);
						if (arc.EndPoint == endPoint)
							boundPLine2.AddVertex(arc.EndPoint, 0.0, endAttrib);
						else
							boundPLine2.AddVertex(arc.EndPoint);
						pLineList.Add(boundPLine2);
					}
				}
				if (iCount)
					iCross=true;
			}
			// If no segment was changed the result is just the input polyline, and false tells the
			// caller nothing was cut.
			if (!iCross)
			{
				pLineList.Clear();
				pLineList.Add(pLine);
				return (false);
			}
			// Pieces are chained: when AddPLine joins piece j onto piece i, j is removed and i
			// steps back so the scan restarts at the same i with its longer chain, until no pair
			// joins.
			for(int i=0;i<pLineList.Count;i++)
			{
				Polyline2D linei= (Polyline2D)pLineList[i];
				for(int j=i+1;j<pLineList.Count;j++)
				{
					Polyline2D linej= (Polyline2D)pLineList[j];
					if (linei.AddPLine(linej))
					{
						pLineList.RemoveAt(j);
						i--;
						break;
					}
				}
			}
			// Every resulting polyline then gets SetClose.
			for(int i=0;i<pLineList.Count;i++)
			{
				Polyline2D linei= (Polyline2D)pLineList[i];
				linei.SetClose();
			}
			return (true);
		}
		/// <summary>
		/// 根据边界剪切直线,左边或右边以边界线为准
		/// </summary>
		/// <param name="pLine"></param>
		/// <param name="boundLine"></param>
		/// <param name="pLineList"></param>
		/// <param name="isLeftTrim"></param>
		/// <returns></returns>
		public static bool TrimPLineByLine(Polyline2D pLine,Line2D boundLine,bool isLeftTrim,ref System.Collections.ArrayList pLineList)
		{
			pLineList.Clear();
			// Builds a closed rectangle covering the polyline on one side of boundLine and trims
			// with it, keeping what lies inside.
			const double MaxSpan=1000;
			Rect2D rect=pLine.BoundRect;
			// length is the bounding-box diagonal plus 1000; a 30 × 40 box gives 1050.
			double length=new Vector2D(rect.Width,rect.Height).AbsoluteValue+MaxSpan;
			Vector2D vecLine=boundLine.GetDir;
			// vecLine2 points to the kept side: RotateL90 of the line direction for a left trim,
			// its opposite otherwise.
			Vector2D vecLine2=vecLine.RotateL90*(isLeftTrim?1:-1);
			Point2D DestPos=boundLine.GetNormalPos(rect.GetCenter());
			// len reaches from DestPos past the box centre by half the length, so the rectangle
			// extends beyond the polyline on the kept side.
			double len=~(rect.GetCenter()-DestPos)+length/2;
			Polyline2D boundPLine=new Polyline2D();
			// Corners: DestPos plus half the length along the line, out by len on the kept side,
			// back the full length along the line, then back to the line; the edge lying on
			// boundLine is the cut.
			Point2D sttPoint = DestPos + vecLine * (length / 2);
			//向指定的边界方向裁剪和直线最近的一个部分
			boundPLine.AddVertex(sttPoint);
			sttPoint+=vecLine2*len;
			boundPLine.AddVertex(sttPoint);
			sttPoint-=vecLine*length;
			boundPLine.AddVertex(sttPoint);
			sttPoint-=vecLine2*len;
			boundPLine.AddVertex(sttPoint);
			boundPLine.Close();
			return (TrimPLineByPLine(pLine,boundPLine,true,ref pLineList));
		}
		/// <summary>
		/// 将两条封闭的多段线进行合并
		/// </summary>
		/// <param name="pLine1"></param>
		/// <param name="pLine2"></param>
		/// <param name="pLineNew"></param>
		/// <returns></returns>
		public static bool MergeTwoPLine(Polyline2D pLine1,Polyline2D pLine2,ref Polyline2D pLineNew)
		{
			System.Collections.ArrayList pLineList=new System.Collections.ArrayList();
			// First the parts of pLine1 inside pLine2 are cut out; if pLine1 is not cut at all,
			// false is returned and pLineNew is left as it was.
			if (!TrimPLineByPLine(pLine1,pLine2,true,ref pLineList))
				return (false);
			System.Collections.ArrayList pLineList2=new System.Collections.ArrayList();
			// pLineNew starts as the pLine2 reference and is replaced each time a piece is merged
			// in.
			pLineNew=pLine2;
			foreach(Polyline2D pLine in pLineList)
			{
				// A polyline built from each piece is closed to serve as a boundary; the current
				// result is trimmed by it, the piece is appended to the trimmed parts and
				// GetMergePline joins them into the new result. Pieces that cut nothing are
				// skipped.
				Polyline2D pLine3=new Polyline2D(pLine);
				pLine3.Close();
				if (TrimPLineByPLine(pLineNew,pLine3,true,ref pLineList2))
				{
					pLineList2.Add(pLine);
					pLineNew=GetMergePline(pLineList2);
				}
			}
			return (true);
		}

		private static Polyline2D GetMergePline(System.Collections.ArrayList pLineList)
		{
			Polyline2D pLine1=null;
			// Same chaining loop as in TrimPLineByPLine.
			for (int i=0;i<pLineList.Count;i++)
			{
				Polyline2D pLinei= (Polyline2D)pLineList[i];
				for(int j=i+1;j<pLineList.Count;j++)
				{
					Polyline2D pLinej= (Polyline2D)pLineList[j];
					if (pLinei.AddPLine(pLinej))
					{
						pLineList.RemoveAt(j);
						i--;
						break;
					}
				}
			}

			// Only element 0 is returned, closed with SetClose; pieces not joined to it are left
			// out, and an empty list gives null.
			if (pLineList.Count>0)
			{
				pLine1=(Polyline2D)pLineList[0];
				pLine1.SetClose();
			}

			return (pLine1);
		}

		public static bool MergePLine(Polyline2D[] pLine,ref Polyline2D pLineNew)
		{
			// Needs at least two polylines; they are folded left to right, each merge feeding the
			// next, and the first failure returns false.
			if (pLine.Length<2)
				return (false);
			Polyline2D pLine1=pLine[0];
			for(int i=1;i<pLine.Length;i++)
			{
				if (!MergeTwoPLine(pLine1,pLine[i],ref pLineNew))
					return (false);
				pLine1=pLineNew;
			}
			return (true);
		}
		#endregion
		#endregion
		#region 用户坐标系<-->世界坐标系
		/// <summary>
		/// 世界坐标点转化为以用户坐标系为基准的用户坐标点
		/// </summary>
		/// <param name="WcsPnt"></param>
		/// <param name="UcsBasePnt"></param>
		/// <param name="UcsDegree"></param>
		/// <returns></returns>
		public static Point2D WcsToUcs(Point2D WcsPnt, Point2D UcsBasePnt, double UcsDegree)
		{
			// Translate by the negated base, then rotate by −UcsDegree about the origin. Base
			// (10,0) at 90°: WCS (10,5) becomes (0,5), then (5,0).
			Point2D pnt = new Point2D(WcsPnt.x - UcsBasePnt.x, WcsPnt.y - UcsBasePnt.y);
			PointRotate(ref pnt, new Point2D(0, 0), - UcsDegree);
			return (pnt);
		}
		/// <summary>
		/// 以基准用户坐标系为基准的用户坐标点转化成为世界坐标的点
		/// </summary>
		/// <param name="UcsPnt"></param>
		/// <param name="UcsBasePnt"></param>
		/// <param name="UcsDegree"></param>
		/// <returns></returns>
		public static Point2D UcsToWcs(Point2D UcsPnt, Point2D UcsBasePnt, double UcsDegree)
		{
			// Inverse order: rotate by UcsDegree about the origin, then translate; (5,0) in the
			// same system gives (0,5), then (10,5).
			Point2D pnt = new Point2D(UcsPnt);
			PointRotate(ref pnt, new Point2D(0, 0), UcsDegree);
			pnt.x += UcsBasePnt.x;
			pnt.y += UcsBasePnt.y;
			return (pnt);
		}
		#endregion

		#region polyline---对比两个折线框(不考虑箭头)
		/// <summary>
		/// 比较两个折线是否相似
		/// </summary>
		/// <param name="pLine1"></param>
		/// <param name="pLine2"></param>
		/// <param name="lengthTolerance"></param>
		/// <param name="indexInPline2"></param>
		/// <returns></returns>
		public static bool TwoPolylineIsSimilar(Polyline2D pLine1, Polyline2D pLine2, double lengthTolerance, out int indexInPline2)
		{
			// indexInPline2 is 0 on every false return.
			indexInPline2 = 0;
			if (pLine1 == null || pLine2 == null)
				return (false);
			// Polylines with different vertex counts are never similar.
			if (pLine1.VertexCount != pLine2.VertexCount)
				return (false);
			Polyline2D tempLine=new Polyline2D();
			bool similarExisted=false;
			// Each start offset j of pLine2 is tried, tempLine taking pLine2's vertices from j
			// onward with bulges and attributes. Indices reach 2·VertexCount − 2, so pLine2's
			// accessors must accept indices past the last vertex.
			for(int j=0;j<pLine1.VertexCount;j++)
			{
				tempLine.RemoveAll();
				for(int i=0;i<pLine1.VertexCount;i++)
				{
					Point2D point1=pLine2.GetPoint(i+j);
					double bulge1=pLine2.GetBulge(i+j);
					int attrib1=pLine2.GetAttrib(i+j);
					tempLine.AddVertex(point1,bulge1,attrib1);
				}
				// The first offset SimilarWith accepts is returned; only forward shifts are tried,
				// not the reversed vertex order.
				if (pLine1.SimilarWith(tempLine, lengthTolerance))
				{
					similarExisted=true;
					indexInPline2=j;
					break;
				}
			}
			return (similarExisted);
		}
		#endregion
	}
}
