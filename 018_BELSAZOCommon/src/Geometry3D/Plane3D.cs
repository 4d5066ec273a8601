using System;
using BELSAZO.Common.Types;
using BELSAZO.Common.Matrix;

namespace BELSAZO.Common.Geometry3D {
	public class Plane3D {
		
		/// <summary>
		/// 평면상 두 정점 간 거리를 연산할 때, 거리가 0 인지에 대한 판별기준의 차이를 최소화 하기 위해 tolerance 를 둔다.
		/// </summary>
		public const double tolerance = 0.001;
		/// <summary>
		/// 방향벡터,
		/// 평면을 놓고 거리측정을 하여서 방향을 결정한다.
		/// </summary>
		private Vector zAxis;
		private Vector xAxis;
		private Vector yAxis;
        private Point3D origine;
		
		/// <summary>
		/// origin , 방향벡터가 XAxis 인 Plane 을 생성한다.
		/// </summary>
		public Plane3D():this(new Point3D(0,0,0), new Point3D(1,0,0), new Point3D(0,1,0)) {}
        /// <summary>
        /// 세정점을 이용해서 평면을 생성한다.
        /// </summary>
        /// <param name="pt1">정의할 평면의 원점</param>
        /// <param name="pt2">정의할 평면의 ZAxis 방향에 대한 조준점</param>
        /// <param name="pt3">정의할 평면의 원점 기준 YAxis 방향에 대한 조준점</param>
        public Plane3D(Point3D pt1, Point3D pt2, Point3D pt3) {
            // pt1→pt2 sets the xAxis direction, and pt3 only chooses the side of yAxis.
            SetAxes(pt1,pt2,pt3);
        }
        /// <summary>
        /// pt : 정점, vec1 : XAxis 방향벡터, vec2 : YAxis 방향벡터
        /// </summary>
        /// <param name="pt"></param>
        /// <param name="vec1"></param>
        /// <param name="vec2"></param>
        public Plane3D(Point3D pt, Vector vec1, Vector vec2) {
            // The vectors are turned into points so the three-point rule applies: vec1 sets xAxis,
            // and vec2 only chooses the side of yAxis.
            SetAxes(pt, pt + vec1, pt + vec2);
        }
        /// <summary>
        /// Plane3D 을 복사생성한다.
        /// </summary>
        /// <param name="plane"></param>
        public Plane3D(Plane3D plane) : this(plane.origine, plane.xAxis, plane.yAxis) {}
        /// <summary>
        /// pt1 : 원점, pt2 : ZAxis 방향에 대한 조준점 (dRotAngle : degree), dRotAngle=0 일 시 XAxis
        /// ※ 주의: 수직 평면 경우 dRotAngle 은 시계방향을 양으로 회전한다
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <param name="dRotAngle"></param>
        public Plane3D(Point3D pt1, Point3D pt2, double dRotAngle) {
            // Coincident points give no direction, so the world XY plane at the world origin is
            // used.
            if(pt1.Equals(pt2, Plane3D.tolerance)) {
                SetAxes(new Point3D(0,0,0), new Point3D(1,0,0), new Point3D(0,1,0));                
            }
            else if(pt1.Equal2D(pt2, Plane3D.tolerance)) {
                Vector vec1 = new Vector(0, 0, pt2.z-pt1.z);
                Vector vec2;
                if(pt2.z > pt1.z) {
                    vec2 = new Vector(0,-1,0);
                }
                else {
                    vec2 = new Vector(0,1,0);
                }
                SetAxes(pt1, vec1, vec2);
            }
            else {
                Vector v1 = new Vector(pt1, pt2);
                SetPlaneMapperXYPlane2P(pt1, v1);                
            }
            Plane3D rotated = RotateTransformByXaxis(pt1, MathTool.RAD(dRotAngle));
            SetAxes(rotated.origine, rotated.xAxis, rotated.yAxis);
        }
        /// <summary>
        /// pt1 : 원점, dir : ZAxis 방향에 대한 벡터 (dRotAngle : degree), dRotAngle=0 일 시 XAxis
        /// ※ 주의: 수직 평면 경우 dRotAngle 은 시계방향을 양으로 회전한다
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="dir"></param>
        /// <param name="dRotAngle"></param>
        public Plane3D(Point3D pt1, Vector dir, double dRotAngle) {
            // 수평 및 경사평면 구성
            Vector zAxis = dir.Normalize;
            // The test uses normalized components, so the tolerance applies to the direction and
            // not to dir's length. A vertical dir gets the same frame as the two-point
            // constructor: xAxis along dir and normal +X for either sign of dir.z.
            if(Math.Abs(zAxis.x) < Plane3D.tolerance && Math.Abs(zAxis.y) < Plane3D.tolerance) {
                Vector vec1 = new Vector(0, 0, dir.z);
                Vector vec2;
                if(zAxis.z>0) {
                    vec2 = new Vector(0,-1,0);
                }
                else {
                    vec2 = new Vector(0,1,0);
                }
                SetAxes(pt1, vec1, vec2);                
            }
            else {
                SetPlaneMapperXYPlane2P(pt1, dir);
            }
            Plane3D rotated = RotateTransformByXaxis(pt1, MathTool.RAD(dRotAngle));
            SetAxes(rotated.origine, rotated.xAxis, rotated.yAxis);
        }

		/// <summary>
		/// XY 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <returns></returns>
		public static Plane3D XYPlane() {
			return Plane3D.XYPlane(new Point3D(0,0,0));
		}

		/// <summary>
		/// YZ 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <returns></returns>
		public static Plane3D YZPlane() {
			return Plane3D.YZPlane(new Point3D(0,0,0));
		}

		/// <summary>
		/// ZX 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <returns></returns>
		public static Plane3D ZXPlane() {
			return Plane3D.ZXPlane(new Point3D(0,0,0));
		}

