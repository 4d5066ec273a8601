/*
 * Wraps an untyped ArrayList so that Add, InsertAt and Remove accept only one element type, fixed
 * by SetType or else by the first object they see. AddRange, SetSize and the objectList setter
 * place objects without that check. Clone rebuilds the list through Add, copying value-type
 * elements as they are and cloning the rest through ICloneable. ToString joins the elements' own
 * text, which the base class's GetHashCode and Equals then compare.
 */
using System;
using System.Collections;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// Array List Base에 대한 요약 설명입니다.
	/// </summary>
	public class ArrayListBase : BaseComparableData, ICloneable
	{
		ArrayList arrList;
		Type objectType;

		/// <summary>
		/// Constructor
		/// </summary>
		public ArrayListBase()
		{
			arrList = new ArrayList();
		}


		/// <summary>
		/// 공용 프로퍼티 정의   
		/// </summary>
		public ArrayList objectList
		{
			get
			{
				return arrList;
			}
			set
			{
				arrList = value;
			}
		}

		public int Count
		{
			get
			{
				return arrList.Count;
			}
		}

		/// <summary>
		/// Reading an index outside the list yields null rather than an exception, while writing
		/// one throws a plain Exception with the text Out of range.
		/// </summary>
		protected object this[int index]
		{
			get
			{
				try
				{
					return arrList[index];
				}
				catch
				{
					return null;
				}
			}
			set
			{
				try
				{
					arrList[index] = value;
				}
				catch
				{
					throw new Exception("Out of range");
				}
			}
		}

		public void SetType(Type type)
		{
			objectType = type;
		}

		public void SetSize(int size, object obj)
		{
			int iResult;
			// The size difference drives both branches: size 5 on 3 elements appends obj twice,
			// size 1 on 3 removes the last two, and an equal size changes nothing.
			if ((iResult = size - arrList.Count) > 0)
			{
				for (int i = 0; i < iResult; ++i)
				{
					arrList.Add(obj);
				}
			}
			else
			{
				for (int i = 0; i < Math.Abs(iResult); ++i)
				{
					arrList.RemoveAt(Count - 1);
				}
			}
		}

		public int GetSize()
		{
			return arrList.Count;
		}

		public object FirstValue
		{
			get
			{
				return arrList[0];
			}
		}

		public object EndValue
		{
			get
			{
				return arrList[arrList.Count - 1];
			}
		}

		public void Add(object newObject)
		{
			if (objectType == null)
			{
				objectType = newObject.GetType();
			}
			// An object is accepted if its own type or its immediate base type equals the fixed
			// type, so a class two levels down is rejected. With the type fixed by a first int,
			// adding a long throws.
			if ((newObject.GetType() == objectType)
				|| (newObject.GetType().BaseType == objectType))
			{
				arrList.Add(newObject);
			}
			else
			{
				throw new Exception("InValid Type");
			}
		}

		public void AddRange(ArrayList addList)
		{
			arrList.AddRange(addList);
		}

		public void InsertAt(int index, object newObject)
		{
			// When no type is set, the type comes from the first element, or from the new object
			// when the list is empty.
			if (objectType == null)
			{
				objectType = arrList.Count > 0 ? arrList[0].GetType() : newObject.GetType();
			}
			if ((newObject.GetType() == objectType)
				|| (newObject.GetType().BaseType == objectType))
			{
				arrList.Insert(index, newObject);
			}
			else
			{
				throw new Exception("InValid Type");
			}
		}

		public void Remove(object newObject)
		{
			if (objectType == null)
			{
				objectType = arrList[0].GetType();
			}
			if ((newObject.GetType() == objectType)
				|| (newObject.GetType().BaseType == objectType))
			{
				arrList.Remove(newObject);
			}
			else
			{
				throw new Exception("InValid Type");
			}
		}

		public bool RemoveAt(int index)
		{
			if (index >= arrList.Count || index < 0)
			{
				return false;
			}
			else
			{
				arrList.RemoveAt(index);
				return true;
			}
		}

		public void RemoveAll()
		{
			arrList.Clear();
		}

		public void Clear()
		{
			arrList.Clear();
		}

		public String ToStringOfProperty()
		{
			String propertyString = "";

			return propertyString;
		}

		public virtual object Clone()
		{
			// The copy is always a plain ArrayListBase, and its element type is fixed by its first
			// element through Add, not taken from objectType.
			ArrayListBase newobj = new ArrayListBase();
			for (int i = 0; i < arrList.Count; i++)
			{
				// Value-type elements are boxed afresh on Add; every other element must implement
				// ICloneable or the cast throws.
				if( arrList[i].GetType().IsValueType )
				{
					newobj.Add(arrList[i]);
				}
				else
				{
					newobj.Add(((ICloneable)arrList[i]).Clone());
				}
			}
			return newobj;
		}


		public override String ToString()
		{
			String listString = "";

			for (int i = 0; i < objectList.Count; ++i)
			{
				listString += objectList[i].ToString();
			}

			return "ArrayListBase:" + listString;
		}


	}
}
