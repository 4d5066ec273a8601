/*
 * String-to-string dictionary over DictionaryBase, with an Add that overwrites, copies, binary
 * read and write, and a cursor walk through a shared enumerator. GetNextKey returns only keys and
 * GetNextAssoc returns keys with values. OnInsert, OnRemove and OnSet check only the key type.
 * OnValidate checks both key and value, so it is the check that rejects non-string values.
 */
using System;
using System.Collections;
using System.IO;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// DictionaryBase 를 이용한  Key 값에 대한 객체 맵입니다.
	/// key 값은 String 으로 되어 있습니다.
	/// value 값은 String 으로 되어 있습니다.
	/// </summary>
	public class String_Map : DictionaryBase
	{
		/// <summary>
		/// Shared by all walks on this instance. A new GetStartPosition replaces it, and editing
		/// the map mid-walk makes the next MoveNext throw.
		/// </summary>
		private IDictionaryEnumerator iEn;

		public string this[string key]
		{
			get { return (string)Dictionary[key]; }
			// The getter returns null for a missing key.
			set { Dictionary[key] = value; }
		}
		public System.Collections.ICollection Keys
		{
			get { return Dictionary.Keys; }
		}

		public System.Collections.ICollection Values
		{
			get { return Dictionary.Values; }
		}

		public void Add(string key, string value)
		{
			// Removing first makes Add replace an existing entry instead of throwing.
			if(Dictionary.Contains(key))
				Dictionary.Remove(key);
			Dictionary.Add(key, value);
		}

		public bool Contains(string key)
		{
			return Dictionary.Contains(key);
		}

		public void Remove(string key)
		{
			Dictionary.Remove(key);
		}
		/// <summary>
		/// Usage: for (pos = GetStartPosition(); pos != 0;) GetNextAssoc(ref pos, ref k, ref v). An
		/// empty map gives 0, so the loop body never runs.
		/// </summary>
		public int GetStartPosition()
		{
			if(Count == 0)
				return 0;
			iEn = Dictionary.GetEnumerator();
			iEn.Reset();
			return 1;
		}
		/// <summary>
		/// As in GetNextAssoc, rPos drops to 0 on the call that returns the last key.
		/// </summary>
		public void GetNextKey(ref int rPos, ref string Key)
		{
			if(iEn.MoveNext())
			{
				rPos = rPos + 1;
				Key = (string)iEn.Key;
				if(rPos > Count)
					rPos = 0;
			}
			else
				rPos = 0;
		}
		/// <summary>
		/// Example with 2 entries: the first call turns rPos 1 into 2 and the second turns it into
		/// 3, which exceeds Count, so it is set to 0.
		/// </summary>
		public void GetNextAssoc(ref int rPos, ref string Key, ref string Data)
		{
			if(iEn.MoveNext())
			{
				rPos = rPos + 1;
				Key = (string)iEn.Key;
				Data = (string)iEn.Value;
				if(rPos > Count)
					rPos = 0;
			}
			else
			{
				rPos = 0;
			}
		}

		/// <summary>
		/// Strings are immutable, so sharing them is enough for a copy. Entries are merged into
		/// this map, replacing duplicate keys, and the result is always true.
		/// </summary>
		public bool DeepCopy(String_Map map)
		{
			foreach(string key in map.Keys)
				Add(key,map[key]);
			return true;
		}

		public String_Map DeepCopy()
		{
			String_Map newMap = new String_Map();
			foreach(string key in Keys)
				newMap.Add(key, this[key]);
			return newMap;
		}

		/// <summary>
		/// Format: an Int32 count, then each key and value as BinaryWriter length-prefixed strings,
		/// matching Write.
		/// </summary>
		public static String_Map Read(BinaryReader myBinaryReader)
		{
			int mapCount=myBinaryReader.ReadInt32();

			String_Map map = new String_Map();
			string key;
			for(int i=0; i < mapCount; i++)
			{
				key = myBinaryReader.ReadString();
				map.Add(key,myBinaryReader.ReadString());
			}
			return map;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(this.Count);
			foreach(string key in this.Keys)
			{
				myBinaryWriter.Write(key);
				myBinaryWriter.Write(this[key]);
			}
		}
		//----Validation    
		protected override void OnInsert(Object key , Object value)
		{
			if(key.GetType() != System.Type.GetType("System.String"))
				throw new ArgumentException("key must be of type String.", "key");
		}

		protected override void OnRemove(Object key , Object value)
		{
			if(key.GetType() != System.Type.GetType("System.String"))
				throw new ArgumentException("key must be of type String.", "key");
		}

		protected override void OnSet(Object key , Object oldValue , Object newValue)
		{
			if(key.GetType() != System.Type.GetType("System.String"))
				throw new ArgumentException("key must be of type String.", "key");
		}

		protected override void OnValidate(Object key , Object value)
		{
			if (key.GetType() != System.Type.GetType("System.String"))
				throw new ArgumentException("key must be of type String.", "key");
			if (value.GetType() != System.Type.GetType("System.String"))
				throw new ArgumentException("value must be of type System.String.", "value");
		}
	}
}