		/// <summary>
		/// XY 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <param name="orgPnt"></param>
		/// <returns></returns>
		public static Plane3D XYPlane(Point3D orgPnt) {
			return new Plane3D(orgPnt, Vector.PosXAxis, Vector.PosYAxis);
		}

		/// <summary>
		/// YZ 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <param name="orgPnt"></param>
		/// <returns></returns>
		public static Plane3D YZPlane(Point3D orgPnt) {
			return new Plane3D(orgPnt, Vector.PosYAxis, Vector.PosZAxis);
		}

		/// <summary>
		/// ZX 평면의 Plane3D 을 생성한다.
		/// </summary>
		/// <param name="orgPnt"></param>
		/// <returns></returns>
		public static Plane3D ZXPlane(Point3D orgPnt) {
			return new Plane3D(orgPnt, Vector.PosZAxis, Vector.PosXAxis);
		}

        /// <summary>
        /// 복사구성자
        /// </summary>
        /// <returns></returns>
        public Plane3D Clone() {
            // All four fields are copied, so the axes are kept exactly instead of being rebuilt
            // from two of them as the copy constructor does. The default constructor's axes are
            // overwritten.
            Plane3D rPlane = new Plane3D();
            rPlane.origine = origine.Clone();
            rPlane.xAxis = xAxis.Clone();
            rPlane.yAxis = yAxis.Clone();
            rPlane.zAxis = zAxis.Clone();
            return rPlane;
        }
        /// <summary>
        /// The first vector given to SetAxes becomes the plane's xAxis, so dir sets xAxis here
        /// rather than the normal.
        /// </summary>
        private void SetPlaneMapperXYPlane2P(Point3D pt1, Vector dir) {
            Vector vecZAxis = new Vector(0,0,1);
            Vector zAxis = dir.Normalize;
            Vector xAxis = vecZAxis ^ zAxis;
            SetAxes(pt1, zAxis, xAxis);
        }
        
		/// <summary>
		/// 방향 코사인,
		/// 평면상의 거리계산을 위하여 평면에 수직되는 방향벡터
		/// </summary>
		public Vector Direction {
			get {
				return zAxis;
			}
		}
        public Vector XAxis {
            get {
                return xAxis;
            }
        }
        public Vector YAxis {
            get {
                return yAxis;
            }
        }
        public Vector ZAxis {
			get {
				return zAxis;
			}
		}
		/// <summary>
		/// 원점 좌표
		/// </summary>
        public Point3D Origine {
			get {
				return origine;
			}
			set {
				origine = value;
			}
		}
        /// <summary>
		/// 방향 코사인 반환,
		/// 평면상의 거리계산을 위하여 평면에 수직되는 방향벡터(zAxis.Normalize.x)
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public double GetDirectionCosine(int index) {
			// Only indexes 0 to 2 are valid; any other index throws.
			switch(index) {
				case 0:
					return zAxis.Normalize.x;
				case 1: 
					return zAxis.Normalize.y;
				case 2: 
					return zAxis.Normalize.z;
				default:
					throw new Exception("Inedx out of range error in GetDirectionCosine!");
			}
		}

		/// <summary>
		/// 원점 좌표 반환
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public double GetOrigine(int index) {
			switch(index) {
				case 0:
					return origine.x;
				case 1: 
					return origine.y;
				case 2: 
					return origine.z;
				default:
					throw new Exception("Inedx out of range error in GetOrigine!");
			}
		}
		/// <summary>
		/// 평면의 원점, 3D 정점
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <param name="pt3"></param>
		public void SetAxes(Point3D pt1, Point3D pt2, Point3D pt3) {
			origine = pt1;

            Vector val1 = new Vector(pt1, pt2);
            Vector val2 = new Vector(pt1, pt3);

            // xAxis follows pt1→pt2, zAxis is the normal of the two edges, and yAxis = zAxis x
            // (pt1→pt2). This makes the frame orthonormal and right-handed, and pt3 only picks the
            // side yAxis points to. Example: (0,0,0), (1,0,0), (1,1,0) give x (1,0,0), z (0,0,1),
            // y (0,1,0).
            zAxis = new Vector(val1.VectorProduct(val2)).Normalize;
            xAxis = val1.Normalize;
			yAxis = new Vector(zAxis.VectorProduct(val1)).Normalize;

            if( Math.Abs(zAxis.AbsoluteValue) < Plane3D.tolerance ||
                Math.Abs(xAxis.AbsoluteValue) < Plane3D.tolerance ||
                Math.Abs(yAxis.AbsoluteValue) < Plane3D.tolerance)
                throw new Exception("Cannot define plane with zero vector!");
        }

        /// <summary>
        /// 평면 원점 pt1 과 xAxis, yAxis
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="val1"></param>
        /// <param name="val2"></param>
        public void SetAxes(Point3D pt1, Vector val1, Vector val2) {
            origine = pt1;

            zAxis = new Vector(val1.VectorProduct(val2)).Normalize;
            xAxis = val1.Normalize;
            yAxis = new Vector(zAxis.VectorProduct(val1)).Normalize;

            if( Math.Abs(zAxis.AbsoluteValue) < Plane3D.tolerance ||
                Math.Abs(xAxis.AbsoluteValue) < Plane3D.tolerance ||
                Math.Abs(yAxis.AbsoluteValue) < Plane3D.tolerance)
                throw new Exception("Cannot define plane with zero vector!");
        }
		/// <summary>
		/// 전달된 좌표가 평면상에 존재하는가에 대한 여부를 판단한다.
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		public bool Contain(Point3D pt) {
            if(Math.Abs(GetFValue(pt)) < tolerance) {
                return true;
            }
            else {
                return false;
            }
		}

        /// <summary>
        /// 전달된 좌표와 평면 관계를 판단한다.
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public Sign GetSign(Point3D pt) {
            double dist = GetFValue(pt);
            if(Math.Abs(dist) < tolerance) {
                return Sign.Zero;
            }
            else if(dist < 0){
                return Sign.Negative;                
            }
            else {
                return Sign.Positive;
            }
        }
		
