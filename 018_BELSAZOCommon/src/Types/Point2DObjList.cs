/*
 * Keeps an ordered list of entries, each pairing a Point2D with an arbitrary object, and gives
 * index-based access to either half. Entries are private structs boxed inside an ArrayList. Every
 * change therefore replaces a whole entry instead of editing one in place. Optimize removes
 * neighbouring near-duplicate points. SortDir reorders entries by their projection onto a
 * direction, keeping each point with its object.
 */
namespace BELSAZO.Common.Types
{
	using System;
	using System.Collections;

	using Geometry2D;

	using Util;

	/// <summary>
	/// Point2D + Object 형식의 class
	/// </summary>
	public class Point2DObjList
	{
		/// <summary>
		/// Each element is a boxed Point2DObj; nothing else is stored here.
		/// </summary>
		private ArrayList objList;

		public Point2DObjList()
		{
			objList = new ArrayList();
		}
		public Point2DObjList Clone()
		{
			// The ArrayList copy is shallow, but setters replace entries instead of changing them,
			// so later edits to one list do not show in the other; any referenced objects stay
			// shared.
			Point2DObjList newObj = (Point2DObjList)this.MemberwiseClone();

			newObj.objList = (ArrayList)this.objList.Clone();

			return newObj;
		}

		#region Variable
		public int Count
		{
			get { return this.objList.Count; }
		}
		public int LastIndex
		{
			get
			{
				return this.objList.Count - 1;
			}
		}
		public Point2D FirstPoint2D
		{
			// The First and End properties index the list directly, so on an empty list they
			// throw.
			get { return ((Point2DObj)this.objList[0]).pointValue; }
		}
		public Point2D EndPoint2D
		{
			get { return ((Point2DObj)this.objList[this.LastIndex]).pointValue; }
		}
		public object FirstObject
		{
			get { return ((Point2DObj)this.objList[0]).objectValue; }
		}
		public object EndObject
		{
			get { return ((Point2DObj)this.objList[this.LastIndex]).objectValue; }
		}
		#endregion

		private struct Point2DObj
		{
			public Point2D pointValue;
			public object objectValue;

			public Point2DObj(Point2D point, object obj)
			{
				pointValue = point;
				objectValue = obj;
			}
		}

		public void AddPoint2D(Point2D point)
		{
			this.Add(point, null);
		}

		public void AddObject(object obj)
		{
			// Entries added this way carry the point (0,0).
			this.Add(new Point2D(0, 0), obj);
		}

		public void Add(Point2D point, object obj)
		{
			objList.Add(new Point2DObj(point, obj));
		}

		public void Insert(int index, Point2D point, object obj)
		{
			objList.Insert(index, new Point2DObj(point, obj));
		}

		public void RemoveAt(int index)
		{
			objList.RemoveAt(index);
		}

		public void RemoveAll()
		{
			objList.Clear();
		}

		public void SetPoint2D(int index, Point2D point)
		{
			// The struct is unboxed into a copy, so it must be written back to the list, or the
			// change would be lost.
			Point2DObj pair = (Point2DObj)objList[index];
			pair.pointValue = point;
			objList[index] = pair;
		}

		public void SetObject(int index, object obj)
		{
			Point2DObj pair = (Point2DObj)objList[index];
			pair.objectValue = obj;
			objList[index] = pair;
		}

		public Point2D GetPoint2D(int index)
		{
			return ((Point2DObj)objList[index]).pointValue;
		}

		public object GetObject(int index)
		{
			return ((Point2DObj)objList[index]).objectValue;
		}
		public int GetObjInt(int index)
		{
			// Unboxes directly; a null or non-int object throws.
			return (int)((Point2DObj)objList[index]).objectValue;
		}

		public void Optimize(double epsilon)
		{
			// After a removal i is stepped back, so the next point is compared with the kept
			// predecessor. A run of points that all equal the first within epsilon collapses to
			// that first point.
			for (int i = 1; i < this.Count; i++)
			{
				if (this.GetPoint2D(i).Equals(this.GetPoint2D(i - 1), epsilon))
				{
					this.RemoveAt(i);
					--i;
				}
			}
		}

		public void SortDir(Vector2D dir)
		{
			// Each point's dot product with dir becomes its sort key. With dir = (1,0) and x
			// values 3, 1, 2, the order becomes 1, 2, 3.
			DoubleList projList = new DoubleList();

			foreach (Point2DObj aa in objList)
			{
				projList.Add(aa.pointValue.ToVector * dir);
			}

			//insertion sort
			{
				double value;
				Point2DObj tP;
				int j;
				for (int i = 1; i < objList.Count; i++)
				{
					value = projList[i];
					tP = (Point2DObj)objList[i];

					// Keys and entries are shifted together so they stay aligned. The strict >
					// keeps entries with equal projection in their original order.
					for (j = i; j > 0 && projList[j - 1] > value; j--)
					{
						projList[j] = projList[j - 1];
						objList[j] = (Point2DObj)objList[j - 1];
					}

					projList[j] = value;
					objList[j] = tP;
				}
			}
		}

		public Point2D_List ToPoint2DList()
		{
			// Only the points are copied; the paired objects are dropped.
			Point2D_List list = new Point2D_List();

			for (int i = 0; i < this.Count; ++i)
			{
				list.Add(this.GetPoint2D(i));
			}

			return list;
		}
	}
}
