/*
 * Wraps an ArrayList of strings for append, optional duplicate-free add, resizing, serialization
 * and comparison by content. The Add and AddList overloads all end in Add(string, bool); a true
 * flag appends unconditionally and false skips values already present. Equals and GetHashCode both
 * derive from the entries in order, so two lists with the same strings in the same order compare
 * equal.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Xml.Serialization;
using BELSAZO.Common;


namespace BELSAZO.Common.Types
{
	public class StringList
	{
		#region Variable

		private ArrayList arrayList;

		/// <summary>
		/// For XmlSerializer the entries are written as "string" elements, and the setter lets
		/// deserialization replace the backing list.
		/// </summary>
		[XmlArrayItem(ElementName = "string", Type = typeof(string))]
		public ArrayList stringList
		{
			get { return arrayList; }
			set { arrayList = value; }
		}
		public int Count
		{
			get { return stringList.Count; }
		}
		public int LastIndex
		{
			get
			{
				return Count - 1;
			}
		}
		#endregion

		public StringList()
		{
			arrayList = new ArrayList();
		}
		public StringList(string[] list)
		{
			arrayList = new ArrayList();
			for (int i = 0; i < list.Length; i++)
			{
				arrayList.Add(list[i]);
			}
		}

		public void Add(string intValue)
		{
			Add(intValue, true);
		}
		/// <summary>
		/// Without enforcement the whole list is scanned with ordinal ==, so adding ["a","b"] then
		/// "a" leaves two entries.
		/// </summary>
		public void Add(string intValue, bool bEnforce)
		{
			bool bExist = false;
			if (bEnforce == true)
			{
				arrayList.Add(intValue);
				return;
			}

			foreach (string aa in arrayList)
			{
				if (aa == intValue)
				{
					bExist = true;
				}
			}
			if (bExist == false)
			{
				arrayList.Add(intValue);
			}
		}

		public void AddList(StringList addList)
		{
			AddList(addList, true);
		}
		public void AddList(ArrayList addList)
		{
			// Every element is cast to string, so a non-string element throws before anything is
			// added.
			AddList(Convert(addList), true);
		}

		public void AddList(StringList addList, bool enforce)
		{
			if (addList == null)
			{
				return;
			}

			int count = addList.Count;
			for (int i = 0; i < count; i++)
			{
				this.Add(addList[i], enforce);
			}
		}
		public void AddList(ArrayList addList, bool enforce)
		{
			AddList(Convert(addList), enforce);
		}
		public void AddList(string[] array, bool enforce)
		{
			if (array == null)
			{
				return;
			}

			int count = array.Length;
			for (int i = 0; i < count; i++)
			{
				this.Add(array[i], enforce);
			}
		}
		public void AddList(string[] array)
		{
			AddList(array, true);
		}

		public void Insert(int index, int intValue)
		{
			arrayList.Insert(index, intValue);
		}

		public void Remove(int intValue)
		{
			arrayList.Remove(intValue);
		}

		public void RemoveAll()
		{
			arrayList.Clear();
		}

		public bool RemoveAt(int index)
		{
			if (index < 0 || index >= stringList.Count)
			{
				return false;
			}

			arrayList.RemoveAt(index);
			return true;
		}

		public void SetSize(int size)
		{
			// Pads with empty strings or trims from the end: with 3 entries, SetSize(5) adds two
			// "" and SetSize(1) drops the last two.
			int diff = size - arrayList.Count;

			if (diff > 0)
			{
				for (int i = 0; i < diff; i++)
				{
					// Padding entries are empty strings.
					arrayList.Add("");
				}
			}
			else if (diff < 0)
			{
				for (int i = 0; i < Math.Abs(diff); i++)
				{
					arrayList.RemoveAt(Count - 1);
				}
			}
		}

		public int GetSize()
		{
			return arrayList.Count;
		}

		public void InsertAt(int index, string val)
		{
			arrayList.Insert(index, val);
		}

		public void RemoveDuplicateValue()
		{
			// Keeps the first occurrence of each value in order, so ["a","b","a"] becomes
			// ["a","b"].
			StringList tempIntList = new StringList();

			for (int i = Count, j = 0; j < i; ++j)
			{
				if (!tempIntList.stringList.Contains(stringList[j]))
					tempIntList.Add((string)stringList[j]);
			}

			RemoveAll();

			for (int i = 0; i < tempIntList.Count; ++i)
			{
				Add(tempIntList[i]);
			}
		}

		public static StringList Repeat(int repeat, string val)
		{
			StringList aa = new StringList();

			for (int i = 0; i < repeat; i++)
			{
				aa.Add(val, true);
			}
			return aa;
		}

		public static StringList Convert(ArrayList list)
		{
			StringList aa = new StringList();

			for (int i = 0; i < list.Count; i++)
			{
				aa.Add((string)list[i], true);
			}

			return aa.Clone();
		}
		public ArrayList ConvertToArrayList()
		{
			// Returns the backing list itself, so changes made through it alter this StringList.
			return arrayList;
		}
		public int[] ConvertToDoubleArray()
		{
			int[] result = new int[arrayList.Count];
			for (int i = 0; i < arrayList.Count; i++)
			{
				// The ToInt32(object) overload parses each string; a non-numeric entry throws
				// FormatException.
				result[i] = System.Convert.ToInt32(arrayList[i]);
			}
			return result;
		}
		public bool IsValid()
		{
			if (arrayList.Count > 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public string this[int index]
		{
			get
			{
				// Only the upper bound is checked here; a negative index is rejected by the
				// ArrayList itself.
				if (index >= stringList.Count)
					throw new Exception("Out of range");
				return (string)arrayList[index];
			}
			set
			{
				if (index >= stringList.Count)
					throw new Exception("Out of range");
				arrayList[index] = value;
			}
		}
		public string FirstValue
		{
			get
			{
				return (string)arrayList[0];
			}
		}
		public string EndValue
		{
			get
			{
				return (string)arrayList[arrayList.Count - 1];
			}
		}

		public void Clear()
		{
			stringList.Clear();
		}

		public StringList Clone()
		{
			StringList copy = new StringList();

			for (int i = 0; i < arrayList.Count; i++)
			{
				copy.arrayList.Add(arrayList[i]);
			}

			return copy;
		}

		public StringList Reverse()
		{
			// Reverses in place and returns the same instance, not a copy.
			arrayList.Reverse();

			return this;
		}

		//타입이 다르면 모두 false 임
		public override bool Equals(Object o)
		{
			if (o == null)
			{
				return false;
			}

			StringList pt;

			try
			{
				// The type must match exactly, so instances of a derived class never compare
				// equal.
				if (o.GetType() == typeof(StringList))
				{
					pt = (StringList)o;
				}
				else
				{
					return false;
				}
			}
			catch
			{
				return false;
			}

			// Equality goes through GetHashCode, which hashes the count and each entry in order.
			if (this.GetHashCode() == pt.GetHashCode())
			{
				return true;
			}
			else
			{
				return false;
			}

		}
		public override int GetHashCode()
		{
			// Starts from the count and folds in each entry with factor 31. ["a"] hashes to 1·31 +
			// hash("a"), and overflow wraps in the default unchecked context.
			int hash = arrayList.Count;
			foreach (object entry in arrayList)
				hash = hash * 31 + (entry == null ? 0 : entry.GetHashCode());
			return hash;
		}
	}

}
