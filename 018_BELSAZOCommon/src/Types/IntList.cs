using System;
using System.Collections;
using System.Xml;
using System.Xml.Serialization;
using BELSAZO.Common.Util;

namespace BELSAZO.Common.Types
{
	/// <summary> int의 목록 </summary>
	public class IntList
	{
		#region Properties

		[System.Xml.Serialization.XmlArrayItem(ElementName="int",Type=typeof(int))]
		public System.Collections.ArrayList intList 
		{
			get
			{
				return this.arrayList;
			}
		
			set
			{
				this.arrayList = value;
			}
		}

		public int Count
		{
			get
			{
				return intList.Count;
			}
		}

		public int LastIndex
		{
			get
			{
				return this.Count - 1;
			}
		}

		#endregion

		#region Field

		private System.Collections.ArrayList arrayList;

		#endregion

		#region Constructors

		/// <summary> 생성자 : int목록 생성 </summary>
		public IntList()
		{
            arrayList = new System.Collections.ArrayList();
		}

		/// <summary> 생성자 : int목록 생성 </summary>
		public IntList(System.Collections.ArrayList list)
		{
            arrayList = new System.Collections.ArrayList();
			ReadArrayList(list);
		}

		/// <summary> 생성자 : int목록 생성 </summary>
		public IntList(int[] list)
		{
            arrayList = new System.Collections.ArrayList();
			for(int i=0; i<list.Length; i++)
			{
				arrayList.Add(list[i]);
			}
		}

		#endregion

		#region Methods

		#region Add-BMU

		/// <summary> int 삽입 </summary>
		public void Add(int intValue)
		{
			Add(intValue, true);
		}

		/// <summary> int 삽입 </summary>
		public void Add(int intValue, bool bEnforce)
		{
			// Non-enforce mode adds the value only if it is not already present; enforce mode
			// allows duplicates.
			bool pointExistFlag=false;

			if(bEnforce) // 강제모드 확인
			{
				arrayList.Add(intValue);
			}
			else // 동일 int 검사
			{
				foreach( int int32Value in this.arrayList ) 
				{	
					if(Math.Abs(int32Value-intValue)==0)
					{
						pointExistFlag=true;
					}
				}
				if(!pointExistFlag)
				{
					arrayList.Add(intValue);
				}
			}
		}

		/// <summary> int 삽입 </summary>
		public void AddList(IntList addList)
		{
			AddList(addList,true);
		}

		/// <summary> int 삽입 </summary>
		public void AddList(System.Collections.ArrayList addList)
		{
			AddList(Convert(addList), true);
		}

		/// <summary> int 삽입 </summary>
		public void AddList(IntList addList, bool enforce)
		{
			if(addList==null)
			{ return; }

			int num = addList.Count;

			for(int i=0; i<num; i++)
			{
				Add(addList[i], enforce);
			}
		}

		/// <summary> int 삽입 </summary>
		public void AddList(System.Collections.ArrayList addList, bool enforce)
		{
			AddList(Convert(addList), enforce);
		}

		/// <summary> int 삽입 </summary>
		public void AddList(int[] array, bool enforce)
		{
			if(array == null)
			{ return; }
			int num = array.Length;

			for(int i=0; i<num; i++)
			{
				Add(array[i], enforce);
			}
		}

		/// <summary> int 삽입 </summary>
		public void AddList(int[] array)
		{
			AddList(array, true);
		}

		/// <summary> int 삽입 </summary>
		public void Insert(int index, int intValue)
		{
			arrayList.Insert(index, intValue);
		}

		/// <summary> int 제거 : Value 제거 </summary>
		public void Remove(int intValue)
		{
			arrayList.Remove(intValue);
		}

		/// <summary> int 전체 제거 </summary>
		public void RemoveAll()
		{
			arrayList.Clear();
		}

		/// <summary> index 번째 값 제거 </summary>
		public bool RemoveAt(int index)
		{			
			if(index<0 || index>=intList.Count) return false;

			arrayList.RemoveAt(index);

			return true;
		}

		/// <summary> 목록 크기 설정 </summary>
		public void SetSize(int size)
		{
			int dif = size - arrayList.Count;
			if(dif>0)
			{
				for(int i=0; i<dif; i++)
				{
					// Growing the list pads it with zeros.
					arrayList.Add(0);
				}
			}
			else
			{
				for(int i=0; i< System.Math.Abs(dif); i++)
				{
					arrayList.RemoveAt(this.Count-1);
				}
			}
		}

		/// <summary> 목록 크기 </summary>
		public int GetSize()
		{
            return arrayList.Count;
		}

