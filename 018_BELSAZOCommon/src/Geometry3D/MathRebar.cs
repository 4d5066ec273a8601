/*
 * Contains helpers for rounding polyline corners with arcs. IntersectPointsOf3PointsWithCircle
 * finds the tangent points and the center of a radius-R fillet at the middle of three points.
 * GetArcPointsInPlane samples points along that arc. GetPointsWithArc projects a polyline onto the
 * plane of its first three points and replaces interior vertices, from the last one backward, with
 * sampled arc points, then maps the result back to global coordinates. GetInsideBreakingPoint
 * first interpolates points between start and end pairs. UserDefineMath clamps out-of-range
 * inverse trigonometric input, and ArcIntersectList wraps an ArrayList of ArcIntersect.
 */
using System;
using BELSAZO.Common;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Types;

using Math = System.Math;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary> 수학계산 </summary>
	public class MathRebar
    {
        /**** 속성 ****/

        /// <summary> 최소각 </summary>
        public static double minAngle = MathTool.RAD(10);

        /// <summary> 최소분할수 </summary>
        public static int minDiv = 5;

        /**** 기능 ****/

        /// <summary> 세 점 사이의 각도(라디안) (0~PI) </summary>
        public static double AngleOf3Points(Point3D pt1, Point3D pt2, Point3D pt3)
        {
            // The law of cosines gives the angle at pt2. Example: pt1 = (1,0,0), pt2 = origin and
            // pt3 = (0,1,0) give (1 + 1 - 2) / 2 = 0, and acos 0 = PI/2.
            double LP12 = Distance(pt1, pt2);
            double LP23 = Distance(pt2, pt3);
            double LP13 = Distance(pt3, pt1);

            // UserDefineMath.Acos is used so that a ratio pushed slightly past ±1 by rounding
            // clamps instead of producing NaN.
            return (UserDefineMath.Acos((LP12 * LP12 + LP23 * LP23 - LP13 * LP13) / (2 * LP12 * LP23)));
        }

        /// <summary> 세 점 사이에 지정된 반경의 원 삽입 </summary>
        public static ArcIntersect IntersectPointsOf3PointsWithCircle(Point3D pt1, Point3D pt2, Point3D pt3, double R)
        {
            ArcIntersect returnVal = new ArcIntersect();

            // 원의 생성
            double tolerance = 0.001;

            // 반지름이 0인 경우 길이만 반환
            if (Math.Abs(R) < tolerance)
            {
                // For |R| < 0.001, only the two leg lengths are filled in, and the points and
                // center keep whatever ArcIntersect's constructor gave them.
                returnVal.Len1 = Distance(pt1, pt2);
                returnVal.Len2 = Distance(pt2, pt3);

                return returnVal;
            }

            double AngOfP123 = AngleOf3Points(pt1, pt2, pt3);
            // A circle tangent to both legs touches each one at R / tan(angle / 2) from the
            // corner. A right angle with R = 1 gives 1 / tan(PI/4) = 1.
            double lp2int = R / Math.Tan(AngOfP123 / 2);

            double lp12 = Distance(pt1, pt2);
            double lp23 = Distance(pt2, pt3);

            double m = lp2int, n = lp12 - lp2int;
            // The weights satisfy m + n = lp12, which places Pnt1 at distance lp2int from pt2
            // toward pt1. Example: pt1 = (10,0,0), pt2 = origin and lp2int = 1 give (1,0,0), and
            // Len1 = 9.
            returnVal.Pnt1 = new Point3D((m * pt1.x + n * pt2.x) / (m + n), (m * pt1.y + n * pt2.y) / (m + n), (m * pt1.z + n * pt2.z) / (m + n));
            returnVal.Len1 = Distance(pt1, returnVal.Pnt1);

            m = lp2int; n = lp23 - lp2int;
            returnVal.Pnt2 = new Point3D((m * pt3.x + n * pt2.x) / (m + n), (m * pt3.y + n * pt2.y) / (m + n), (m * pt3.z + n * pt2.z) / (m + n));
            returnVal.Len2 = Distance(pt3, returnVal.Pnt2);

            Point3D pntOfCenter = new Point3D((returnVal.Pnt1.x + returnVal.Pnt2.x) / 2, (returnVal.Pnt1.y + returnVal.Pnt2.y) / 2, (returnVal.Pnt1.z + returnVal.Pnt2.z) / 2);

            // m is the corner-to-center distance, the hypotenuse of the tangent-radius right
            // triangle. lp2int is then reused as half the chord between the tangent points. n is
            // the distance from the chord midpoint to the center.
            m = Math.Sqrt(lp2int * lp2int + R * R);
            lp2int = Distance(returnVal.Pnt1, pntOfCenter);
            n = Math.Sqrt(R * R - lp2int * lp2int);

            if (R > 0)
            {
                // Pt2, the chord midpoint and the center are collinear, and pt2 lies m - n from
                // the midpoint, so this extrapolation lands m from pt2. Example, right angle with
                // R = 1: the midpoint is (0.5,0.5), m = 1.414 and n = 0.707, which gives the
                // center (1,1,0).
                returnVal.Cent = new Point3D(
                    (m * pntOfCenter.x - n * pt2.x) / (m - n),
                    (m * pntOfCenter.y - n * pt2.y) / (m - n),
                    (m * pntOfCenter.z - n * pt2.z) / (m - n));
            }
            else
            {
                // A negative R (beyond the tolerance) places the center at the corner itself.
                returnVal.Cent = pt2;
            }

            return returnVal;
        }

        //원의 교점 찾기
        /// <summary> 원을 구하기 위한 세 점 삽입 </summary>
        public static Point3D GetInsideBreakingPoint(Point3D spt, Point3D ept, double m, double L)
        {
            double n = L - m;
            if (L > 0.000001)
            {
                // Returns the point m / L of the way from spt to ept, keeping spt's Bulge.
                // Example: spt = origin, ept = (10,0,0), m = 3 and L = 10 give (3,0,0).
                return new Point3D((m * ept.x + n * spt.x) / (m + n), (m * ept.y + n * spt.y) / (m + n), (m * ept.z + n * spt.z) / (m + n), spt.Bulge);
            }
            else
            {
                // A length of 1e-6 or less returns spt itself, which avoids dividing by zero.
                return spt;
            }
        }

        /// <summary> 원을 구하기 위한 세 점 삽입 </summary>
        public static Point3D[] GetInsideBreakingPoint(Point3D[] spts, Point3D[] epts, double m, double L)
        {
            // Start and end arrays pair up by index, so their lengths must match and neither may
            // be empty.
            if (spts.Length != epts.Length)
            {
                throw new Exception("The number of points of spts and epts must be equal!");
            }
            if (spts.Length == 0)
            {
                throw new Exception("The number of points must be greater or equal 0!");
            }

            int endindex = spts.Length;

            Point3D[] pbInside = new Point3D[endindex];
            for (int i = 0; i < endindex; i++)
            {
                pbInside[i] = GetInsideBreakingPoint(spts[i], epts[i], m, L);
            }

            return pbInside;
        }

        /// <summary> 원을 구하기 위한 세 점 삽입 </summary>
        public static Point3DList GetInsideBreakingPoint(Point3D[] spts, Point3D[] epts, double m, double L, double[] radius)
        {
            return GetInsideBreakingPoint(spts, epts, m, L, radius, 0);
        }

        /// <summary> 원을 구하기 위한 세 점 삽입(최대허용각) </summary>
        public static Point3DList GetInsideBreakingPoint(Point3D[] spts, Point3D[] epts, double m, double L, double[] radius, double maxAngle)
        {
            if (spts.Length != epts.Length)
            {
                throw new Exception("The number of points of spts and epts must be equal!");
            }
            if (spts.Length == 0)
            {
                throw new Exception("The number of points must be greater or equal 0!");
            }

            int endindex = spts.Length;

            Point3DList pbInside = new Point3DList();
            for (int i = 0; i < endindex; i++)
            {
                pbInside.Add(GetInsideBreakingPoint(spts[i], epts[i], m, L));
            }

            // The interpolated points are then filleted with one radius per interior vertex.
            return GetPointsWithArc(pbInside, radius, maxAngle);
        }

        /// <summary> 평면조닝에 원을 그릴 수 있는 포인트값 추출 </summary>
        public static Point3DList GetPointsWithArc(Point3D[] barPoints, double[] radius, double maxAngle)
        {
            if (barPoints.Length == 0)
            {
                throw new Exception("The number of points must be greater or equal 0!");
            }

            int endindex = barPoints.Length;

            Point3DList pList = new Point3DList();
            for (int i = 0; i < endindex; i++)
            {
                pList.Add(barPoints[i]);
            }

            return GetPointsWithArc(pList, radius, maxAngle);
        }

        /// <summary> 평면조닝에 원을 그릴 수 있는 포인트값 추출 </summary>
        public static Point3DList GetPointsWithArc(Point3DList points, double[] radius, double maxAngle)
        {
            int rNum = radius.Length;
            int pNum = points.Count;

            // 2개 이하인 경우 바로 리턴
            if (pNum <= 2) return points;

            // 반지름의 개수가 점의 개수보다 2개 적지 않으면 바로 리턴
            if (rNum != pNum - 2) return points;

            Plane3D plane = new Plane3D(points[0], points[1], points[2]);
            Point3DList pntPList = plane.GetProjectedPoint(points);

            // Vertices are processed from the last interior one backward, so each replacement only
            // shifts indices that have already been handled. Example with 4 points: i = 0 uses
            // points 1, 2 and 3 with radius[1], then i = 1 uses points 0, 1 and 2 with radius[0].
            // In the second step, point 2 is the first point that the previous step inserted.
            for (int i = 0; i < rNum; i++)
            {
                // 반경이 0보다 클 때만 반경 추가
                if (radius[rNum - (i + 1)] > 0)
                {
                    ArcIntersect itsectPnt = IntersectPointsOf3PointsWithCircle(
                        pntPList[pNum - (i + 3)],  //p1
                        pntPList[pNum - (i + 2)],  //p2
                        pntPList[pNum - (i + 1)],  //p3
                        radius[rNum - (i + 1)]); //R

                    Point3DList pnts = GetArcPointsInPlane(itsectPnt, maxAngle);

                    int pntsNum = pnts.Count;

                    if (pntsNum != 0)
                    {
                        // The corner is removed only when arc points exist to replace it, and a
                        // non-positive radius leaves the corner untouched.
                        pntPList.RemoveAt(pNum - (i + 2)); //p2
                    }

                    // 중앙의 점을 추가함.
                    for (int j = 0; j < pntsNum; j++)
                    {
                        // Inserting the points in reverse order at one index leaves them in
                        // forward order: for a, b, c the list becomes c, then b c, then a b c.
                        pntPList.Insert(pNum - (i + 2), pnts[pntsNum - (j + 1)]);
                    }
                }
            }

            return plane.GetCoordInGlobal(pntPList).RealOutline;
        }

        // 하부 함수
        /// <summary> 폐합된 평면상의 2D 원의 피치각 (평면에 평행) </summary>
        public static Point3DList GetArcPointsInPlane(ArcIntersect arc, double divAngle)
        {
            Vector posX = new Vector(1, 0, 0);
            Vector cent_1 = new Vector(arc.Cent, arc.Pnt1).Normalize;
            Vector cent_2 = new Vector(arc.Cent, arc.Pnt2).Normalize;
            Plane3D plane;

            // When the two radius directions are parallel or opposite, as in a half circle, they
            // do not span a plane, so the plane is built from a fixed axis instead.
            if (cent_1 == cent_2 || cent_1 == -cent_2)
            {
               // 평행할 경우!.. 평면을 다시 만들어줌.
               if (cent_1 == Vector.PosYAxis || cent_1 == Vector.NegYAxis)
               {
                   plane = Plane3D.XYPlane(arc.Cent);
               }
               else
               {
                   plane = new Plane3D(arc.Cent, cent_1, Vector.PosYAxis);
               }

            }
            else
            {
                plane = new Plane3D(arc.Cent, cent_1, cent_2);
            }

            // The radius vectors are recomputed in plane coordinates, so that GetAngle measures
            // them against the plane's X axis.
            cent_1 = new Vector(plane.GetCoord(arc.Cent), plane.GetCoord(arc.Pnt1));
            cent_2 = new Vector(plane.GetCoord(arc.Cent), plane.GetCoord(arc.Pnt2));

            //rad1 =  0 ~ PI or PI*2
            double rad1 = GetAngle(posX, cent_1), rad2 = GetAngle(posX, cent_2), maxRad;
            // Equal start and end angles are treated as a full circle. Otherwise the signed
            // difference sets both the sweep and its direction.
            if (Constants.Equals(rad1, rad2))
                maxRad = Math.PI * 2;
            else maxRad = rad2 - rad1;

            double divRad = MathTool.RAD(divAngle);
            // The step count is the whole number of divisions in the sweep plus one, and never
            // fewer than minDiv (5). Example: a sweep of 2.0 radians with divRad 0.15 gives 13.33,
            // which becomes 14 steps; 1.0 with 0.3 gives 4, which is raised to 5.
            int num = Math.Max((int)(Math.Abs(maxRad / divRad)) + 1, minDiv);
            double newRad = maxRad / num;

            double radius = cent_1.AbsoluteValue;
            Point3D orgPnt = plane.GetCoord(arc.Cent);

            Point3DList rPnts = new Point3DList();
            rPnts.Add(arc.Pnt1, true);
            // After Pnt1, each step adds one point, and the last one lies at rad1 + maxRad, the
            // end of the arc. The points are built with z = 0 in the plane and then mapped to
            // global coordinates.
            for (int i = 0; i < num; i++)
            {
                double rad = rad1 + (newRad * (i + 1));
                double x = orgPnt.x + (double)(radius * Math.Cos(rad));
                double y = orgPnt.y + (double)(radius * Math.Sin(rad));

                rPnts.Add(plane.GetCoordInGlobal(new Point3D(x, y, 0)), true);
            }

            return rPnts;
        }

        /// <summary> 중심으로부터 호 길이 점들을 구함 </summary>
        public static Point3DList GetDevidedArcPoints(Point3D center, Point3D pntOnArc, double ang1, double ang2, int divideNum)
        {
            // The angles are in degrees. The start is pntOnArc turned back by |ang1| about center
            // around Z, and then divideNum + 1 points cover |ang1| + |ang2|. Example: 30, 60 and 3
            // give -30, 0, 30 and 60 degrees relative to pntOnArc.
            Point3D pStart = pntOnArc.Clone().RotateTransformByZaxis(center, -Math.Abs(ang1) * Math.PI / 180);
            double dAngle = (Math.Abs(ang1) + Math.Abs(ang2)) / divideNum * Math.PI / 180;

            Point3DList pnts = new Point3DList();
            for (int i = 0; i <= divideNum; i++)
            {
                Point3D pnt = pStart.Clone().RotateTransformByZaxis(center, dAngle * i);
                pnts.Add(pnt);
            }

            return pnts;
        }

        // Public Function     ---------------------------------

        /// <summary> 두 점 사이의 길이(실제거리) </summary>
        public static double Distance(Point3D pt1, Point3D pt2)
        {
            return (new Vector(pt1, pt2)).AbsoluteValue;
        }

        /// <summary> 두 벡터 사이의 각도 반환 [ 0 ~ 2*PI ] : 라디안 단위</summary>
        public static double GetAngle(Vector vector1, Vector vector2)
        {
            Point3D pt1 = new Point3D(vector1.x, vector1.y, vector1.z);
            Point3D pt2 = new Point3D(vector2.x, vector2.y, vector2.z);

            double angle = 0;
            // If VAngle3D returns false, the result stays 0.
            if (GMU.VAngle3D(pt1, pt2, ref angle))
            {                                // 벡터의 각도 반환
                if (!GMU.IsZero(angle))
                {
                    // Only the XY components decide the sign. A negative Z of the cross product
                    // negates the angle, so the result is signed. Example: (1,0,0) to (0,-1,0)
                    // gives Z = -1.
                    double dCross = pt1.x * pt2.y - pt1.y * pt2.x;           //오른손법칙에 따름(180 이상이면 <0)

                    if (dCross < 0)
                        angle = -angle; // 오른나사 법칙아닌 역방향일 경우에는 -1을 곱해준다.
                }
            }
            return angle;
        }

        /// <summary> 배열 뒤집기 </summary>
        public static Point3D[] ReverseArray(Point3D[] o)
        {
            int end = o.Length;
            // Fills a new array with o[end - 1 - i], so the input array is left as it was.
            Point3D[] s = new Point3D[end];

            for (int i = 0; i < end; i++)
            {
                s[i] = o[end - (i + 1)];
            }
            return s;
        }

        /// <summary> 배열 뒤집기 </summary>
        public static double[] ReverseArray(double[] o)
        {
            int end = o.Length;
            double[] s = new double[end];

            for (int i = 0; i < end; i++)
            {
                s[i] = o[end - (i + 1)];
            }
            return s;
        }

        /// <summary> 포인트리스트 형상 확장 </summary>
        public static Point3DList ExpandPointList(Point3DList pts, bool close)
        {
            // Each segment is emitted as a pair of points: A, B, C becomes A B B C, and with close
            // the pair C A is appended.
            Point3DList pnts = new Point3DList();

            int num = pts.Count;
            for (int i = 0; i < num - 1; i++)
            {
                pnts.Add(pts[i], true);
                pnts.Add(pts[i + 1], true);
            }
            if (close)
            {
                pnts.Add(pts.Last, true);
                pnts.Add(pts.First, true);
            }

            return pnts;
        }

        /// <summary> 포인트리스트 형상 확장 </summary>
        public static Point3DList ExpandPointList(Point3DList pts)
        {
            return ExpandPointList(pts, false);
        }
    }

    /// <summary> 예외처리를 갖는 수학 </summary>
    public class UserDefineMath
    {
        public static double Acos(double cosV)
        {
            // A NaN from Math.Acos means the input was outside [-1, 1] or was NaN. Positive input
            // clamps to Acos(1) = 0, and anything else, NaN included, clamps to Acos(-1) = PI.
            double cos = 0;
            if (double.IsNaN(Math.Acos(cosV)))
            {
                cos = cosV > 0 ? Math.Acos(1) : Math.Acos(-1);
            }
            else
            {
                cos = Math.Acos(cosV);
            }
            return cos;
        }

        public static double Asin(double sinV)
        {
            double sin = 0;
            // Out-of-range input clamps the same way: above 1 gives PI/2, and anything else gives
            // -PI/2.
            if (double.IsNaN(Math.Asin(sinV)))
            {
                sin = sinV > 0 ? Math.Asin(1) : Math.Asin(-1);
            }
            else
            {
                sin = Math.Asin(sinV);
            }
            return sin;
        }
    }
    
    /// <summary> ArcIntersect의 집합 </summary>
    public class ArcIntersectList
    {
        // 멤버 변수
        private System.Collections.ArrayList roundList;

        public ArcIntersectList()
        {
            roundList = new System.Collections.ArrayList();
        }

        public int Count
        {
            get
            {
                return roundList.Count;
            }
        }

        public void Add(ArcIntersect arg)
        {
            roundList.Add(arg);
        }

        public void AddList(ArcIntersectList arg)
        {
            int num = arg.Count;
            for (int i = 0; i < num; i++)
            {
                roundList.Add(arg[i]);
            }
        }

        /// <summary>
        /// Builds and returns a new list holding each element's Move result, and roundList itself
        /// is not changed.
        /// </summary>
        public ArcIntersectList Move(Vector vector)
        {
            ArcIntersectList pList = new ArcIntersectList();
            int num = roundList.Count;
            for (int i = 0; i < num; i++)
            {
                pList.Add((((ArcIntersect)roundList[i])).Move(vector));
            }

            return pList;
        }

        public bool RemoveAt(int index)
        {
            if (index<0 || index>=roundList.Count) return false;

            roundList.RemoveAt(index);

            return true;
        }

        /// <summary> 목록 초기화 </summary>
        public void Clear()
        {
            roundList.Clear();
        }

        public void Insert(int index, ArcIntersect arg)
        {
            roundList.Insert(index, arg);
        }

        public bool IsValid()
        {
            if (roundList.Capacity > 0)
            {
                return true;
            }
            return false;
        }

        public ArcIntersect this[int index]
        {
            get
            {
                // Only the upper bound is checked here, and a negative index is left to ArrayList,
                // which throws its own exception.
                if (index >= roundList.Count)
                {
                    System.Exception e = new Exception("Out of range");
                    throw (e);
                }
                return (ArcIntersect)roundList[index];
            }

            set
            {
                if (index >= roundList.Count)
                {
                    System.Exception e = new Exception("Out of range");
                    throw (e);
                }
                roundList[index] = value;
            }
        }

        public bool ChangeAt(int index, ArcIntersect pnt)
        {
            if (index<0 || index>=roundList.Count) return false;

            // Replaces the element by removing it and inserting the new one at the same index, and
            // returns false when the index is out of range.
            roundList.RemoveAt(index);
            roundList.Insert(index, pnt);

            return true;
        }
    }
}