		/// <summary>
		/// x*A + y*B + z*C + D 
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		public double GetFValue(Point3D pt) {
			Vector v1 = zAxis;
            Point3D orePnt = origine;
			// Because zAxis has unit length, this is the signed distance, positive on the side
			// zAxis points to. Example: XY plane at the origin gives 5 for (0,0,5) and -5 for
			// (0,0,-5).
			return v1.x*(pt.x - orePnt.x) + v1.y*(pt.y - orePnt.y) + v1.z*(pt.z - orePnt.z);
		}

		/// <summary>
		/// 입력된 Segment 의 끝점과 평면사이의 관계를 판단한다.
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <returns></returns>
		public PlaneAndSegment GetSegmentRelation(Point3D pt1, Point3D pt2) {
			double dist1 = GetFValue(pt1);
			double dist2 = GetFValue(pt2);

			// A distance exactly equal to tolerance fails both the off-plane and the on-plane test
			// and ends up as Contact. Equal signs mean both ends lie on one side; opposite signs
			// mean the segment crosses the plane.
			if(Math.Abs(dist1) > tolerance && Math.Abs(dist2) > tolerance) {
				if(dist1*dist2 > 0) {
					return PlaneAndSegment.NoRelation;
				}
				else {
					return PlaneAndSegment.InterSect;
				}
			}
			else if(Math.Abs(dist1) < tolerance && Math.Abs(dist2) < tolerance) {
				return PlaneAndSegment.Contain;
			}
			else {
				return PlaneAndSegment.Contact;
			}
		}
		/// <summary>
		/// 평면과 선과 의 관계를 판단한다.
		/// </summary>
		/// <param name="pt"></param>
		/// <param name="vector"></param>
		/// <returns></returns>
		public PlaneAndLine GetLineRelation(Point3D pt, Vector vector) {
			return GetLineRelation(pt, pt + vector);
		}
		public PlaneAndLine GetLineRelation(Vector vector, Point3D pt) {
			return GetLineRelation(pt-vector, pt);
		}
		public PlaneAndLine GetLineRelation(Point3D pt1, Point3D pt2) {
			Vector v1 = new Vector(pt1, pt2);
			// v1 is not normalized, so the tolerance scales with segment length. For a segment of
			// length 1000, the dot product must stay under 0.001, a cosine under 1e-6.
			if(Math.Abs(zAxis*v1) < tolerance) {
				if(Math.Abs(GetFValue(pt1)) < tolerance) {
					return PlaneAndLine.Contain;
				}
				else {
					return PlaneAndLine.Parallel;
				}
			}
			else if(zAxis.Normalize == v1.Normalize || zAxis.Normalize == -v1.Normalize) {
				return PlaneAndLine.Perpendicular;
			}
			else {
				return PlaneAndLine.NoRelation;
			}
		}

		/// <summary>
		/// pt 에서 나오는 zAxis 벡터와 현재 평면이 만나는 교차점
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		public Point3D GetIntersectPoint(Point3D pt) {
			return GetIntersectPoint(pt, zAxis);
		}

		public Point3D GetIntersectPoint(Point3D pt1, Vector vector) {
			return GetIntersectPoint(pt1, pt1 + vector);
		}

		/// <summary>
		/// pt1 에서 pt2 방향벡터를 가진 선에 대하여 현재 Plane3D 과 만나는 교차점 반환
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <returns></returns>		
		public Point3D GetIntersectPoint(Point3D pt1, Point3D pt2) {
			Vector v1 = new Vector(pt1, pt2);
			Vector v2 = new Vector(this.origine, pt1);
			
			// t is the parameter along pt1→pt2 where the line meets the plane. Example: XY plane
			// at the origin, pt1 (0,0,5), pt2 (0,0,3): v1 is (0,0,-2) and t = -5/-2 = 2.5, giving
			// (0,0,0). A line parallel to the plane makes the denominator 0, and the coordinates
			// come out infinite or NaN.
			double dDist = -(this.zAxis*v2) / (this.zAxis*v1);
			
			// The result carries pt1's bulge.
			Point3D IntPoint = new Point3D(pt1.x + dDist*v1.x, pt1.y + dDist*v1.y, pt1.z + dDist*v1.z, pt1.Bulge);

			return IntPoint;
		}

        /// <summary>
        /// polyline 을 평면에 좌표변환 할 시, 그 교차점
        /// </summary>
        /// <param name="polyline"></param>
        /// <returns></returns>
        public Polyline3D GetIntersectPolyline(Polyline3D polyline) {
            return GetIntersectPolyline(polyline, this.Direction);
        }
        public Polyline3D GetIntersectPolyline(Polyline3D polyline, Vector vector) {
            // Unlike GetProjectedPolyline, the vertices stay in world coordinates.
            Polyline3D resultPolyline = new Polyline3D(polyline.Plane);
            for(int i=0 ; i<polyline.VertexCount ; i++) {
                Point3D pt1 = GetIntersectPoint(polyline.GetPoint(i), vector);
                resultPolyline.AddVertex(pt1, polyline.GetBulge(i));
            }
            return resultPolyline;            
        }

		/// <summary>
		/// 글로벌 좌표계의 3차원 점을 2차원 좌표로 변환
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		public Point3D GetCoord(Point3D pt) {
			Vector distV = new Vector(origine, pt);
			
			// Local coordinates are dot products with the unit axes, so z is the signed distance
			// from the plane. Example: origin (10,0,0), world-aligned axes and pt (12,3,4) give
			// (2,3,4).
			double x = xAxis.x*distV.x + xAxis.y*distV.y + xAxis.z*distV.z;
			double y = yAxis.x*distV.x + yAxis.y*distV.y + yAxis.z*distV.z;
			double z = zAxis.x*distV.x + zAxis.y*distV.y + zAxis.z*distV.z;

			return new Point3D(x, y, z, pt.Bulge);
        }
		public Point3D[] GetCoord(Point3D[] pts) {
			Point3D[] points = new Point3D[pts.Length];
			for(int i=0; i<pts.Length; i++) {
				points[i] = GetCoord(pts[i]);
			}
			return points;
		}
		public Point3DList GetCoord(Point3DList pts) {
			Point3DList points = new Point3DList();
			for(int i=0; i<pts.Count; i++) {
				points.Add(GetCoord(pts[i]), true);
			}
			return points;
		}

