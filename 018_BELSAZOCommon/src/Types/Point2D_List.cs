/*
 * Typed CollectionBase of Point2D with exact and tolerance lookups, copies, binary read and write,
 * a sort by a key computed from a direction, in-place reversal and text output. The insert, set,
 * remove and validate hooks reject values whose runtime type is not exactly Point2D.
 */
using System;
using System.Collections;
using System.IO;
using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// Summary description for Point2D_List.
	/// </summary>
	public class Point2D_List : System.Collections.CollectionBase
	{
		public Point2D_List()
		{
		}
		/// <summary>
		/// A null array throws in the foreach.
		/// </summary>
		public Point2D_List(Point2D[] pts)
		{
			foreach(Point2D pt in pts)
			{
                @List.Add(pt);
			}
		}
		public Point2D this[int index]
		{
			get
			{
				return (Point2D) List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		public int Add(Point2D value)
		{
			return List.Add(value);
		}
		public int IndexOf(Point2D value)
		{
			return List.IndexOf(value);
		}
		public void Insert(int index, Point2D value)
		{
			List.Insert(index, value);
		}
		public void Remove(Point2D value)
		{
			List.Remove(value);
		}
		public bool Contains(int value)
		{
			return List.Contains(value);
		}
		public bool Contains(Point2D item)
		{
			// Linear scan using Point2D.Equals, which stops at the first match.
			foreach(Point2D pt in List)
			{
				if(pt.Equals(item))
					return true;
			}
			return false;
		}

		public bool Contains(Object item, double epsilon)
		{
			// Only an exact Point2D is accepted; anything else throws ArgumentException, and null
			// throws from GetType.
			if(item.GetType() != typeof(Point2D))
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Point2D.", "value");

			Point2D pt = (Point2D)item;
			foreach(Point2D ptt in List)
			{
				if(ptt.Equals(pt, epsilon))
					return true;
			}
			return false;
		}
		/// <summary>
		/// Appends copies to the current contents without clearing them, and always returns true.
		/// </summary>
		public bool DeepCopy(Point2D_List listList)
		{
            for (int i = 0; i < listList.Count; i++)
            {
                Point2D value = new Point2D(listList[i]);
                Add(value);
            }
			
			return true;
		}
		/// <summary>
		/// Point2D is a struct, so each point added is a copy that the new list does not share.
		/// </summary>
		public Point2D_List DeepCopy()
		{
			Point2D_List value = new Point2D_List();
			for (int i=0;i<List.Count;i++)
				value.Add(this[i]);
			return value;
		}
		
		public static  Point2D_List Read(BinaryReader myBinaryReader)
		{
			// Format: an Int32 count, then each point as Point2D.Read expects. This matches Write.
			int listCount = myBinaryReader.ReadInt32();

			Point2D_List list = new Point2D_List();
			for (int i = 0; i < listCount; i++)
				list.Add(Point2D.Read(myBinaryReader));

			return list;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(List.Count);

			for (int i = 0; i < List.Count; i++)
				this[i].Write(myBinaryWriter);
		}

        
        //정렬
        public void SortDir(Vector2D dir)
        {
            // Each point's sort key is pt.ToVector * dir. The keys and points are shifted
            // together, so they stay paired.
            DoubleList lineDirOffsetList =new DoubleList();
            foreach(Point2D pt in List)
            {
                lineDirOffsetList.Add(pt.ToVector * dir);
            }

            int size = Count;

            // Insertion sort. Only strictly greater keys move, so ties keep their original order.
            // Example: keys [3, 1, 2] end as [1, 2, 3] with their points.
            for (int i = 1; i < size; i++)
            {
                double v = lineDirOffsetList[i];
                Point2D pt = this[i];
                int j = i;
                while (j > 0 && lineDirOffsetList[j - 1] > v)
                {
                    lineDirOffsetList[j] = lineDirOffsetList[j - 1];
                    this[j] = this[j - 1];
                    --j;
                }
                lineDirOffsetList[j] = v;
                this[j] = pt;
            }
        }
        
        public void Reverse()
        {
            // With an odd count the middle item stays in place. Example with 5 items: 0 swaps with
            // 4 and 1 swaps with 3.
            int halfSize = Count / 2;
            object tmp;
            //swap
            for (int i = 0; i < halfSize; i++)
            {
                int oppositeIdx = Count - i - 1;

                tmp = List[i];
                List[i] = List[oppositeIdx];
                List[oppositeIdx] = tmp;
            }
        }
        //----Validation    
		protected override void OnInsert(int index, Object value)
		{
			if( value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Point2D") )
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Point2D.", "value");
		}

		protected override void OnRemove(int index, Object value)
		{
			if( value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Point2D") )
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Point2D.", "value");
		}

		/// <summary>
		/// Only the incoming value is checked.
		/// </summary>
		protected override void OnSet(int index, Object oldValue, Object newValue)
		{
			if( newValue.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Point2D") )
				throw new ArgumentException("newValue must be of type BELSAZO.Common.Geometry2D.Point2D.", "newValue");
		}

		protected override void OnValidate(Object value)
		{
			if( value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Point2D") )
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Point2D.");
		}

		/// <summary>
		/// Each point is written as "x,y " with a trailing space, using the current culture's
		/// number format. Example: (1,2) and (3,4) give "1,2 3,4 ". An empty list gives "".
		/// </summary>
		public override string ToString()
		{
			string str = string.Empty;
			foreach(Point2D pt in List)
				str += string.Format("{0},{1} ",pt.x, pt.y);
 
			return str;
		}

		public string ToString(string format)
		{
			string str = "";
			for(int i=0; i < List.Count; i++)
			{
				// Points are joined with no separator between them.
				str += ((Point2D)List[i]).ToString(format);				
			}
			return str;
		}
	}
}