		/// <summary> 해당 인덱스에 Val을 삽입함. </summary>
		public void InsertAt(int index, double val)
		{
            // The value is stored as an int so that the int casts elsewhere can read it.
            arrayList.Insert(index, (int)val);
		}

		/// <summary> 중복되는 값을 제거 </summary>
		public void RemoveDuplicateValue()
		{
			IntList newList = new IntList();

			int numOfOrgList = this.Count;
			for(int i=0; i<numOfOrgList; i++)
			{
				if(!newList.intList.Contains(this.intList[i]))
				{
					newList.Add((int)this.intList[i]);
				}
			}

			this.RemoveAll();
			for(int i=0; i<newList.Count; i++)
			{
				this.Add(newList[i]);
			}
		}
		#endregion

		#region Static Methods

		/// <summary> int를 반복 </summary>
		public static IntList Repeat(int repeat, int val)
		{
			IntList repeatList = new IntList();
			for(int i=0; i<repeat; i++)
			{
				repeatList.Add(val, true);
			}
			return repeatList;
		}

		/// <summary> ArrayList -> IntList </summary>
		public static IntList Convert(System.Collections.ArrayList list)
		{
			IntList ratList = new IntList();

			for(int i=0; i<list.Count; i++)
			{
				ratList.Add((int)list[i], true);
			}
			// A copy is returned, so the list built here is not shared.
			return ratList.Clone();
		}

		#endregion

		#region to-BMU

		/// <summary> 내부 ArrayList 반환 </summary>
		public System.Collections.ArrayList ConvertToArrayList()
		{
			// The internal list itself is returned, so changes made through it change this
			// IntList.
			return this.arrayList;
		}

		/// <summary> int 배열로 변경 </summary>
		public int[] ConvertToDoubleArray()
		{
			return (int[])this.arrayList.ToArray(typeof(int));
		}

        /// <summary> IntList 오름차순 정렬 </summary>
        public void Sort()
		{
			// Exchange sort in ascending order; O(n^2), and every element must be an int.
			int val=0;
			for(int i=0; i<arrayList.Count; i++)
			{
				for(int j=this.arrayList.Count-1; j>i; j--)
				{
					if((int)arrayList[i] > (int)arrayList[j])
					{
						val = (int)arrayList[i];
						arrayList[i] = arrayList[j];
						arrayList[j] = val;
					}
				}
			}
		}

		public void SortReverse()
		{
            this.Sort();
            // Descending order is the ascending sort reversed in place.
            arrayList.Reverse();
		}

		#endregion

		#region Property Functions

		public bool IsValid()
		{
			if (arrayList.Count >0)
			{
				return true;
			}
			return false;
		}
		/// <summary> int값 반환(Setting가능) </summary>
		public int this[int index]
		{
			get
			{
				if(index >= intList.Count)
				{
					System.Exception e = new Exception("Out of range");
					throw(e);
				}
				return (int)arrayList[index];
			}
			set
			{
				if(index >= intList.Count)
				{
					System.Exception e = new Exception("Out of range");
					throw(e);
				}
				arrayList[index] = value;
			}
		}

		/// <summary> 리스트에 들어 있는 첫번째 값  </summary>
		public int FirstValue
		{
			get
			{
                // An empty list throws here, and so do Max, Min, AbsMax and AbsMin, which start
                // from this value.
                return (int)arrayList[0];
			}
		}

		/// <summary> 리스트에 들어 있는 마지막값  </summary>
		public int EndValue
		{
			get
			{
				return (int)arrayList[arrayList.Count-1];
			}
		}

		/// <summary> 리스트 내에서 절대값을 논하지 않고 제일 큰값  </summary>
		public int Max
		{
			get
			{
				int maxI = this.FirstValue;
				foreach( int intVal in this.arrayList ) 
				{
					if(intVal>maxI)
						
					{
						maxI = intVal;
					}
				}
				return maxI;
			}
		}

		/// <summary> 리스트 내에서 절대값을 논하지 않고 제일 작은값  </summary>
		public int Min
		{
			get
			{
				int minI = this.FirstValue;
				foreach( int intVal in this.arrayList ) 
				{
					if(intVal<minI)
					{
						minI = intVal;
					}
				}
				return minI;
			}
		}

		/// <summary> 리스트 내에서 절대값으로 제일 큰값  </summary>
		public int AbsMax
		{
			get
			{
				int maxI = this.FirstValue;
				foreach( int intVal in this.arrayList ) 
				{
					if((System.Math.Abs(intVal)>System.Math.Abs(maxI)))
					{
						maxI = intVal;
					}
				}
				return maxI;
			}
		}