        /// <summary>
        /// 변환된 좌표계(평면좌표계)를 글로벌 좌표계로 변환
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public Point3D GetCoordInGlobal(Point3D pt) {
            // GetCoord of the world origin is the world origin in plane coordinates. Subtracting
            // it and applying the transposed axes undoes GetCoord. Example: with origin (10,0,0)
            // and world-aligned axes, GetCoord(0,0,0) is (-10,0,0), so plane point (2,3,4) gives
            // distV (12,3,4) and the global point (12,3,4). This depends on the axes being
            // orthonormal, as SetAxes builds them.
            Vector distV = new Vector(this.GetCoord(new Point3D(0,0,0)), pt);

            double x = xAxis.x*distV.x + yAxis.x*distV.y + zAxis.x*distV.z;
            double y = xAxis.y*distV.x + yAxis.y*distV.y + zAxis.y*distV.z;
            double z = xAxis.z*distV.x + yAxis.z*distV.y + zAxis.z*distV.z;

            return new Point3D(x, y, z, pt.Bulge);
        }
        public Point3D[] GetCoordInGlobal(Point3D[] pts) {
            Point3D[] points = new Point3D[pts.Length];
            for(int i=0 ; i<pts.Length ; i++) {
                points[i] = GetCoordInGlobal(pts[i]);
            }
            return points;
        }
        public Point3DList GetCoordInGlobal(Point3DList pts) {
            Point3DList points = new Point3DList();
            for(int i=0; i<pts.Count; i++) {
                points.Add(GetCoordInGlobal(pts[i]), true);
            }
            return points;
        }
        
        /// <summary>
        /// pt1 을 이 평면에 this.direction 의 방향으로 투영
        /// ※ Plane3D.GetCoord 실행적용
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public Point3D GetProjectedPoint(Point3D pt) {
			return GetProjectedPoint(pt, this.Direction);
        }
        /// <summary>
        /// pt1 을 vec 방향벡터로 이 평면에 투영
        /// </summary>
        /// <param name="pt"></param>
        /// <param name="projectionVector"></param>
        /// <returns></returns>
        public Point3D GetProjectedPoint(Point3D pt, Vector projectionVector) {
            Point3D resultPoint = GetIntersectPoint(pt, projectionVector);
            // The result is in plane coordinates with z near 0, not in world coordinates.
            // GetIntersectPoint gives the world point.
            return this.GetCoord(resultPoint);
        }

        public Point3DList GetProjectedPoint(Point3DList pts) {
            return GetProjectedPoint(pts, this.Direction);
        }
        public Point3DList GetProjectedPoint(Point3DList pts, Vector projectionVector) {
            if(pts == null) return null;
            int count = pts.Count;
            Point3DList points = new Point3DList();
            for(int i=0; i<count; i++) {
                points.Add(GetProjectedPoint(pts[i], projectionVector), true);
            }
            return points;
        }
        public Point3D[] GetProjectedPoint(Point3D[] pts) {
            return GetProjectedPoint(pts, this.Direction);    
        }
        public Point3D[] GetProjectedPoint(Point3D[] pts, Vector projectionVector) {
            if(pts == null) return null;
            int count = pts.Length;
            Point3D[] points = new Point3D[count];
            for(int i=0; i<count; i++) {
                points[i] = GetProjectedPoint(pts[i], projectionVector);
            }
            return points;
        }

        /// <summary>
        /// polyline 이 이 평면에 this.Direction 방향으로 투영되었을 때
        /// 투영된 polyline3D 결과 반환
        /// </summary>
        /// <param name="polyline"></param>
        /// <returns></returns>
        public Polyline3D GetProjectedPolyline(Polyline3D polyline) {
            return GetProjectedPolyline(polyline, this.Direction);
        } 
        /// <summary>
        /// polyline 이 이 평면에 projectionVector 방향으로 투영되었을 때
        /// 투영된 polyline3D 결과 반환
        /// </summary>
        /// <param name="polyline"></param>
        /// <param name="projectionVector"></param>
        /// <returns></returns>
        public Polyline3D GetProjectedPolyline(Polyline3D polyline, Vector projectionVector) {
            if(polyline == null) return null;
            
            // Vertices come out in this plane's coordinates, while the result keeps the input
            // polyline's Plane and bulges.
            Polyline3D resultPolyline = new Polyline3D(polyline.Plane);
            for(int i=0 ; i<polyline.VertexCount ; i++) {
                Point3D pt1 = GetProjectedPoint(polyline.GetPoint(i), projectionVector);
                resultPolyline.AddVertex(pt1, polyline.GetBulge(i));
            }
            return resultPolyline;            
        }

