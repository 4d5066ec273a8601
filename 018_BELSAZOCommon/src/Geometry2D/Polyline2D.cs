using System;
using System.Collections;
using System.IO;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Types;

namespace BELSAZO.Common.Geometry2D
{
	/// <summary>
	/// 2D twin of Polyline3D. The bulge of vertex i describes the segment from vertex i-1 to
	/// vertex i (as Arc2D's bulge: signed height of the arc over its chord); on a closed polyline
	/// vertex 0's bulge describes the closing segment. Indices wrap modulo VertexCount, so i+n
	/// and -1 are valid.
	/// </summary>
	public class Polyline2D
	{
		private struct Vertex2D
		{
			public Point2D point;
			public double bulge;
			public int attrib;

			public Vertex2D(Point2D point, double bulge, int attrib)
			{
				this.point = point;
				this.bulge = bulge;
				this.attrib = attrib;
			}
		}

		ArrayList vertexList;
		bool isClosed;

		public int VertexCount
		{
			get { return vertexList.Count; }
		} //property VertexCount

		/// <summary>
		/// Number of segments: VertexCount-1 when open, VertexCount when closed.
		/// </summary>
		public int ObjCount
		{
			get
			{
				if (VertexCount == 0)
					return 0;
				return isClosed ? VertexCount : VertexCount - 1;
			}
		} //property ObjCount

		public bool IsClosed
		{
			get { return isClosed; }
		} //property IsClosed

		public Rect2D BoundRect
		{
			get { return GeometryEngine2D.GetBoundRec(this); }
		} //property BoundRect

		public Polyline2D()
		{
			vertexList = new ArrayList();
			isClosed = false;
		} //constructor Polyline2D

		public Polyline2D(Polyline2D pline)
		{
			vertexList = new ArrayList(pline.vertexList);
			isClosed = pline.isClosed;
		} //constructor Polyline2D

		public void AddVertex(Point2D point)
		{
			AddVertex(point, 0.0, 0);
		} //method AddVertex

		public void AddVertex(Point2D point, double bulge)
		{
			AddVertex(point, bulge, 0);
		} //method AddVertex

		public void AddVertex(Point2D point, double bulge, int attrib)
		{
			vertexList.Add(new Vertex2D(point, bulge, attrib));
		} //method AddVertex

		public void RemoveAll()
		{
			vertexList.Clear();
			isClosed = false;
		} //method RemoveAll

		/// <summary>
		/// Marks the polyline closed; vertex 0's bulge becomes the closing segment's bulge.
		/// </summary>
		public void Close()
		{
			isClosed = true;
		} //method Close

		/// <summary>
		/// A polyline that ends where it starts loses its repeated last vertex and is closed, the
		/// last segment's bulge going to vertex 0. Any other polyline is left as it is.
		/// </summary>
		public void SetClose()
		{
			if (isClosed || VertexCount < 3 || !GetPoint(0).Equals(GetPoint(VertexCount - 1)))
				return;
			Vertex2D first = (Vertex2D)vertexList[0];
			first.bulge = GetBulge(VertexCount - 1);
			vertexList[0] = first;
			vertexList.RemoveAt(VertexCount - 1);
			isClosed = true;
		} //method SetClose

		private int GetLoopIndex(int index)
		{
			int count = VertexCount;
			if (count == 0)
				throw new Exception("Error : Polyline has no vertex.");
			index %= count;
			return index < 0 ? index + count : index;
		} //method GetLoopIndex

		private Vertex2D GetVertex(int index)
		{
			return (Vertex2D)vertexList[GetLoopIndex(index)];
		} //method GetVertex

		public Point2D GetPoint(int index)
		{
			return GetVertex(index).point;
		} //method GetPoint

		public double GetBulge(int index)
		{
			return GetVertex(index).bulge;
		} //method GetBulge

		public int GetAttrib(int index)
		{
			return GetVertex(index).attrib;
		} //method GetAttrib

