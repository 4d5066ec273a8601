/*
 * ArrayList of Vector2D with a typed indexer, a resize that pads with zero vectors or trims from
 * the end, and a MemberwiseClone copy.
 */
using System;
using System.Collections;

namespace BELSAZO.Common.Geometry2D
{
	/// <summary>
	/// Summary description for Vector2DList.
	/// </summary>
	public class Vector2DList : ArrayList
	{
		public Vector2DList()
		{
		}
		public void Add(Vector2D vec)
		{
			base.Add(vec);
		}
		public void SetSize(int size)
		{
			// Example: with Count 2, size 5 appends three (0,0) vectors. Size 0 removes both
			// items, starting from the end.
			int dif = size - Count;
			if(dif>0)
			{
				for(int i=0; i<dif; i++)
				{
                    Add(new Vector2D(0,0));
				}
			}
			else
			{
				for(int i = 0; i < Math.Abs(dif); i++)
				{
					RemoveAt(Count-1);
				}
			}
		}
		public new Vector2D this[int index]
		{
			get { return (Vector2D)base[index]; }
			set { base[index] = value; }
		}
        public Vector2DList Clone()
        {
            return (Vector2DList)MemberwiseClone();
        }
	}
}
