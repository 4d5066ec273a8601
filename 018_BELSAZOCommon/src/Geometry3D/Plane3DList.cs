namespace BELSAZO.Common.Geometry3D
{
	using System;
	using System.Collections.Generic;
	using System.Collections;
    using BELSAZO.Common.Types;
    using System.Xml.Serialization;

	/// <summary>
	/// plane list class
	/// </summary>
	public class Plane3DList
	{
        /// <summary>
        /// The XML serializer writes each entry as a Plane3D element. The field is public and can
        /// be set to null; Count then reports −1, and First, Next, Last and BeforeLast return null.
        /// </summary>
        [XmlArrayItem(ElementName = "Plane3D",
      Type = typeof(Plane3D))]
		public ArrayList planeList;

		/// <summary>
		/// plane list°î °³¼ö¸¦ ±¸ÇÔ.
		/// </summary>
		public int Count{get{ if(planeList == null) return -1; else return planeList.Count;}}

		/// <summary>
		/// ¸®½ºÆ®ÀÇ Ã¹¹øÂ° plane 
		/// </summary>
        public Plane3D First { get { if (Count <= 0) return null; else return (Plane3D)planeList[0]; } }

		/// <summary>
		/// ¸®½ºÆ®ÀÇ µÎ¹øÂ° plane
		/// </summary>
        public Plane3D Next { get { if (Count <= 1) return null; else return (Plane3D)planeList[1]; } }

		/// <summary>
		/// ¸®½ºÆ®ÀÇ ¸¶Áö¸·plane
		/// </summary>
        public Plane3D Last { get { if (Count <= 0) return null; else return (Plane3D)planeList[Count - 1]; } }

		/// <summary>
		/// ¸®½ºÆ® Count -2 ÀÎµ¦½ºÀÇ plane°ªÀ» ¸®ÅÏ
		/// </summary>
        public Plane3D BeforeLast { get { if (Count <= 1) return null; else return (Plane3D)planeList[Count - 2]; } }

		/// <summary>
		/// list Count -1 ÀÇ ÀÎµ¦½º ¸®ÅÏ(¸®½ºÆ®ÀÌ¹Ç·Î plane Count ¿¡¼­ -1 ÇØÁÖ¾î¾ß º¯¼öÀÇ°ªÀÌ µÇ¹Ç·Î)
		/// </summary>
        public int LastIndex { get { return this.Count - 1; } }	

		/// <summary>
		/// ±âº» »ý¼ºÀÚ
		/// </summary>
		public Plane3DList()
		{
			planeList = new ArrayList();
		}

		/// <summary>
		/// plane °ªÀ¸·Î ¸®½ºÆ® »ý¼º
		/// </summary>
		/// <param name="plane"></param>
        public Plane3DList(Plane3D plane)
		{
			// The plane is stored without cloning, and null is not filtered here.
			planeList = new ArrayList();
			planeList.Add(plane);
		}

		/// <summary>
		/// arraylist °ªÀ¸·Î ¸®½ºÆ® »ý¼º
		/// </summary>
		/// <param name="list"></param>
		public Plane3DList(ArrayList list)
		{
            // Each element is cloned, so the new list shares no Plane3D with list. An element that
            // is not a Plane3D throws on the cast.
            planeList = new ArrayList();
            for (int i = 0; i < list.Count; i++)
                planeList.Add(((Plane3D)list[i]).Clone());
		}

		/// <summary>
		/// DEEP COPY
		/// </summary>
		/// <returns></returns>
		public Plane3DList Clone()
		{
            // The shallow ArrayList copy is cloned element by element in the constructor, which
            // makes this a deep copy.
            return new Plane3DList((ArrayList)planeList.Clone());
		}

		/// <summary>
		/// add plane data
		/// </summary>
		/// <param name="plane"></param>
        public void Add(Plane3D plane)
		{
			// null is dropped silently. Other planes are stored by reference, unlike AddList and
			// the indexer setter, which clone.
			if(plane == null)
				return;
			
			planeList.Add(plane);		
		}

		/// <summary>
		/// add plane list 
		/// </summary>
		/// <param name="list"></param>
		public void AddList(Plane3DList list)
		{
            if (list == null || list.Count == 0)
                return;

            for (int i = 0; i < list.Count; i++)
				planeList.Add(list[i].Clone());
		}

		/// <summary>
		/// insert plane data at index
		/// </summary>
		/// <param name="index"></param>
		/// <param name="plane"></param>
        public void Insert(int index, Plane3D plane)
		{
			// Stores the plane by reference and, unlike Add, accepts null.
			planeList.Insert(index, plane);
		}

		/// <summary>
		/// remove plane data
		/// </summary>
		/// <param name="plane"></param>
        public void Remove(Plane3D plane)
		{
			planeList.Remove(plane);
		}

		/// <summary>
		/// remove data at index
		/// </summary>
		/// <param name="index"></param>
		public void RemoveAt(int index)
		{
			planeList.RemoveAt(index);
		}

		/// <summary>
		/// remove all 
		/// </summary>
		public void RemoveAll()
		{
			planeList.Clear();
		}

		/// <summary>
		/// plane list translate by distance dist
		/// </summary>
		/// <param name="dist"></param>
		public Plane3DList Move(double dist)
		{
			// Moves the planes in place and returns this same list, not a copy.
			for(int i = 0; i < this.Count; i++)
			{
				this[i].Move(dist);
			}
            return this;

		}

		/// <summary>
		/// plane list¸¦ setting distance list dist¸¸Å­ translate ÇÑ´Ù.
		/// </summary>
		/// <param name="dist"></param>
        public Plane3DList Move(DoubleList dist)
		{
			// On a length mismatch this returns null and moves nothing.
			if(this.Count != dist.Count)
			{
				return null;
			}
			for(int i = 0; i < this.Count; i++)
			{
				this[i].Move(dist[i]);
			}
            return this;
		}

        /// <summary>
        /// rotate each plane relative fixed origin degree radian by x-axis.
        /// </summary>
        /// <param name="origin"></param>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByXaxis(Point3D origin, double radian)
        {
            // Results are collected in a new list through Add, which drops nulls, so the result
            // can be shorter than this list.
            Plane3DList pList = new Plane3DList();
            for (int i = 0; i < Count; i++)
            {
                pList.Add(this[i].RotateTransformByXaxis(origin, radian));
            }
            return pList;
        }

        /// <summary>
        /// rotate each plane relative fixed origin degree radian by y-axis.
        /// </summary>
        /// <param name="origin"></param>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByYaxis(Point3D origin, double radian)
        {
            Plane3DList pList = new Plane3DList();
            for (int i = 0; i < Count; i++)
            {
                pList.Add(this[i].RotateTransformByYaxis(origin, radian));
            }
            return pList;
        }

        /// <summary>
        /// rotate each plane relative fixed origin degree radian by z-axis.
        /// </summary>
        /// <param name="origin"></param>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByZaxis(Point3D origin, double radian)
        {
            Plane3DList pList = new Plane3DList();
            for (int i = 0; i < Count; i++)
            {
                pList.Add(this[i].RotateTransformByZaxis(origin, radian));
            }
            return pList;
        }

        /// <summary>
        /// rotate each plane relative x-axis radian
        /// </summary>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByXaxis(double radian)
        {
            // Rotates about the global origin.
            return this.RotateTransformByXaxis(new Point3D(0,0,0), radian);
        }

        /// <summary>
        /// rotate each plane relative y-axis radian
        /// </summary>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByYaxis(double radian)
        {
            return this.RotateTransformByYaxis(new Point3D(0, 0, 0), radian);
        }

        /// <summary>
        /// rotate each plane relative z-axis radian
        /// </summary>
        /// <param name="radian"></param>
        public Plane3DList RotateTransformByZaxis(double radian)
        {
            return this.RotateTransformByZaxis(new Point3D(0, 0, 0), radian);
        }

		/// <summary>
		/// index planeList
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
        public Plane3D this[int index]
		{
			get
			{
				// An out-of-range index returns null instead of throwing. When planeList is null,
				// Count is −1, so every index is out of range.
				if(index < 0 || index > this.Count - 1)
					return null;
				
				return (Plane3D)planeList[index];
			}
			set
			{
				// Out-of-range writes are ignored. The stored plane is value.Clone(), and a null
				// value throws.
				if(index < 0 || index > this.Count - 1)
					return;

				planeList[index] = value.Clone();
			}
		}
      
      /// <summary>
      /// ¸®½ºÆ®ÀÇ À¯È¿¼º ÆÇÁ¤
      /// </summary>
      /// <returns></returns>
      public bool IsValid()
      {
         // Also returns false when planeList is null, since Count is then −1.
         if (Count <= 0)
            return false;

         return true;
      }		
	}
}