		/// <summary>
		/// True when the segment ending at vertex index is straight.
		/// </summary>
		public bool IsLine(int index)
		{
			return Constants.Equals(GetBulge(index), 0.0);
		} //method IsLine

		/// <summary>
		/// The arc from vertex index-1 to vertex index.
		/// </summary>
		public Arc2D GetArc(int index)
		{
			if (IsLine(index))
				throw new Exception("Error : The segment is a line.");
			return new Arc2D(GetPoint(index - 1), GetPoint(index), GetBulge(index));
		} //method GetArc

		public double GetLength()
		{
			double total = 0;
			for (int i = 1; i <= ObjCount; i++)
			{
				if (IsLine(i))
					total += GetPoint(i - 1).Distance(GetPoint(i));
				else
					total += GetArc(i).Length;
			}
			return total;
		} //method GetLength

		/// <summary>
		/// Copy whose vertex runs the other way; each segment keeps its shape.
		/// </summary>
		private Polyline2D GetReversed()
		{
			Polyline2D result = new Polyline2D();
			int n = VertexCount;
			for (int k = 0; k < n; k++)
			{
				// Reversed segment k-1 -> k is the old segment n-k-1 -> n-k, run backwards.
				double bulge = (k == 0 && !isClosed) ? 0.0 : -GetBulge(n - k);
				result.AddVertex(GetPoint(n - 1 - k), bulge, GetAttrib(n - 1 - k));
			}
			result.isClosed = isClosed;
			return result;
		} //method GetReversed

		/// <summary>
		/// Joins an open polyline that touches one of this polyline's ends with one of its own
		/// ends, reversing it where needed. Returns false (and changes nothing) otherwise.
		/// </summary>
		public bool AddPLine(Polyline2D pline)
		{
			if (isClosed || pline.isClosed || VertexCount == 0 || pline.VertexCount == 0)
				return false;

			Polyline2D head, tail;
			Point2D first = GetPoint(0), last = GetPoint(VertexCount - 1);
			if (last.Equals(pline.GetPoint(0)))
			{
				head = this; tail = pline;
			}
			else if (last.Equals(pline.GetPoint(pline.VertexCount - 1)))
			{
				head = this; tail = pline.GetReversed();
			}
			else if (first.Equals(pline.GetPoint(pline.VertexCount - 1)))
			{
				head = pline; tail = this;
			}
			else if (first.Equals(pline.GetPoint(0)))
			{
				head = pline.GetReversed(); tail = this;
			}
			else
			{
				return false;
			}

			ArrayList joined = new ArrayList(head.vertexList);
			for (int i = 1; i < tail.VertexCount; i++)
				joined.Add(tail.vertexList[i]);
			vertexList = joined;
			return true;
		} //method AddPLine

		/// <summary>
		/// Straight-segment offset by width (positive to the left of the running direction):
		/// each vertex moves to the crossing of its two offset neighbour segments. Bulges and
		/// attribs are copied.
		/// </summary>
		public Polyline2D GetOffsetPLine(double width)
		{
			Polyline2D result = new Polyline2D();
			int n = VertexCount;
			for (int i = 0; i < n; i++)
			{
				bool hasPrev = isClosed || i > 0;
				bool hasNext = isClosed || i < n - 1;
				Point2D pt = GetPoint(i);
				Point2D newPt = pt;
				if (hasPrev && hasNext)
				{
					Line2D line1 = new Line2D(GetPoint(i - 1), pt).GetOffset(width);
					Line2D line2 = new Line2D(pt, GetPoint(i + 1)).GetOffset(width);
					if (GeometryEngine2D.CrossLineLine(line1, line2, out newPt) == 0)
						newPt = pt + line1.GetDir.RotateL90 * width;
				}
				else if (hasPrev)
				{
					newPt = pt + new Line2D(GetPoint(i - 1), pt).GetDir.RotateL90 * width;
				}
				else if (hasNext)
				{
					newPt = pt + new Line2D(pt, GetPoint(i + 1)).GetDir.RotateL90 * width;
				}
				result.AddVertex(newPt, GetBulge(i), GetAttrib(i));
			}
			result.isClosed = isClosed;
			return result;
		} //method GetOffsetPLine

