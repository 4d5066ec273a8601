using System.Collections;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Point3D의 일차원 배열. Point3D is a struct, so items are stored as copies and changed by
	/// read-modify-write.
	/// </summary>
	public class Point3DList
	{
		ArrayList arrayList; //List of Point3D..

		/// <summary>
		/// The backing list itself, so sorting it sorts this list.
		/// </summary>
		public ArrayList PointList
		{
			get { return arrayList; }
		}

		public int Count
		{
			get { return arrayList.Count; }
		}

		public Point3D this[int index]
		{
			get { return (Point3D)arrayList[index]; }
			set { arrayList[index] = value; }
		}

		public Point3D First
		{
			get { return this[0]; }
		}

		public Point3D Last
		{
			get { return this[Count - 1]; }
		}

		/// <summary>
		/// Consecutive equal points (Point3D tolerance) are kept once.
		/// </summary>
		public Point3DList RealOutline
		{
			get
			{
				Point3DList result = new Point3DList();
				for (int i = 0; i < Count; i++)
				{
					if (result.Count > 0 && result.Last.Equals(this[i]))
						continue;
					result.Add(this[i]);
				}
				return result;
			}
		}

		public Point3DList()
		{
			arrayList = new ArrayList();
		}

		public Point3DList(Point3D[] list)
		{
			arrayList = new ArrayList();
			for (int i = 0; i < list.Length; i++)
				arrayList.Add(list[i]);
		}

		public void Add(Point3D point)
		{
			this.Add(point, true);
		}

		/// <summary>
		/// With bEnforce false the point is added only when no equal point is in the list.
		/// </summary>
		public void Add(Point3D point, bool bEnforce)
		{
			if (!bEnforce && arrayList.Contains(point))
				return;
			arrayList.Add(point);
		}

		public void AddList(Point3DList addList)
		{
			if (addList == null)
				return;
			for (int i = 0; i < addList.Count; i++)
				this.Add(addList[i]);
		}

		public void Insert(int index, Point3D point)
		{
			arrayList.Insert(index, point);
		}

		public void RemoveAt(int index)
		{
			arrayList.RemoveAt(index);
		}

		public void SetBulge(int index, double bulge)
		{
			Point3D point = this[index];
			point.Bulge = bulge;
			this[index] = point;
		}

		public Point3DList Clone()
		{
			return new Point3DList(ExtractToPoint3DArray());
		}

		/// <summary>
		/// Returns a moved copy; this list is unchanged.
		/// </summary>
		public Point3DList Move(Vector vector)
		{
			Point3DList result = new Point3DList();
			for (int i = 0; i < Count; i++)
				result.Add(this[i] + vector);
			return result;
		}

		public void OffsetMe(double xdist, double ydist, double zdist)
		{
			for (int i = 0; i < Count; i++)
				this[i] = this[i].Offset(xdist, ydist, zdist);
		}

		public Point3D[] ExtractToPoint3DArray()
		{
			return (Point3D[])arrayList.ToArray(typeof(Point3D));
		}

		/// <summary>
		/// One line for each pair of consecutive points.
		/// </summary>
		public Line3DList ExtractToLine3DList()
		{
			Line3DList result = new Line3DList();
			for (int i = 1; i < Count; i++)
				result.Add(new Line3D(this[i - 1], this[i]));
			return result;
		}
	}
}