		/// <summary> 리스트 내에서 절대값으로 제일 작은값  </summary>
		public int AbsMin
		{
			get
			{
				int minI = this.FirstValue;
				foreach( int intVal in this.arrayList ) 
				{
					if(System.Math.Abs(intVal)<System.Math.Abs(minI))
					{
						minI = intVal;
					}
				}
				return minI;
			}
		}

		/// <summary> 리스트 내의 값들을 모두 더함 </summary>
		public int Sum
		{
			get
			{
				int sum=0;
				foreach( int intVal in this.arrayList ) 
				{
					// The sum is unchecked and can wrap on overflow.
					sum = sum+intVal; 
				}
				return sum;
			}
		}
		
		/// <summary> 리스트 내의 모든 수 Transform</summary>
		public void ScaleTransform(int scale)
		{
			for(int i=0; i<this.arrayList.Count; i++)
			{
				arrayList[i] = (int)arrayList[i]*scale;
			}
		}

		/// <summary> 리스트 내에 dist만큼 옵셋시킴. </summary>
		public void Offset(int dist)
		{
			for(int i=0; i<this.arrayList.Count; i++)
			{
				arrayList[i] = (int)arrayList[i]+dist;
			}
		}

		/// <summary> ArrayList의 값들을 int로 읽어들임. </summary>
		public void ReadArrayList(System.Collections.ArrayList arrList)
		{
			arrayList.Clear();     // 리절트 초기화
			for(int i=0; i<arrList.Count; i++) // 아뤠이 리스트 갯수 만큼 반복
			{
				try
				{
					// 문자열로 읽어서 정수로 변환
					string str = arrList[i] == null ? null : arrList[i].ToString();
					// Each entry is parsed from its text; unparsable entries become 0, not
					// skipped.
					int aa = System.Int32.Parse(str);
					arrayList.Add(aa);
				}
				catch(System.FormatException)
				{ 
					arrayList.Add(0); 
				} 
				catch(System.ArgumentNullException)
				{ 
					arrayList.Add(0); 
				}
			}
		} 
		
		/// <summary> 문자열을 이용해서 int리스트 추출 </summary>
		public void ReadString(string listText)
		{
			arrayList = StringParserBase.Parse(listText);
		}

		/// <summary> 문자열을 이용해서 int리스트 추출 : 배수 적용. </summary>
		public void ReadString(string listText, double scale)
		{
			arrayList = StringParserBase.Parse(listText, scale);
		}

		/// <summary> Value-Copy </summary>
		public IntList Clone()
		{
			IntList newIntList = new IntList();

			for(int i=0; i<this.arrayList.Count; i++)
			{
				newIntList.arrayList.Add(this.arrayList[i]);
			}
            return newIntList;
		}

		/// <summary> list를 뒤집어서 반환.  </summary>
		public IntList Reverse()
		{
            // The list is reversed in place and this same instance is returned.
            arrayList.Reverse();
			return this;
		}

		#endregion
		
		#region Operation

		/// <summary> 객체의 속성값을 비교 </summary>
		public override bool Equals(object o)
		{
			if (o == null)
				return false;

			IntList p;
			if (o.GetType() == typeof(IntList))
			{
				p = (IntList)o;
			}
			else
				return false;

			// Equality compares hashes of the joined text.
			if (this.GetHashCode() == p.GetHashCode())
				return true;
			return false;
		}

		private static bool nullEquals(object o1, object o2, out bool equal)
		{
			equal = false;

			// Returns true only when at least one side is null, with equal telling whether both
			// are.
			if ((o1 != null) && (o2 != null))
				return false;

			if ((o1 == null) && (o2 == null))
				equal = true;
			if (((o1 == null) && (o2 != null)) || ((o1 != null) && (o2 == null)))
				equal = false;
			return true;
		}
		public static bool operator ==(IntList list1, IntList list2)
		{
			bool equal;
			if (nullEquals(list1, list2, out equal))
				return equal;
			return list1.Equals(list2);
		}
		public static bool operator !=(IntList list1, IntList list2)
		{
			bool equal;
			if (nullEquals(list1, list2, out equal))
				return !equal;
			else
				return !list1.Equals(list2);
		}

		/// <summary> 자체 HashCode </summary>
		public override int GetHashCode()
		{
			return this.ToString().GetHashCode();
		}


		/// <summary> 문자열 반환 : key값 </summary>
		public override string ToString()
		{
			String Str="";
			for(int i=0; i<this.intList.Count; i++)
			{
				Str += this.intList[i].ToString() + ",";
			}

			return "IntList:" + Str;
		}
		#endregion

		#endregion
	}
}
