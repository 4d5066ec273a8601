using System;
using System.IO;
using System.Collections;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// base class for Key List. 
	/// 기존 base class int를 key 값으로 적용하면서...
	/// 최대한 유사하도록 구현..
	/// 다형을 고려하여 clone등 new 를  적용한코드가 많음.
	/// </summary>
	public class  Key_List : System.Collections.CollectionBase
	{
		/// <summary>
		/// constructor...
		/// </summary>
		public Key_List()
		{
		}

        /// <summary>
        /// Copies the ints of the given list; a null argument throws.
        /// </summary>
        public Key_List(Key_List list) 
        {
            foreach (int x in list)
            {
                List.Add(x);
            }
        }


		/// <summary>
		/// operator overloading...
		/// </summary>
		public int this[int index] 
		{
			get 
			{
				return (int) List[index];
			}
			set 
			{
				List[index] = value;
			}
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		public int Add(int value) 
		{
			return List.Add(value);
		}

        /// <summary>
        /// 단일 값으로 Key List에 추가...
        /// 이미 존재시 그냥.. 리턴... 갱신을 하지 않음..
        /// </summary>
        public int AddSingle(int value)
        {
            if (List.Contains(value))
                return value;

            return List.Add (value);
        }

		/// <summary>
		/// 여러 key 값을 한꺼번에 추가
		/// </summary>

		public void Add(params int [] iVals)
		{
			foreach(int val in iVals)
			{
				List.Add(val);
			}
		}

		public void Add(Key_List iVals)
		{
			foreach(int val in iVals)
			{
				List.Add(val);
			}
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		public int IndexOf(int value) 
		{
			return List.IndexOf(value);
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		public void Insert(int index, int value) 
		{
			List.Insert(index, value);
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		public void Remove(int value) 
		{
			// Removes only the first occurrence of the value.
			if (List.Contains(value)	)
				List.Remove(value);
		}

		/// <summary>
		/// index가 커지는 방향으로 정렬함.(오름차순)
		/// </summary>
		/// 
		public void Sort()
		{
			// Exchange sort, O(n²). Duplicates are kept. Example: 3,1,2 becomes 1,2,3.
			int temp = 0;

			for (int i = 0; i < List.Count; i ++)
			{
				for (int j = List.Count - 1; j > i; j--)
				{
					if((int)List[i] > (int)List[j])
					{
						temp = (int)List[i];
						List[i] = List[j];
						List[j] = temp;
					}
				}
			}
		}

        /// <summary>
        /// 역순으로 정렬함.(내림차순)
        /// </summary>
        public void SortReverse()
        {
            // Same exchange as Sort with the comparison reversed, giving 3,2,1 from 1,3,2.
            int temp = 0;

            for (int i = 0; i < List.Count; i++)
            {
                for (int j = List.Count - 1; j > i; j--)
                {
                    if ((int)List[i] < (int)List[j])
                    {
                        temp = (int)List[i];
                        List[i] = List[j];
                        List[j] = temp;
                    }
                }
            }
        }

		/// <summary>
		/// via references 모두 다르게 생성...
		/// </summary>
		public bool DeepCopy(Key_List list)
		{
			for(int i = 0; i < list.Count; i++)
			{
				Add(list[i]);
			}
			
			return true;
		}
		
		public Key_List DeepCopy()
		{
			Key_List list = new Key_List();
			
			for (int i = 0; i < List.Count; i++)
			{
				list.Add(this[i]);
			}
			
			return list;
		}
	
		//.. function added 2005 / 04 / 11..
		public static Key_List Read( BinaryReader myBinaryReader)
		{
			// 재일 먼저 사이즈를 읽음...
            int iSize = myBinaryReader.ReadInt32();
			
			Key_List list = new Key_List();
			
			for (int i = 0; i < iSize; i++)
			{
				list.Add(myBinaryReader.ReadInt32());                
			}
			return list;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(List.Count);

			for (int i = 0; i < List.Count; i++)
			{
				myBinaryWriter.Write((int)List[i]);                
			}
		}


		/// <summary>
		/// value가 iVal인 개체가 List에 있으면 true, 없으면 false
		/// </summary>
		public bool  Contains(int value)
		{
			return List.Contains(value);
		}
		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		protected override void OnInsert(int index, object value) 
		{
			Type valueType = System.Type.GetType("System.Int32");

			if (value.GetType() != valueType)
			{
				throw new ArgumentException("value must be of type int.", "value");
			}
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		protected override void OnRemove(int index, object value) 
		{
			Type valueType = System.Type.GetType("System.Int32");

			if (value.GetType() != valueType)
			{
				throw new ArgumentException("value must be of type int.", "value");
			}
		}


		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		protected override void OnSet(int index, object oldValue, object newValue) 
		{
			Type newValueType = System.Type.GetType("System.Int32");
			if (newValue.GetType() != newValueType)
			{
				throw new ArgumentException("newValue must be of type int.", "newValue");
			}
		}

		/// <summary>
		/// base collection 을 그대로 표출..
		/// 중요...
		/// </summary>
		protected override void OnValidate(object value) 
		{
			// Only boxed Int32 values pass; a null value throws on GetType.
			Type valueType = System.Type.GetType("System.Int32");
			if (value.GetType() != valueType)
			{
				throw new ArgumentException("value must be of type int.");
			}
		}

		/// <summary>
		/// Builds " 1, 2, 3" and then drops the trailing comma, keeping the leading space; an empty
		/// list gives an empty string.
		/// </summary>
		public override string ToString()
		{
			String tmp = string.Empty;
		
			foreach(int val in List)
			{
				tmp += string.Format (" {0},", val);
			}

			if(tmp.Length >1 )
				tmp = tmp.Remove(tmp.Length - 1, 1);
			return tmp;
		}

        
	}
}
