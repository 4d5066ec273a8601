/*
 * Typed CollectionBase list of Polyline2D values. The indexer and Add/IndexOf/Insert/Remove
 * forward to the inner List. The On* hooks reject any value whose runtime type is not exactly
 * Polyline2D, so instances of derived types are refused too. DeepCopy appends a new Polyline2D
 * built from each element of another list, and ToString joins the elements' strings.
 */
using System;
using System.Collections;
using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common.Types
{
	public class Polyline2DList : CollectionBase
	{
		public Polyline2D this[int index]
		{
			get
			{
				return (Polyline2D)this.List[index];
			}
			set
			{
				this.List[index]=value;
			}
		}
		public int Add(Polyline2D value)
		{
			return(this.List.Add(value));
		}

		public int IndexOf(Polyline2D value)
		{
			return(this.List.IndexOf(value));
		}
		public void Insert(int index,Polyline2D value)
		{
			this.List.Insert(index,value);
		}
		
		public void Remove(Polyline2D value)
		{
			this.List.Remove(value);
		}
		public bool Contains(int value)
		{
			return(this.List.Contains(value));
		}
		//深度拷贝
		public bool DeepCopy(Polyline2DList listList)
		{
			// Existing items are kept and the copies are appended after them; the result is always
			// true.
			for(int i = 0 ; i < listList.Count ; i++)
			{
				Polyline2D line = new Polyline2D(listList[i]);
				this.Add(line );
			}
			return true;
		}

		protected override void OnInsert(int index,Object value)
		{
			if(value.GetType()!= Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
			{
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.","value");
			}
		}

		protected override void OnRemove(int index,Object value)
		{
			if(value.GetType()!= Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
			{
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.","value");
			}
		}
		protected override void OnSet(int index,Object oldValue,Object newValue)
		{
			if(newValue.GetType()!= Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
			{
				throw new ArgumentException("newValue must be of type BELSAZO.Common.Geometry2D.Polyline2D.","newValue");
			}
		}
		protected override void OnValidate(Object value)
		{
			if(value.GetType()!=Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
			{
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.");
			}
		}

		public override string ToString()
		{
			// Example: items printing as A and B give " A, B" once the trailing comma is removed;
			// an empty list gives an empty string.
			string str = string.Empty;
			foreach(Polyline2D i in this.List)
			{
				str += string.Format(" {0},",i.ToString());
			}
			if(str.Length>1)
				str = str.Remove(str.Length-1,1);
			return str;
		}

	}
}