		/// <summary>
		/// 평면의 x, y, z 축과 일치되도록 일반화 한다. 
		/// </summary>
		/// <param name="plane"></param>
		/// <returns></returns>
		public static Plane3D GetGeneralPlane(Plane3D plane) {
			if(plane == null) {
				return null;
			}
			Vector v1 = plane.ZAxis;
			// Each axis-aligned case keeps the normal and replaces xAxis and yAxis with fixed
			// world axes. Example: normal (1,0,0) gives xAxis (0,0,-1) and yAxis (0,1,0), whose
			// cross product is (1,0,0) again. Normals that match no case are cloned unchanged.
			if(Constants.Equals(v1.x, 1.0)) {
				return new Plane3D(plane.Origine, Vector.NegZAxis, Vector.PosYAxis);
			}
			Vector v2 = plane.ZAxis;
			if(Constants.Equals(v2.x, -1.0)) {
				return new Plane3D(plane.Origine, Vector.PosZAxis, Vector.PosYAxis);
			}
			Vector v3 = plane.ZAxis;
			if(Constants.Equals(v3.y, 1.0)) {
				return new Plane3D(plane.Origine, Vector.PosZAxis, Vector.PosXAxis);
			}
			Vector v4 = plane.ZAxis;
			if(Constants.Equals(v4.y, -1.0)) {
				return new Plane3D(plane.Origine, Vector.PosZAxis, Vector.NegXAxis);
			}
			Vector v5 = plane.ZAxis;
			if(Constants.Equals(v5.z, 1.0)) {
				return new Plane3D(plane.Origine, Vector.PosXAxis, Vector.PosYAxis);
			}
			if(Constants.Equals(plane.ZAxis.z, -1.0)) {
				return new Plane3D(plane.Origine, Vector.NegXAxis, Vector.PosYAxis);
			}
			else {
				return plane.Clone();
			}
		}


        /// <summary>
        /// 평면의 x, y, z 축과 일치되는 평면중 좌표축이 양의 방향과 일치되도록 일반화 한다. 
        /// </summary>
        /// <param name="plane"></param>
        /// <returns></returns>
        public static Plane3D GetGeneralPosPlane(Plane3D plane) {
            if(plane == null) {
                return null;
            }
            Vector v1 = plane.ZAxis;
            // Both signs of each axis map to one frame, so the sign of the input normal is not
            // kept. Example: (1,0,0) and (-1,0,0) both give xAxis +Z and yAxis +Y.
            if(Constants.Equals(Math.Abs(v1.x), 1.0)) {
                return new Plane3D(plane.Origine, Vector.PosZAxis, Vector.PosYAxis);
            }
            Vector v3 = plane.ZAxis;
            if(Constants.Equals(Math.Abs(v3.y), 1.0)) {
                return new Plane3D(plane.Origine, Vector.PosZAxis, Vector.PosXAxis);
            }
            if(Constants.Equals(Math.Abs(plane.ZAxis.z), 1.0)) {
                return new Plane3D(plane.Origine, Vector.PosXAxis, Vector.PosYAxis);
            }
            else {
                return plane.Clone();
            }
        }



        /// <summary>
		/// 정점의 배열을 받아서 현재 평면으로 최단거리로 근접,평행이동하는 정점을 반환한다.
		/// </summary>
		/// <param name="arg"></param>
		/// <returns></returns>
		public Point3D[] MoveOnThis(Point3D[] arg) {
			if(arg == null) {
				return null;
			}

			// 최소 거리 계산//
			double minDist = this.GetDistanceToPoint(arg[0]);

			int minIndex = 0;

			int count = arg.Length;
			for(int i=0; i<count; i++) {
				double curDist = this.GetDistanceToPoint(arg[i]);
				if(minDist > curDist) {
					minDist = curDist;
					minIndex = i;
				}
			}
			
			// 최소거리의 정점을 이 평면위에 투영한 정점 : minIntPoint //
			Point3D minIntPoint = this.GetIntersectPoint(arg[minIndex]);
			// Every point is shifted by this same offset, so the set keeps its shape and only its
			// nearest point lands on the plane.
			Point3D minPointVec = minIntPoint - arg[minIndex];

            Point3D[] points = new Point3D[count];
			for(int i=0; i<count; i++) {
				points[i] = arg[i] + minPointVec;
			}
			return points;
        }
		
		
		
		
		/// <summary>
		/// 3차원의 한점과, 이 plane 위의 한점이 최단거리로 이 평면이 이동되도록, dist 정보의 양,음을 이용해서 이동시킨다.
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public Plane3D Move(Point3D point) {

			// this.GetRelation(point) 가 음수이면, dist 정보는 음수이고
			// 이에 해당하는 방향벡터가 this.Direction 이다.
			double dist = this.GetDistanceToPoint(point);
			// dist times the sign of the signed value equals the signed distance, so the plane
			// ends up through point. A point already exactly on the plane gives sign 0 and no
			// move.
			double sign = this.GetFValue(point);
			
			dist = dist * System.Math.Sign(sign);
			
			// Move changes this plane's origin and returns the same instance. The Rotate methods
			// instead return a new plane and leave this one unchanged.
			return this.Move(dist);
		}
		
		
		public Plane3D Move(double dist) {
			Vector moveVector = this.zAxis.Normalize;
			return this.Move(moveVector, dist);
        }
		
		public Plane3D Move(Vector vector) {
			return this.Move(vector, 1);	
		}
		
		public Plane3D Move(Vector vector, double dist) {
			
			// vector is not normalized, so Move(vector) shifts by its full length. Only the origin
			// changes; the axes stay.
			this.origine += dist*vector;
			
			return this;
        }

		/// <summary>
		/// 입력된 평면을 X 축 회전에 대하여 회전시켜서 반환 ,※ radian 이 반시계방향 = 양의 값 
		/// </summary>
		/// <param name="origin"></param>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByXaxis(Point3D origin, double radian) {
            // The origin and the two unit offset points are rotated, and the plane is rebuilt from
            // them. The result is a new plane, and this one is not modified.
            Point3D pt1 = this.Origine.RotateTransformByXaxis(origin, radian);
            Point3D pt2 = (this.Origine + (this.XAxis * 1)).RotateTransformByXaxis(origin, radian);
            Point3D pt3 = (this.Origine + (this.YAxis * 1)).RotateTransformByXaxis(origin, radian);
            Plane3D pln = new Plane3D(pt1, pt2, pt3);
			return pln;
		}

