using System;
using System.Collections;
using BELSAZO.Common.Geometry2D;
using BELSAZO.Common.Types;
using System.Collections.Generic;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Polyline whose vertices are stored in 3D but whose arc bulges are worked out in 2D on the
	/// work plane. The bulge of vertex i describes the segment from vertex i-1 to vertex i. On a
	/// closed polyline, vertex 0's bulge describes the closing segment from the last vertex back to
	/// the first.
	/// </summary>
	public class Polyline3D : Geometry
	{
        // Private Member Variables ====================================================================
        //  struct Vertex3D { Point3D point, double bulge, int attrib }
        ArrayList vertexList;
        bool isClosed;

        // Public Properties ====================================================================
        //  int  VertexCount                                                                     pline에 포함된 점의 개수 리턴
        //  int  LastIndex                                                                       Vertex 개수-1 의 값을 리턴
        //  bool IsClosed                                                                        pline이 닫혀있는지의 여부 리턴
        //  Point3DList Outline                                                                  pline에 포함된 모든 점리스트를 리턴
        //  Point3DList OnlyLines                                                                pline의 모든 line에 포함된 Point의 리스트를 리턴
        //  Point3DList ToPoint3DList                                                            pline에 포함된 모든 Point와 Bulge를 리턴 
        //  Polyline2D  ToPolyline2D                                                             Polyline3D를 Polyline2D로 변환해서 리턴
        //  Point3D     GetPoint( int index )                                                    정해진 index의 Vertex Point 리턴
        //  double      GetBulge( int index )                                                    정해진 index의 Vertex Bulge 리턴
        //  double      GetRadius( int index )                                                   index의 Vertex 바로 앞에 Arc가 있다고 생각했을때, 그 반지름
        //  int         GetAttrib( int index )                                                   정해진 index의 Vertex Attrib 리턴
        //  bool        IsLine(int index)                                                        index의 Vertex 바로 앞 구간이 line인지의 여부
        //  bool        IsArc(int index)                                                         index의 Vertex 바로 앞 구간이 Arc인지의 여부
        //  Arc3D       GetArc(int index)                                                        index의 Vertex 바로 앞 구간이 Arc로 포함되어 있을 때,
        //                                                                                       그 Arc 구간의 Arc3D형태의 값
        // Public Methods ========================================================================
        // Polyline3D  Clone()                                                                   Clones itself.
        // void        AddVertex( Point3D point), ...                                            Polyline의 끝에 Vertex를 추가
        // void        InsertVertex(int index, Point3D point)                                    index 번째에 Vertex를 Point로 Insert
        // void        RemoveVertex(int index)                                                   index 번째 Vertex를 Remove
        // void        RemoveAll()                                                               Vertex모두를 Remove        
        // void        Close(), Close(double bulge), Close(double radius, bool inside)           마지막 Vertex와 첫번째 Vertex를 bulge나 radius로 연결
        // void        SetPoint(int index, Point3D point)                                       index Vertex의 Point 재설정
        // void        SetRadius(int index, double radius, bool inside)                         index Vertex 바로 앞의 Arc의 Radius 재설정
        // void        SetBulge(int index, double bulge)                                        index Vertex 바로 앞의 Arc의 Bulge 재설정
        // void        SetAttrib(int index, int attrib)                                         index Vertex의 Attrib 재설정
        // double      GetLength()                                                              pline의 길이를 리턴
        // Line3DList  ExtractToLine3DList()                                                    모든 구간의 선의 리스트를 리턴
        // Line3DList  ExtractToLine3DListExceptArc()                                           Arc를 제외한 모든 구간의 선을 리스트를 리턴
        // void        Scale(double scale)                                                      Polyline3D길이, Vertex의 위치, bulge값을 scale비율만큼 Scale
        // List<Polyline3D>  Quadrangle()                                                       사각형 이상의 polyline을 사각형으로 분리함을 시도하여 분리된 Polyline list를 리턴
        // Polyline3D  GetOffsetPLine(double width)                                             현재 pline에서 width만큼 떨어진 새로운 Polyline을 계산해서 리턴
     
        private struct Vertex3D
        {
            public Point3D point;
            public double bulge;
            public int attrib;

            public Vertex3D(Point3D point, double bulge, int attrib)
            {
                this.point = point;
                this.bulge = bulge;
                this.attrib = attrib;
            }
        }
		
		public int VertexCount
		{
			get
			{
				return vertexList.Count;
			}
		} //property VertexCount
		
		public int LastIndex
		{
			get
			{
				return VertexCount - 1;
			}
		} //property LastIndex
		
		public bool IsClosed
		{
			get
			{
				return isClosed;
			}
		} //property IsClosed
		
		//===============================================================================
		// 주어진 값에 Polyline에 Vertex 또는 세그먼트 정보를 추가하는 함수
		// input 
		// - Point3D point  : vertex
		// - Point3D,double : point인 Vertex에  bulge의 세그먼트 정보를 추가
		// - Point3D,double radius,bool inside : Point Vertext에 로컬좌표계의 양의 x축(+좌표계)중심으로 radius의 곡선 정보를 추가
		//===============================================================================         
		public void AddVertex(Point3D point)
		{
			AddVertex(point, 0.0, 0);
		} //method AddVertex

		/// <summary>
		/// For each segment, the end point of a line is added, or the arc is sampled with
		/// GetOutline(1.0). A closed polyline repeats vertex 0 at the end, because index
		/// VertexCount wraps to 0. Throws if the polyline is empty.
		/// </summary>
		public override Point3DList Outline
		{
			get
			{
				Point3DList resultList = new Point3DList();
				
				resultList.Add(GetPoint(0).Clone());
				
				for (int i = 1; i <= VertexCount; i++)
				{
					if (!isClosed && i == VertexCount) break;
					
					if (IsLine(i))
					{
						resultList.Add(GetPoint(i).Clone());
					}
					else
					{
						resultList.AddList(GetArc(i).GetOutline(1.0));
					}
				}
				
				return resultList;
			}
		} //property Outline
		
		/// <summary>
		/// Arc segments are skipped entirely, so consecutive points may join across a removed arc.
		/// </summary>
		public Point3DList OnlyLines
		{
			get
			{
				Point3DList resultList = new Point3DList();
				
				resultList.Add(GetPoint(0).Clone());
				
				for (int i = 1; i <= VertexCount; i++)
				{
					if (!isClosed && i == VertexCount) break;
					
					if (IsLine(i))
					{
						resultList.Add(GetPoint(i).Clone());
					}
				}
				
				return resultList;
			}
		} //property OnlyLines
		
		/// <summary>
		/// Here the bulge of each point keeps the "segment before this vertex" meaning.
		/// </summary>
		public Point3DList ToPoint3DList
		{
			get
			{
				Point3DList resultList = new Point3DList();
				
				for (int i = 0; i <= VertexCount; i++)
				{
					if (!isClosed && i == VertexCount) break;
					
					resultList.Add(GetPoint(i).Clone());
					resultList.SetBulge(i, GetBulge(i));
				}
				
				return resultList;
			}
		} //property ToPoint3DList
		
		/// <summary>
		/// Projects every vertex onto the work plane. Bulges are copied unchanged because they are
		/// already defined in plane coordinates.
		/// </summary>
		public Polyline2D ToPolyline2D
		{
			get
            {
				Polyline2D result = new Polyline2D();
				
				for (int i = 0; i < VertexCount; i++)
				{
					result.AddVertex(Plane.GetProjectedPoint(GetPoint(i)).ToPoint2D, GetBulge(i));
				}
				
				if (isClosed)
				{
					result.Close();
				}
				
				return result;
			}
		} //property ToPolyline2D
		
		public Polyline3D(Plane3D plane)
		{
			if (plane != null)
			{
				Plane = plane.Clone();
			}
			else
			{
				Plane = new Plane3D();
			}   
			
			vertexList = new ArrayList();
			isClosed = false;
		} //constructor Polyline3D
		
		/// <summary>
		/// Bulges from pline2D are not carried over, so every segment becomes a straight line; only
		/// the points and attributes are kept. pline2D must not be null.
		/// </summary>
		public Polyline3D(Plane3D plane, Polyline2D pline2D)
		{
			if (plane != null)
			{
				Plane = plane.Clone();
			}
			else
			{
				Plane = new Plane3D();
			}   
			
			vertexList = new ArrayList();
			Point3D temp;
			Point3D coord;
			for (int i = 0; i < pline2D.VertexCount; i++)
			{
				temp = pline2D.GetPoint(i).ToPoint3D;
				coord = Plane.GetCoordInGlobal(temp);
				vertexList.Add(new Vertex3D(coord, 0.0, pline2D.GetAttrib(i)));
			}
			
			if (pline2D.IsClosed)
			{
				// Close() sets vertex 0's bulge to 0, so the closing segment is always a straight
				// line.
				Close();
			}
		} //constructor Polyline3D
		
		public Polyline3D(Plane3D plane , ArrayList vertexList, bool close)
		{
			if (plane != null)
			{
				Plane = plane.Clone();
			}
			else
			{
				Plane = new Plane3D();
			}
			
			// A new list holding the same elements is built, so later adds and removes do not
			// affect the caller's list. Vertex3D is a struct, so the elements are copied as
			// values. Point3D references may still be shared.
			this.vertexList = new ArrayList();
			
			for (int i = 0; i < vertexList.Count; i++)
			{
				this.vertexList.Add(vertexList[i]);
			}
			
			isClosed = close;
		} //constructor Polyline3D
		
		//===============================================================================        
		// 주어진 Polyline을 복제
		//===============================================================================        
		public Polyline3D Clone()
		{
			// Shares the Point3D objects with the original, and the plane is cloned by the
			// constructor.
			return new Polyline3D(Plane, vertexList, isClosed);
		} //method Clone()

		//===============================================================================
		// 주어진 값에 Polyline에 Vertex 또는 세그먼트 정보를 추가하는 함수
		// input 
		// - Point3D point  : vertex
		// - Point3D,double : point인 Vertex에  bulge의 세그먼트 정보를 추가
		// - Point3D,double radius,bool inside : Point Vertext에 로컬좌표계의 양의 x축(+좌표계)중심으로 radius의 곡선 정보를 추가
		//===============================================================================         
		public void AddVertex(Point3D point, double radius, bool inside)
		{
			if (VertexCount == 0)
			{
				AddVertex(point, 0.0, 0);
				return;
			}
			
			double bulge;
			 
			// The radius is turned into a bulge for the arc from the current last vertex to the
			// new point, measured in the work plane.
			bulge = GeometryEngine2D.BulgeOfArc(GetPoint(LastIndex).GetPoint2D(Plane), point.GetPoint2D(Plane), radius, inside);
			
			AddVertex(point, bulge, 0);
		} //method AddVertex

		//===============================================================================
		// 주어진 값에 Polyline에 Vertex 또는 세그먼트 정보를 추가하는 함수
		// input 
		// - Point3D point  : vertex
		// - Point3D,double : point인 Vertex에  bulge의 세그먼트 정보를 추가
		// - Point3D,double radius,bool inside : Point Vertext에 로컬좌표계의 양의 x축(+좌표계)중심으로 radius의 곡선 정보를 추가
		//===============================================================================         
		public void AddVertex(Point3D point, double bulge)
		{
			// The first vertex has no segment before it, so its bulge is forced to 0 here. Close
			// later overwrites it with the closing segment's bulge.
			if (VertexCount == 0)
			{
				AddVertex(point, 0.0, 0);
				return;
			}
			
			AddVertex(point, bulge, 0);
		} //method AddVertex

		//===============================================================================
		// 주어진 값에 Polyline에 Vertex 또는 세그먼트 정보를 추가하는 함수
		// input 
		// - Point3D point  : vertex
		// - Point3D,double : point인 Vertex에  bulge의 세그먼트 정보를 추가
		// - Point3D,double radius,bool inside : Point Vertext에 로컬좌표계의 양의 x축(+좌표계)중심으로 radius의 곡선 정보를 추가
		//===============================================================================         
		public void AddVertex(Point3D point, double bulge, int attrib)
		{
			vertexList.Add(new Vertex3D(point, bulge, attrib));
		} //method AddVertex

		//===============================================================================
		// 주어진 인덱스 번째에 point vertex를 삽입하는 함수
		// input 
		// - int index
		// - Point3D point
		//===============================================================================         
		public void InsertVertex(int index, Point3D point)
		{
			// index == VertexCount is allowed and appends. A negative index is left to ArrayList
			// to reject.
			if (index > VertexCount)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}
			
			vertexList.Insert(index, new Vertex3D(point, 0.0, 0));
		} //method InsertVertex

		//===============================================================================
		// 주어진 인덱스 번째에 point vertex를 지우는 함수
		// input 
		// - int index
		//===============================================================================         
		public void RemoveVertex(int index)
		{
			if (index >= VertexCount)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}
			
			vertexList.RemoveAt(index);
		} //method RemoveVertex
		
		//===============================================================================
		// Polyline에 Vertex 모두를 지우는 함수
		//===============================================================================
		public void RemoveAll()
		{
			vertexList.Clear();
		} //method RemoveAll()

		//===============================================================================
		//  Polyline 닫기
		//===============================================================================         
		public void Close()
		{
			Close(0.0);
		} //method Close

		//===============================================================================
		// Polyline 닫기 + 끝점 추가
		// input
		// - double radius,bool inside
		//===============================================================================        
		public void Close(double radius, bool inside)
		{
			// The radius is converted for the closing arc, which runs from the last vertex to
			// vertex 0.
			if (VertexCount < 2)
			{
				throw new Exception("Error : Vertex荐啊 呈公 利嚼聪促.");
			}
			
			double bulge;
			Point3D point = GetPoint(LastIndex);
			bulge = GeometryEngine2D.BulgeOfArc(point.GetPoint2D(Plane), GetPoint(0).GetPoint2D(Plane), radius, inside);

			Close(bulge);
		} //method Close

		//===============================================================================
		// Polyline 닫기 + 끝점 추가
		// input
		// - double bulge
		//===============================================================================        
		public void Close(double bulge)
		{
			if (VertexCount < 2)
			{
				throw new Exception("Error : Vertex荐啊 呈公 利嚼聪促.");
			}
			
			// Vertex 0's bulge describes the closing segment, because GetBulge(0) is reached as
			// index VertexCount wraps.
			SetBulge(0, bulge);
			isClosed = true;
		} //method Close

		//===============================================================================
		//  Polyline 특정 좌표에 vertex를 설정
		// input 
		// - int index : polyline 에서 설정하고자 하는 vertex 좌표 index
        // - Point3D point : 설정하고자 하는 좌표 값
		//===============================================================================
		public void SetPoint(int index, Point3D point)
		{
			if (index >= VertexCount)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}

            // Vertex3D is a struct, so it is read, changed and written back. Editing the unboxed
            // copy alone would not change the list.
            Vertex3D element;
            element = (Vertex3D)vertexList[index];
            element.point = point;
            vertexList[index] = element;           
		} //method SetPoint
		
		//===============================================================================
		//  Polyline 인덱스 정해진 것에 radius를 설정하는 
		//===============================================================================
		public void SetRadius(int index, double radius, bool inside)
		{
			double bulge;			
            // GetPoint(index - 1) wraps to the last vertex only when the polyline is closed; on an
            // open polyline, index 0 throws.
            Point3D point = GetPoint(index - 1);
			bulge = GeometryEngine2D.BulgeOfArc(point.GetPoint2D(Plane), GetPoint(index).GetPoint2D(Plane), radius, inside);
			SetBulge(index, bulge);
		} //method SetRadius
		
		//===============================================================================
		//  Polyline 인덱스 정해진 것에 bulge를 설정
		//===============================================================================
		public void SetBulge(int index, double bulge)
		{
			if (index >= VertexCount)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}
			
			Vertex3D element;
			element = (Vertex3D)vertexList[index];
			element.bulge = bulge;
			vertexList[index] = element;
		} //method SetBulge

		//===============================================================================
		//  Polyline 인덱스 정해진 것에 attrib를 설정
		//===============================================================================
		public void SetAttrib(int index, int attrib)
		{
			if (index >= VertexCount)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}
			
			Vertex3D temp = (Vertex3D)vertexList[index];
			temp.attrib = attrib;
			vertexList[index] = temp;
		} //method SetAttrib

		//===============================================================================
		//  인덱스 로보정 - 음수 인덱스였을 경우 끝방향에서의 상대 인덱스로 변경
		//===============================================================================
		private int GetLoopIndex(int index)
		{
			// On a closed polyline any index from -count up to the open-ended limit wraps.
			// Example: with count 4, index 4 becomes 0 and index -1 becomes 3. On an open polyline
			// an out-of-range index throws. An empty polyline always throws.
			int count = VertexCount;
			
			if (isClosed && count > 0)
			{
				index = (index + count) % count;
			}
			
			if (index < 0 || index >= count)
			{
				throw new Exception("Error : Index啊 裹困甫 檬苞沁嚼聪促.");
			}
			
			return index;
		} //method GetLoopIndex
		
		//===============================================================================
		//  인덱스 로부터 Point를 Return
		//===============================================================================
		public Point3D GetPoint(int index)
		{
			index = GetLoopIndex(index);
            Vertex3D element = (Vertex3D)vertexList[index];
            return element.point;
		} //method GetPoint
		
		//===============================================================================
		//  인덱스 로부터 Bulge를 Return
		//===============================================================================
		public double GetBulge(int index)
		{
			index = GetLoopIndex(index);
            Vertex3D element = (Vertex3D)vertexList[index];
            return element.bulge;
		} //method GetBulge

		//===============================================================================
		//  인덱스 로부터 Radius를 Return
		//===============================================================================
		public double GetRadius(int index)
		{
			Arc3D arc = GetArc(index);		
			return arc.Radius;
		} //method GetRadius
			
		//===============================================================================
		//  인덱스 로부터 attrib을 Return
		//===============================================================================
		public int GetAttrib(int index)
		{
			index = GetLoopIndex(index);
            Vertex3D element = (Vertex3D)vertexList[index];
            return element.attrib;
		} //method GetAttrib
		
		//===============================================================================
		//  인덱스로부터 Line의 유무
		//===============================================================================
		public bool IsLine(int index)
		{
			// Equality is judged by Constants.Equals, so a very small bulge still counts as a
			// straight line.
			return Constants.Equals(GetBulge(index), 0.0);
		} //method IsLine
		
		//===============================================================================
		//  인덱스로부터 Arc의 유무
		//===============================================================================
		public bool IsArc(int index)
		{
			return (!IsLine(index));
		} //method IsArc
		
		//===============================================================================
		//  인덱스가 지정된 폴리라인에서 인덱스로 부터 3개의 Point를 Arc3D로 Return
		//===============================================================================
		public Arc3D GetArc(int index)
		{
			if (!IsArc(index))
			{
				throw new Exception("Error : 流急备埃涝聪促.");
			}
			
            Point3D point = GetPoint(index - 1);
			Arc2D arc2 = new Arc2D(point.GetPoint2D(Plane), GetPoint(index).GetPoint2D(Plane), GetBulge(index));
			
			// The start and end points are swapped when the 2D arc reports a non-positive radius,
			// so the Arc3D is always built from its start point to its end point.
			Point3D sPnt = (arc2.Radius > 0) ? arc2.SttPoint.ToPoint3D : arc2.EndPoint.ToPoint3D;
			Point3D ePnt = (arc2.Radius > 0) ? arc2.EndPoint.ToPoint3D : arc2.SttPoint.ToPoint3D;
			
			Arc3D result = new Arc3D(Plane.GetCoordInGlobal(arc2.Center.ToPoint3D),Plane.GetCoordInGlobal(sPnt),Plane.GetCoordInGlobal(ePnt));

			return result;
		}//method GetArc
		
		//===============================================================================
		//    입력된 Polyline의 꼭지점정보를 this Pline에 Addition 
		//===============================================================================
		public void AddPLine(Polyline3D pline, bool isDelFirstPos)
		{
			// Closed polylines are never joined, and the call does nothing in that case.
			if (this.IsClosed || pline.IsClosed )
			{
				return;
			}
			
			for (int i = 0; i < pline.VertexCount; i++)
			{
				// The first incoming vertex is dropped when asked to, or when it equals this
				// polyline's last point, so the shared joint is not duplicated. Its bulge is
				// dropped with it.
				if (i == 0 && this.VertexCount > 0)
				{
					if (isDelFirstPos)
					{
						continue;
					}

					if (this.GetPoint(this.LastIndex).Equals(pline.GetPoint(0)))
					{
						continue;
					}
				}
				
				// The incoming vertex is copied with its bulge, so the joining segment keeps the
				// shape it had in its source.
				this.vertexList.Add(pline.vertexList[i]);
			}
		}//method AddPLine

		//===============================================================================
		//    Polyline 길이를 계산
		//===============================================================================        
		public double GetLength()
		{
			double total = 0;
			
			// Segments are visited by their end vertex. The open case stops one short, so the
			// closing segment, given by wrapped index 0, is counted only when the polyline is
			// closed.
			for (int i = 1; i <= VertexCount; i++)
			{
				if (!isClosed && i == VertexCount) break;
				
				if (IsLine(i))
				{
					total += (~(GetPoint(i) - GetPoint(i - 1)));
				}
				else
				{
					Arc3D arc = GetArc(i);
					// Arc length is radius times the angle in radians. Abs makes the result
					// non-negative whatever the sign of the radius. Example: r = 2 with 90 degrees
					// gives π.
					total += Math.Abs(arc.Radius * MathTool.RAD(arc.BetweenAngle));
				}
			}
			
			return total;
		} //method GetLength
		
		//===============================================================================
		//  폴리라인의 모든 Line요소 구간의 Line3D형태로 Return
		//===============================================================================
		public Line3DList ExtractToLine3DList() 
		{
			Line3DList resultList = new Line3DList();

			for( int i = 1; i <= VertexCount; i++ )
			{
				if( !isClosed && i == VertexCount ) break;

				if( IsLine( i ) )
				{
					resultList.Add( new Line3D( GetPoint( i-1 ), GetPoint( i ) ) );
				}
				else
				{	
					resultList.AddList( GetArc( i ).GetOutline( 1.0 ).ExtractToLine3DList() );
				}
			}
			
			return resultList;
		} //method ExtractToLine3DList

		//===============================================================================
		//  폴리라인의 모든 Line요소 구간의 Line3D형태로 Return
		//===============================================================================
		public Line3DList ExtractToLine3DListExceptArc() 
		{
			Line3DList resultList = new Line3DList();

			for( int i = 1; i <= VertexCount; i++ )
			{
				if( !isClosed && i == VertexCount ) break;

				if( IsLine( i ) )
				{
					resultList.Add( new Line3D( GetPoint( i-1 ), GetPoint( i ) ) );
				}
			}
			
			return resultList;
		} //method ExtractToLine3DListExceptArc
		
		//===============================================================================
		//  Polyline의 vertext의 좌표를 변환
		//===============================================================================
		public void Move(Vector move) 
		{
			for( int i = 0; i < VertexCount; i++ )
			{
				SetPoint( i, GetPoint( i ) + move );
			}
		} //method Move
		
		//===============================================================================
		//  Polyline의 vertext의 값을 변환, 좌표 값과 리드의 값을 변경 
		//===============================================================================
		public void Scale(double scale) 
		{
			for( int i = 0; i < VertexCount; i++ )
			{
				SetPoint( i, GetPoint( i ) * scale );	
				// Bulge is also multiplied by scale, which changes the arc's shape unless scale is
				// 1.
				SetBulge( i, GetBulge( i ) * scale );
			}
		} //method Scale

		//===============================================================================
		//  폴라라인이 사각형 이상의 꼭지점일 때 사각형 폴리라인으로 분리를 시도한다.
		//  또는 사각형을 삼각형으로 분리한다.
		//===============================================================================
		public List<Polyline3D> Quadrangle()
        {
            List<Polyline3D> pTempPathList = new List<Polyline3D>();
 
            // Five or more vertices are needed before splitting is tried. Smaller polylines are
            // returned as themselves, not as a copy.
            if (this.VertexCount < 5)			//사각형 이상의 폴리라인만 가능
			{
				pTempPathList.Add(this);
				return pTempPathList;	
			}  
				
            
			Polyline2D pLine2D = ToPolyline2D;
            ArrayList pArcList = new ArrayList();

            // When the 2D split fails, an empty list is returned, not the original. Arc bulges of
            // the pieces are lost, because the Polyline2D constructor drops them.
            if (pLine2D.Quadrangle(ref pArcList))
            {
                foreach (Polyline2D pTemp in pArcList)
                {
                    pTempPathList.Add(new Polyline3D(Plane, pTemp));
                }
            }

			return pTempPathList;
            
		} //method Quadrangle

		//===============================================================================
		//    폴리라인의 스크랩으로 부터 일정한 간격만큼 Offset한 새로운 폴리라인을 Return
		//===============================================================================
		public Polyline3D GetOffsetPLine(double width) 
		{
			// Offsetting is done in the work plane and the result is lifted back onto the same
			// plane.
			Polyline2D p = ToPolyline2D.GetOffsetPLine(width);
			return p.GetPolyline3D(Plane);
		} //method GetOffsetPLine
    }
}