		public Polyline3D GetPolyline3D(Plane3D plane)
		{
			return new Polyline3D(plane, this);
		} //method GetPolyline3D

		/// <summary>
		/// The vertices with each arc replaced by points along it (16 steps per arc).
		/// </summary>
		private Point2D_List GetOutlinePoints()
		{
			Point2D_List pts = new Point2D_List();
			if (VertexCount == 0)
				return pts;
			pts.Add(GetPoint(0));
			for (int i = 1; i <= ObjCount; i++)
			{
				if (!IsLine(i))
				{
					Polyline2D arcPoly = GetArc(i).ToPoly(17);
					// ToPoly runs from the arc's start, which may be either end of the segment.
					bool forward = arcPoly.GetPoint(0).Equals(GetPoint(i - 1));
					for (int j = 1; j < arcPoly.VertexCount - 1; j++)
						pts.Add(arcPoly.GetPoint(forward ? j : arcPoly.VertexCount - 1 - j));
				}
				if (!(isClosed && i == VertexCount))
					pts.Add(GetPoint(i));
			}
			return pts;
		} //method GetOutlinePoints

		private bool IsOnBoundary(Point2D point, double tol)
		{
			for (int i = 1; i <= ObjCount; i++)
			{
				if (IsLine(i))
				{
					if (GeometryEngine2D.IsOnSeg(point, GetPoint(i - 1), GetPoint(i), tol))
						return true;
				}
				else if (GeometryEngine2D.IsOnTrueArc(point, GetArc(i), tol))
				{
					return true;
				}
			}
			return false;
		} //method IsOnBoundary

		/// <summary>
		/// -1 inside, 1 outside, 0 on the boundary (tolerance 0.01, as Point2D).
		/// </summary>
		public int IsInsidePolygon(Point2D point)
		{
			if (IsOnBoundary(point, 0.01))
				return 0;
			Point2D_List pts = GetOutlinePoints();
			double[] xs = new double[pts.Count];
			double[] ys = new double[pts.Count];
			for (int i = 0; i < pts.Count; i++)
			{
				xs[i] = pts[i].x;
				ys[i] = pts[i].y;
			}
			// Math2D counts 1 inside and -1 outside.
			return -Math2D.IsPointInPoly(point.x, point.y, pts.Count, xs, ys);
		} //method IsInsidePolygon

		/// <summary>
		/// -1 when the point is left of the polyline's running direction, 1 right, 0 on it. The
		/// side is read from the nearest segment; where the nearest point is a vertex, from the
		/// one of its two segments whose line lies farther from the point.
		/// </summary>
		public int IsLeftPolyline(Point2D point)
		{
			if (IsOnBoundary(point, 0.01))
				return 0;
			Point2D_List pts = GetOutlinePoints();
			if (isClosed && pts.Count > 0)
				pts.Add(pts[0]);
			double bestDist = double.MaxValue, bestSide = 0;
			for (int i = 1; i < pts.Count; i++)
			{
				Point2D a = pts[i - 1], b = pts[i];
				Vector2D ab = b - a;
				double len2 = ab * ab;
				if (len2 < 1e-24)
					continue;
				double t = Math.Max(0.0, Math.Min(1.0, ((point - a) * ab) / len2));
				double dist = point.Distance(a + ab * t);
				double side = (ab ^ (point - a)) / Math.Sqrt(len2);
				if (dist < bestDist - 1e-12 || (dist < bestDist + 1e-12 && Math.Abs(side) > Math.Abs(bestSide)))
				{
					bestDist = Math.Min(dist, bestDist);
					bestSide = side;
				}
			}
			if (bestSide == 0)
				return 0;
			return bestSide > 0 ? -1 : 1;
		} //method IsLeftPolyline

