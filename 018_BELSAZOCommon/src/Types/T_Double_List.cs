/*
 * Typed CollectionBase list of doubles, stored boxed in the inner List. The typed members convert
 * values to double before storing them. The On* hooks reject any boxed value that is not exactly
 * System.Double, such as a boxed int added through the IList interface.
 */
using System;
using System.Collections;
namespace BELSAZO.Common.Types
{
	public class T_Double_List : CollectionBase
	{
		public double this[int index]
		{
			get
			{
				// The unboxing cast needs the stored object to be a double, which the hooks
				// enforce.
				return (double)this.List[index];
			}
			set
			{
				this.List[index]=value;
			}
		}
		public int Add(double value)
		{
			return(this.List.Add(value));
		}

		public int IndexOf(double value)
		{
			return(this.List.IndexOf(value));
		}
		public void Insert(int index,double value)
		{
			this.List.Insert(index,value);
		}
		
		public void Remove(double value)
		{
			this.List.Remove(value);
		}
		public bool Contains(double value)
		{
			return(this.List.Contains(value));
		}

		protected override void OnInsert(int index,Object value)
		{
			if(value.GetType()!= Type.GetType("System.Double"))
			{
				throw new ArgumentException("value must be of type double.","value");
			}
		}

		protected override void OnRemove(int index,Object value)
		{
			if(value.GetType()!= Type.GetType("System.Double"))
			{
				throw new ArgumentException("value must be of type double.","value");
			}
		}
		protected override void OnSet(int index,Object oldValue,Object newValue)
		{
			if(newValue.GetType()!= Type.GetType("System.Double"))
			{
				throw new ArgumentException("newValue must be of type double.","newValue");
			}
		}
		protected override void OnValidate(Object value)
		{
			if(value.GetType()!=Type.GetType("System.Double"))
			{
				throw new ArgumentException("value must be of type double.");
			}
		}

		public override string ToString()
		{
			// Example: 1.5 and 2 give " 1.5, 2", formatted with the current culture; an empty list
			// gives an empty string.
			string str = string.Empty;
			foreach(double i in this.List)
			{
				str += string.Format(" {0},",i);
			}
			if(str.Length>1)
				str = str.Remove(str.Length-1,1);
			return str;
		}
	}
}