		/// <summary>
		/// 입력된 평면을 Y 축 회전에 대하여 회전시켜서 반환 ,※ radian 이 반시계방향 = 양의 값
		/// </summary>
		/// <param name="origin"></param>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByYaxis(Point3D origin, double radian) {
            Point3D pt1 = this.Origine.RotateTransformByYaxis(origin, radian);
            Point3D pt2 = (this.Origine + (this.XAxis * 1)).RotateTransformByYaxis(origin, radian);
            Point3D pt3 = (this.Origine + (this.YAxis * 1)).RotateTransformByYaxis(origin, radian);
            Plane3D pln = new Plane3D(pt1, pt2, pt3);
			return pln;
		}

		/// <summary>
		/// 입력된 평면을 Z 축 회전에 대하여 회전시켜서 반환 ,※ radian 이 반시계방향 = 양의 값
		/// </summary>
		/// <param name="origin"></param>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByZaxis(Point3D origin, double radian) {
            Point3D pt1 = this.Origine.RotateTransformByZaxis(origin, radian);
            Point3D pt2 = (this.Origine + (this.XAxis * 1)).RotateTransformByZaxis(origin, radian);
            Point3D pt3 = (this.Origine + (this.YAxis * 1)).RotateTransformByZaxis(origin, radian);
            Plane3D pln = new Plane3D(pt1, pt2, pt3);
			return pln;
		}

		/// <summary>
		/// 입력된 평면을 X 축 회전에 대하여 회전시켜서 반환 ,원점을 (0,0,0) 으로 하여, ※ radian 이 반시계방향 = 양의 값 
		/// </summary>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByXaxis(double radian) {
			return this.RotateTransformByXaxis(new Point3D(0,0,0), radian);
		}

		/// <summary>
		/// 입력된 평면을 Y 축 회전에 대하여 회전시켜서 반환 ,원점을 (0,0,0) 으로 하여, ※ radian 이 반시계방향 = 양의 값 
		/// </summary>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByYaxis(double radian) {
			return this.RotateTransformByYaxis(new Point3D(0,0,0), radian);
		}

		/// <summary>
		/// 입력된 평면을 Z 축 회전에 대하여 회전시켜서 반환 ,원점을 (0,0,0) 으로 하여, ※ radian 이 반시계방향 = 양의 값 
		/// </summary>
		/// <param name="radian"></param>
		/// <returns></returns>
		public Plane3D RotateTransformByZaxis(double radian) {
			return this.RotateTransformByZaxis(new Point3D(0,0,0), radian);
		}
        




		/// <summary>
		/// 정점 배열에 대하여 평면까지의 최단거리를 구해서, 그 합을 구한다.
		/// </summary>
        /// <returns></returns>
        public double Norm(Point3DList pts) {
            double Norm= 0;
            int count = pts.Count;
            // Unsigned distances are summed, so points on opposite sides do not cancel. An empty
            // list gives 0.
            for(int i=0 ; i<count ; i++) {
                Norm += this.GetDistanceToPoint(pts[i]);
            }
            return Norm;
        }

        public double Norm(Point3D[] pts) {
            double Norm= 0;
            int count = pts.Length;
            for(int i=0 ; i<count ; i++) {
                Norm += this.GetDistanceToPoint(pts[i]);
            }
            return Norm;
        }

		/// <summary>
		/// pts, 포인트 배열중에서 가장 가까운 점
		/// </summary>
		/// <param name="pts"></param>
		/// <returns></returns>
		public Point3D GetNearestPoint(Point3D[] pts) {
			// 평면과 가장 가까운 정점 반폭높이 검토 //
			double curDist = 0;
			double minDist = 0;
			int mindex = 0;
			int count = pts.Length;
			for(int i=0; i<count; i++) {
				curDist = this.GetDistanceToPoint(pts[i]);
				if(i==0) {
					minDist = curDist;
					mindex = i;
				}

				if(minDist > curDist) {				
					minDist = curDist;
					mindex = i;
				}		
			}
			// An empty array throws here, and ties keep the first point. The result is a clone.
			return pts[mindex].Clone();
		}

		
		/// <summary>
		/// 정점배열을 입력받아서, 이 평면을 기준, Z 축 방향으로 분할되어지는 상부의 정점배열 반환
		/// ※ 이 평면에 대하여 up 정의는 평면의 Direction 의 방향성으로 보고, up 을 결정
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public Point3DList GetUpperPointList(Point3DList pntList) {
			Point3DList rPnt = new Point3DList();
			// A list with fewer than two points gives an empty result. Each segment is handled on
			// its own, so an endpoint shared by neighbouring segments is checked twice.
			for(int i=0; i<pntList.Count-1; i++) {
				switch(this.GetSegmentRelation(pntList[i], pntList[i+1])) {
						// 선 요소가 평면과 동일 선상에 있거나, 교차되지 않을 경우 up에 해당하는 Z 좌표값이 양수이면 양쪽요소를 추가한다.
					case PlaneAndSegment.Contain :
					case PlaneAndSegment.NoRelation :
						// Points within tolerance of the plane are not upper. GetLowerPointList
						// tests z < tolerance and takes them.
						if(this.GetCoord(pntList[i]).z > Plane3D.tolerance) {
							rPnt.Add(pntList[i]);
						}
						if(this.GetCoord(pntList[i+1]).z > Plane3D.tolerance) {
							rPnt.Add(pntList[i+1]);
						}
						break;
						// 선요소가 평면에 만나는 경우,
					case PlaneAndSegment.InterSect :
					case PlaneAndSegment.Contact :
                        
                        Point3D intPoint = this.GetCoord(pntList[i]);
                        // pntList[i] 좌표의 z 값이 pntList[i+1] 좌표의 z 값보다 작을 시,
                        // 과정순서대로 정점을 추가한다.
						if(intPoint.z < this.GetCoord(pntList[i+1]).z) {
							rPnt.Add(this.GetIntersectPoint(pntList[i], pntList[i+1]));
							if(this.GetCoord(pntList[i]).z > Plane3D.tolerance) {
								rPnt.Add(pntList[i], false);
							}
							if(this.GetCoord(pntList[i+1]).z > Plane3D.tolerance) {
								rPnt.Add(pntList[i+1], false);
							}
						}
						// pntList[i] 좌표의 z 값이 pntList[i+1] 좌표의 z 값보다 크거나 같을 시,
                        // 과정순서대로 정점을 추가한다.
						else {
							if(this.GetCoord(pntList[i]).z > Plane3D.tolerance) {
								rPnt.Add(pntList[i], false);
							}
							if(this.GetCoord(pntList[i+1]).z > Plane3D.tolerance) {
								rPnt.Add(pntList[i+1], false);
							}
							rPnt.Add(this.GetIntersectPoint(pntList[i], pntList[i+1]));
                        }
						break;
				}
			}
			return rPnt;
		}



		/// <summary>
		/// 정점배열을 입력받아서, 이 평면을 기준, Z 축 방향으로 분할되어지는 하부의 정점배열 반환
		/// ※ 이 평면에 대하여 up 정의는 평면의 Direction 의 방향성으로 보고, 
		/// up 에 해당되는 자리라면 포인트를 추가하지 않고, 이에 대한 좌표교차점만 추가한다.
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public Point3DList GetLowerPointList(Point3DList pntList) {
			Point3DList rPnt = new Point3DList();
			for(int i=0; i<pntList.Count-1; i++) {
				switch(this.GetSegmentRelation(pntList[i], pntList[i+1])) {
						// 선 요소가 평면과 동일 선상에 있거나, 교차되지 않을 경우 up에 해당하는 Z 좌표값이 음수이면 양쪽요소를 추가한다.
					case PlaneAndSegment.Contain :
					case PlaneAndSegment.NoRelation :
						if(this.GetCoord(pntList[i]).z < Plane3D.tolerance) {
							rPnt.Add(pntList[i]);
						}
                        
						if(this.GetCoord(pntList[i+1]).z < Plane3D.tolerance) {
							rPnt.Add(pntList[i+1]);
						}
						break;
						// 선요소가 평면에 만나는 경우,
					case PlaneAndSegment.InterSect :
					case PlaneAndSegment.Contact :
                        Point3D intPoint = this.GetCoord(pntList[i]);
                        // pntList[i] 좌표의 z 값이 pntList[i+1] 좌표의 z 값보다 작을 시,
                        // 과정순서대로 정점을 추가한다.
                        if(intPoint.z < this.GetCoord(pntList[i+1]).z) {
							if(this.GetCoord(pntList[i]).z < Plane3D.tolerance) {
								rPnt.Add(pntList[i], false);
							}
							if(this.GetCoord(pntList[i+1]).z < Plane3D.tolerance) {
								rPnt.Add(pntList[i+1], false);
							}
							rPnt.Add(this.GetIntersectPoint(pntList[i], pntList[i+1]));
						}
						// pntList[i] 좌표의 z 값이 pntList[i+1] 좌표의 z 값보다 크거나 같을 시,
                        // 과정순서대로 정점을 추가한다.
						else {
							rPnt.Add(this.GetIntersectPoint(pntList[i], pntList[i+1]));
							if(this.GetCoord(pntList[i]).z < Plane3D.tolerance) {
								rPnt.Add(pntList[i], false);
							}
							if(this.GetCoord(pntList[i+1]).z < Plane3D.tolerance) {
								rPnt.Add(pntList[i+1], false);
							}
						}
						break;
				}
			}
			return rPnt;
		}

		/// <summary>
		/// 정점배열을 입력받아서, 이 평면을 기준으로 분할되어지는 정점배열이 각각 상부 하부에 걸쳐 분할되는지 여부를 검토 반환
		/// </summary>
		/// <param name="pntList"></param>
		/// <returns></returns>
		public bool IsThroughout(Point3DList pntList) {
			Point3DList chkList = this.GetCoord(pntList);

			bool isDown = false;
			bool isUp = false;

			for(int i=0; i<chkList.Count; i++) {
				// Points within tolerance count as down. Example: local z values 0 and 5 give
				// true, so a list that only touches the plane from above still counts as crossing.
				// An empty list gives false.
				if(chkList[i].z < Plane3D.tolerance) {
					isDown = true;
				}
				if(chkList[i].z > Plane3D.tolerance) {
					isUp = true;
				}
			}
			// 이 평면상에 투영한 xy 점들의 일부 점 이라도, 하나의 평면을 통과 하고 있다면, 
			if(isDown) {
                return isUp;
			}
			return false;
		}

		/// <summary>
		/// 입력된 pt 로 부터 이 평면까지 정점들과 의 거리를 구함 - 방향 양의 거리로 고정
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public double GetDistanceToPoint(Point3D point) {
			double val1 = System.Math.Abs(zAxis.x * (point.x - origine.x) + zAxis.y * (point.y - origine.y) + zAxis.z * (point.z - origine.z));
			// zAxis has unit length after SetAxes, so this equals Math.Abs(GetFValue(point)).
			double val2 = System.Math.Sqrt(zAxis*zAxis);
			return val1 / val2;
		}

		
		/// <summary>
		/// 평면상의 교차점을 구함
		/// </summary>
		/// <param name="plane1"></param>
		/// <param name="plane2"></param>
		/// <returns></returns>		
		public Point3D GetPlaneIntersectPoint(Plane3D plane1, Plane3D plane2) {
			// 1-2. 평면들의 Z축에 대해서 평행 검토
			Vector v1 = this.zAxis.VectorProduct(plane1.ZAxis);
			// This test must run before the temporary plane is built, because two parallel normals
			// would make its SetAxes throw. Any parallel pair returns a point whose coordinates
			// are all 1/0, positive infinity, which GetPlaneIntersectPointList drops.
			if(Math.Abs(v1.AbsoluteValue) < Plane3D.tolerance || Math.Abs((plane1.ZAxis.VectorProduct(plane2.ZAxis)).AbsoluteValue) < Plane3D.tolerance ||
				Math.Abs((plane2.ZAxis.VectorProduct(this.zAxis)).AbsoluteValue) < Plane3D.tolerance) {
				// 평행일시,
				double d = 0;
				return new Point3D(1/d, 1/d, 1/d);
			}

			// 1-3. Plane1 과 Plane2 의 Z 축 방향으로 X 축방향과 Origine 과의 거리가 동일하면 2개의 평면은 평행한 평면들
			Plane3D temp = new Plane3D(this.origine, plane1.ZAxis, plane2.zAxis);
			PlaneAndLine status = temp.GetLineRelation(this.origine, this.zAxis);
			if(status == PlaneAndLine.Contain || status == PlaneAndLine.Parallel) {
				// 평행일시,
				double d = 0;
				return new Point3D(1/d, 1/d, 1/d);
			}

			// 1-4. 2 개의 평면의 교점을 구하기 위해서 x, y, z 축에 대한 각각의 평면의 방향방정식이 필요하므로,
			// 이 평면을 구성하는 평면방정식에 대한 선언및 초기화 
			double[,] planeEq = new double[3,3];
			double[] planeChk = new double[3] {0,0,0};
			for(int i=0; i<3; i++) {
				// 이 평면 (평면3) //
				planeEq[0,i] = this.GetDirectionCosine(i);		// 평면 1 에 대한 GetDirectionCosine(i) 값
				planeEq[1,i] = plane1.GetDirectionCosine(i);	// 평면 2 에 대한 GetDirectionCosine(i) 값
				planeEq[2,i] = plane2.GetDirectionCosine(i);	// 평면 3 에 대한 GetDirectionCosine(i) 값

				// 이 평면 //
				planeChk[0] = planeChk[0] + this.GetDirectionCosine(i)*this.GetOrigine(i);
				planeChk[1] = planeChk[1] + plane1.GetDirectionCosine(i)*plane1.GetOrigine(i);
				planeChk[2] = planeChk[2] + plane2.GetDirectionCosine(i)*plane2.GetOrigine(i);
			}
			
			// 1-5. LU 분해를 하여, 방정식을 구해서 반환
			double[] root1 = LUDecomposition.SolveEquation(planeEq, planeChk);
			Point3D intPoint = new Point3D(root1[0], root1[1], root1[2]);
			return intPoint;
		}

        public Point3DList GetPlaneIntersectPointList(Plane3D[] planes, bool wrap) {
            Point3DList points = new Point3DList();
            int count = planes.Length;
            // The last-to-first intersection is added ahead of the others. With wrap set, an empty
            // array throws on planes[count-1].
            if(wrap) {
                Point3D intpt0 = GetPlaneIntersectPoint(planes[count-1], planes[0]);
                // Only x is tested, since the parallel result sets all three coordinates to 1/0.
                if(!double.IsInfinity(intpt0.x) && !double.IsNaN(intpt0.x)) {
                    points.Add(intpt0, true);
                }
            }
            for(int i=0; i<count-1; i++) {
                Point3D intpt = GetPlaneIntersectPoint(planes[i], planes[i+1]);
                if(!double.IsInfinity(intpt.x) && !double.IsNaN(intpt.x)) {
                    points.Add(intpt, true);
                }
            }
            return points;
        }
        public Point3DList GetPlaneIntersectPointList(Plane3D[] planes) {
            return GetPlaneIntersectPointList(planes, false);
        }
        
        public Point3DList GetPlaneIntersectPointList(Plane3DList planes, bool wrap) {
            Plane3D[] pln = new Plane3D[planes.Count];
            for(int i=0 ; i<planes.Count ; i++) {
                pln[i] = planes[i].Clone();
            }
            return GetPlaneIntersectPointList(pln, wrap);            
        }
        public Point3DList GetPlaneIntersectPointList(Plane3DList planes) {
            return GetPlaneIntersectPointList(planes, false);
        }


		public static bool operator==(Plane3D plane1, Plane3D plane2) {
			// Casting plane2 to object makes this call bind to the (Plane3D, object) overload.
			// Without the cast it would resolve back to this operator and recurse.
			return (plane1 == (object)plane2);
		}
		public static bool operator !=(Plane3D plane1, Plane3D plane2) {
			// The object cast routes the comparison to the (Plane3D, object) overload instead of
			// back into this operator.
			return (plane1 != (object)plane2);
		}
		public static bool operator==(Plane3D plane1, object obj2) {
			if ((object)plane1 == null && obj2 == null) 
				return true;  
			// 한쪽이 null 일 경우
			if ((object)plane1 == null || obj2 == null) 
				return false;
			// 클래스 형식 불일치시
			if (!(obj2 is Plane3D)) 
				return false;
			return plane1.Equals((Plane3D)obj2);
		}
		public static bool operator !=(Plane3D plane1, object obj2) {
			return !(plane1 == obj2);
		}

		public override bool Equals(object o) {
			if (o == null) return false;
			if (!(o is Plane3D)) return false;       
			Plane3D plane = (Plane3D)o;
			// The origin test uses exact zero rather than tolerance, and it passes for any origin
			// lying on the other plane. Planes with different origins can therefore be equal.
			if(plane.GetDistanceToPoint(this.origine) == 0
				&& this.xAxis.Normalize == plane.XAxis.Normalize
				&& this.yAxis.Normalize == plane.YAxis.Normalize
				&& this.zAxis.Normalize == plane.ZAxis.Normalize ) {
				return true;
			}
			return false;
		}
		public override int GetHashCode() {
			return (this.xAxis.Normalize.ToString() + this.yAxis.Normalize.ToString() + this.zAxis.Normalize.ToString()).GetHashCode();
		}
		public override string ToString() {
			return "Origine : " + this.origine.ToString() + ", Direction Vector : " + this.zAxis.ToString() + ", xAxis : " + this.xAxis.ToString() + ", yAxis : " + this.yAxis.ToString();
		}
	}
}