		/// <summary>
		/// Same vertex count, and each point and bulge within tol of the other's at the same index.
		/// </summary>
		public bool SimilarWith(Polyline2D pline, double tol)
		{
			if (pline == null || pline.VertexCount != VertexCount)
				return false;
			for (int i = 0; i < VertexCount; i++)
			{
				if (!GetPoint(i).Equals(pline.GetPoint(i), tol))
					return false;
				if (Math.Abs(GetBulge(i) - pline.GetBulge(i)) > tol)
					return false;
			}
			return true;
		} //method SimilarWith

		//===============================================================================
		//  Ear clipping of the straight-edged outline (bulges ignored).
		//===============================================================================
		private double SignedArea()
		{
			double area = 0;
			for (int i = 0; i < VertexCount; i++)
				area += GetPoint(i).ToVector ^ GetPoint(i + 1).ToVector;
			return area / 2;
		} //method SignedArea

		private static double Turn(Point2D a, Point2D b, Point2D c)
		{
			return (b - a) ^ (c - b);
		} //method Turn

		/// <summary>
		/// True when p lies in the convex polygon corners (given in the turning sense sign),
		/// boundary included.
		/// </summary>
		private static bool InConvex(Point2D p, Point2D[] corners, double sign, double eps)
		{
			for (int i = 0; i < corners.Length; i++)
			{
				Point2D a = corners[i], b = corners[(i + 1) % corners.Length];
				if (((b - a) ^ (p - a)) * sign < -eps)
					return false;
			}
			return true;
		} //method InConvex

		/// <summary>
		/// True when the polygon piece cut by the corners idx (indices into ring) is convex in the
		/// polygon's turning sense and holds no other ring vertex.
		/// </summary>
		private bool IsFreePiece(ArrayList ring, int[] idx, double sign, double eps)
		{
			int m = idx.Length;
			Point2D[] corners = new Point2D[m];
			for (int k = 0; k < m; k++)
				corners[k] = GetPoint((int)ring[idx[k]]);
			for (int k = 0; k < m; k++)
			{
				if (Turn(corners[(k + m - 1) % m], corners[k], corners[(k + 1) % m]) * sign <= eps)
					return false;
			}
			for (int j = 0; j < ring.Count; j++)
			{
				if (Array.IndexOf(idx, j) >= 0)
					continue;
				Point2D p = GetPoint((int)ring[j]);
				bool isCorner = false;
				foreach (Point2D c in corners)
					isCorner |= p.Equals(c, 1e-9);
				if (!isCorner && InConvex(p, corners, sign, eps))
					return false;
			}
			return true;
		} //method IsFreePiece

		/// <summary>
		/// True when two edges that share no vertex cross each other.
		/// </summary>
		private bool CrossesItself()
		{
			int n = VertexCount;
			for (int i = 0; i < n; i++)
			{
				Point2D a = GetPoint(i), b = GetPoint(i + 1);
				for (int j = i + 2; j < n; j++)
				{
					if (i == 0 && j == n - 1)
						continue;
					Point2D c = GetPoint(j), d = GetPoint(j + 1);
					if (((b - a) ^ (c - a)) * ((b - a) ^ (d - a)) < 0 && ((d - c) ^ (a - c)) * ((d - c) ^ (b - c)) < 0)
						return true;
				}
			}
			return false;
		} //method CrossesItself

		private Polyline2D MakePiece(ArrayList ring, int[] idx)
		{
			Polyline2D piece = new Polyline2D();
			foreach (int k in idx)
			{
				int v = (int)ring[k];
				piece.AddVertex(GetPoint(v), 0.0, GetAttrib(v));
			}
			piece.Close();
			return piece;
		} //method MakePiece

