/*
 * Int-keyed dictionary of Key_List values built on DictionaryBase, with an Add that overwrites,
 * deep copies, binary read and write, and a cursor-style walk. GetStartPosition creates the shared
 * iEn enumerator and returns 1, or 0 when the map is empty. GetNextAssoc is then called while the
 * position is not zero. The validation hooks reject keys that are not exactly Int32 and values
 * that are not exactly Key_List.
 */
using System;
using System.Collections;
using System.IO;
using System.Security.Permissions;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// DictionaryBase 를 이용한  Key 값에 대한 객체 맵입니다.
	/// key 값은 Int32(int)로 되어 있습니다.
	/// value 값은 Key_List로 되어 있습니다.
	/// </summary>
	public class KeyList_Map : DictionaryBase
	{
		/// <summary>
		/// One enumerator per instance: starting a walk replaces any walk in progress, and changing
		/// the map during a walk makes the next MoveNext throw.
		/// </summary>
		private IDictionaryEnumerator iEn;

		public Key_List this[int key]
		{
			// The getter returns null for a missing key. The setter adds or replaces, going
			// through OnValidate and OnSet.
			get { return (Key_List)Dictionary[key]; }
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

		public void Add(int key, Key_List value)
		{
			// Removing the key first lets Add overwrite instead of throwing on a duplicate key.
			if(Dictionary.Contains(key))
				Dictionary.Remove(key);
			Dictionary.Add(key, value);
		}

		public bool Contains(int key)
		{
			return Dictionary.Contains(key);
		}

		public void Remove(int key)
		{
			Dictionary.Remove(key);
		}
		public int GetStartPosition()
		{
			if(Count == 0)
				return 0;
			iEn = Dictionary.GetEnumerator();
			iEn.Reset();
			return 1;
		}
		/// <summary>
		/// Requires GetStartPosition first, since iEn is null until then. rPos drops to 0 on the
		/// call that returns the last entry. Example with 3 entries: rPos goes 1 → 2 → 3 → 4, and 4
		/// exceeds Count, so it becomes 0, and a loop on rPos != 0 visits all three.
		/// </summary>
		public void GetNextAssoc(ref int rPos, ref int Key, ref Key_List Data)
		{
			if(iEn.MoveNext())
			{
				rPos = rPos + 1;
				Key = (int)iEn.Key;
				Data = (Key_List)iEn.Value;
				if(rPos > Count)
					rPos = 0;
			}
			else
			{
				rPos = 0;
			}
		}

		/// <summary>
		/// Merges into this map: keys in both are replaced by fresh Key_List copies and other
		/// existing keys stay. Always returns true.
		/// </summary>
		public bool DeepCopy(KeyList_Map map)
		{
			foreach(int key in map.Keys)
			{
				Key_List list = new Key_List();
				list.DeepCopy(map[key]);
				Add(key, list);
			}
			
			return true;
		}
		
		public KeyList_Map DeepCopy()
		{
			KeyList_Map newMap = new KeyList_Map();
			foreach(int key in Keys)
				newMap.Add(key, this[key].DeepCopy() );
			return newMap;
		}

		/// <summary>
		/// Format: an Int32 count, then for each entry an Int32 key followed by the list as
		/// Key_List.Read expects. Write emits entries in hashtable order.
		/// </summary>
		public static KeyList_Map Read(BinaryReader myBinaryReader)
		{
			int mapCount=myBinaryReader.ReadInt32();

			KeyList_Map map = new KeyList_Map();
			int key;
			for(int i=0; i < mapCount; i++)
			{
				key = myBinaryReader.ReadInt32();
				map.Add(key,Key_List.Read(myBinaryReader));
			}
			return map;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(this.Count);
			foreach(int key in this.Keys)
			{
				myBinaryWriter.Write(key);
				this[key].Write(myBinaryWriter);
			}
		}

		//----Validation    
		protected override void OnInsert(Object key , Object value)
		{
			// The checks compare exact runtime types, so subclasses of Key_List are rejected, and
			// a null value throws NullReferenceException from GetType.
			if(key.GetType() != System.Type.GetType("System.Int32"))
				throw new ArgumentException("key must be of type Int32.", "key");
			if(value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
				throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");

		}

		protected override void OnRemove(Object key , Object value)
		{
			if(key.GetType() != System.Type.GetType("System.Int32"))
				throw new ArgumentException("key must be of type Int32.", "key");
			if(value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
				throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
		}

		protected override void OnSet(Object key , Object oldValue , Object newValue)
		{
			if(key.GetType() != System.Type.GetType("System.Int32"))
				throw new ArgumentException("key must be of type Int32.", "key");
			// oldValue is null when the indexer setter adds a new key, so null is allowed here.
			if(oldValue != null && oldValue.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
				throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
			if(newValue.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
				throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
		}

		protected override void OnValidate(Object key , Object value)
		{
			if (key.GetType() != System.Type.GetType("System.Int32"))
				throw new ArgumentException("key must be of type Int32.", "key");
			if (value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
				throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
		}
	}
}