		/// <summary>
		/// Cuts pieces of maxCorners (4 or 3) corners, falling back to triangles and then to
		/// straight (zero-area) corners. False when the outline cannot be cut (e.g. it crosses
		/// itself).
		/// </summary>
		private bool Split(int maxCorners, out ArrayList pieces)
		{
			pieces = new ArrayList();
			if (VertexCount < 3)
				return false;

			double area = SignedArea();
			Rect2D rect = BoundRect;
			double size = Math.Max(rect.Width, rect.Height);
			double eps = 1e-10 * size * size;
			if (Math.Abs(area) <= eps)
				return false;
			double sign = Math.Sign(area);
			if (CrossesItself())
				return false;

			ArrayList ring = new ArrayList();
			for (int i = 0; i < VertexCount; i++)
				ring.Add(i);

			while (ring.Count > 3)
			{
				int n = ring.Count;
				if (n == maxCorners && IsFreePiece(ring, new int[] { 0, 1, 2, 3 }, sign, eps))
					break;
				bool cut = false;
				for (int corners = Math.Min(maxCorners, n - 1); corners >= 3 && !cut; corners--)
				{
					for (int i = 0; i < n && !cut; i++)
					{
						int[] idx = new int[corners];
						for (int k = 0; k < corners; k++)
							idx[k] = (i + k) % n;
						if (!IsFreePiece(ring, idx, sign, eps))
							continue;
						pieces.Add(MakePiece(ring, idx));
						// The inner corners leave the ring, highest position first.
						int[] inner = new int[corners - 2];
						for (int k = 1; k < corners - 1; k++)
							inner[k - 1] = idx[k];
						Array.Sort(inner);
						for (int k = inner.Length - 1; k >= 0; k--)
							ring.RemoveAt(inner[k]);
						cut = true;
					}
				}
				if (cut)
					continue;

				// A vertex on the straight line between its neighbours goes with a flat triangle.
				for (int i = 0; i < n && !cut; i++)
				{
					int[] idx = { (i + n - 1) % n, i, (i + 1) % n };
					Point2D a = GetPoint((int)ring[idx[0]]), b = GetPoint((int)ring[idx[1]]), c = GetPoint((int)ring[idx[2]]);
					if (Math.Abs(Turn(a, b, c)) <= eps && (b - a) * (c - b) >= 0)
					{
						pieces.Add(MakePiece(ring, idx));
						ring.RemoveAt(i);
						cut = true;
					}
				}
				if (!cut)
				{
					pieces.Clear();
					return false;
				}
			}
			int[] rest = new int[ring.Count];
			for (int k = 0; k < rest.Length; k++)
				rest[k] = k;
			pieces.Add(MakePiece(ring, rest));
			return true;
		} //method Split

		/// <summary>
		/// Splits the outline into triangles (closed, 3 vertices each) that keep the vertices'
		/// attribs. False when the outline cannot be cut.
		/// </summary>
		public bool Triangulate(out ArrayList triangles)
		{
			return Split(3, out triangles);
		} //method Triangulate

		/// <summary>
		/// Splits a polygon of five or more vertices into quadrangles, with triangles where no
		/// quadrangle fits. A smaller polygon is returned as it is.
		/// </summary>
		public bool Quadrangle(ref ArrayList pieces)
		{
			if (VertexCount < 5)
			{
				pieces = new ArrayList();
				pieces.Add(this);
				return true;
			}
			return Split(4, out pieces);
		} //method Quadrangle

		/// <summary>
		/// Layout: Int32 vertex count, then per vertex Point2D, double bulge, Int32 attrib, then
		/// bool closed.
		/// </summary>
		public static Polyline2D Read(BinaryReader myBinaryReader)
		{
			Polyline2D pline = new Polyline2D();
			int count = myBinaryReader.ReadInt32();
			for (int i = 0; i < count; i++)
			{
				Point2D point = Point2D.Read(myBinaryReader);
				double bulge = myBinaryReader.ReadDouble();
				pline.AddVertex(point, bulge, myBinaryReader.ReadInt32());
			}
			pline.isClosed = myBinaryReader.ReadBoolean();
			return pline;
		} //method Read

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(VertexCount);
			foreach (Vertex2D vertex in vertexList)
			{
				vertex.point.Write(myBinaryWriter);
				myBinaryWriter.Write(vertex.bulge);
				myBinaryWriter.Write(vertex.attrib);
			}
			myBinaryWriter.Write(isClosed);
		} //method Write
	}
}
