/*
 * Maps int keys to strings on top of DictionaryBase, whose hooks here reject any key that is not a
 * boxed Int32 and any value that is not a string. Add overwrites an existing key instead of
 * failing. Enumeration follows a cursor protocol: GetStartPosition creates the shared enumerator,
 * then GetNextKey or GetNextAssoc is called while the position stays non-zero. Write and Read use
 * a count followed by key and string pairs.
 */
using System;
using System.IO;

using System.Collections;

namespace BELSAZO.Common.Types
{
	#region key_string map

	/// <summary>
	/// Summary description for Key_String_Map.
	/// </summary>
	public class Key_String_Map:System.Collections.DictionaryBase
	{
		#region public string this[int key]  {get{}set{}} 
		public String this[int key]
		{
			get 
			{
				
				return (string)Dictionary[key];
			}
			set
			{
				
				Dictionary[key] = value;
			}

		}
		#endregion

		#region keys and values
		public System.Collections.ICollection Keys { get { return ( Dictionary.Keys ); } }
		public System.Collections.ICollection Values { get { return ( Dictionary.Values ); } }

		#endregion

		#region public void Add(int key,string value)
		public void Add(int key,string value)
		{
			// Removing first turns a duplicate key into an overwrite, where a plain Dictionary.Add
			// would throw.
			if(Dictionary.Contains(key)) Dictionary.Remove(key);   
			Dictionary.Add(key,value);
		}

		#endregion

		#region public bool Contains(int key)
		public bool Contains(int key)
		{
			return Dictionary.Contains(key);
		}
		#endregion

		#region public void Remove(int key)
		public void Remove(int key)
		{
			Dictionary.Remove (key);
		}
		#endregion

		private System.Collections.IDictionaryEnumerator iEn;

		#region 초기화 메소드 
		public int GetStartPosition()
		{
			// On an empty map no enumerator is created, and 0 tells the caller not to call
			// GetNextKey or GetNextAssoc.
			if( Count == 0) return 0;

			iEn = Dictionary.GetEnumerator();
			iEn.Reset();

			return 1;

		}
		#endregion

		#region key 만만 얻어오기 
		/// <summary>
		/// rPos counts keys handed out and drops to 0 on the call that returns the last key, which
		/// is the caller's stop signal. Changing the map while walking makes MoveNext throw.
		/// </summary>
		public void GetNextKey(ref int rPos, ref int Key) 
		{

			if( iEn.MoveNext() ) 
			{
				rPos++;    // position increment
								
				Key = (int) iEn.Key;

				if( rPos > Count ) rPos = 0;
								
			} 
			else rPos = 0;
						
		}
		#endregion

		#region keyStrin 한쌍씩 얻어오기 

		public void GetNextAssoc(ref int rPos, ref int Key, ref string Data)
		{
			
			if(iEn.MoveNext() )
			{
				// Starting from 1, the position after k pairs is k+1, so it passes Count on the
				// last pair: with three entries the caller sees 2, then 3, then 0 together with
				// the third pair.
				rPos++;    // position increment
				Key = (int)iEn.Key;
				Data = (string)iEn.Value;

				if( rPos > Count ) rPos = 0;
				
			}
			else rPos = 0;

		}
		#endregion

		public bool DeepCopy( Key_String_Map map)
		{
			
			// Entries of the source overwrite equal keys here and other keys are kept. The strings
			// are shared, which is harmless because strings are immutable. The result is always
			// true.
			foreach(int i in map.Keys)
			{
				Add(i, map[i]);
			}
			return true;
		}

		public Key_String_Map DeepCopy()
		{
			Key_String_Map map = new Key_String_Map();

			foreach(int i in Keys)
			{
				map.Add(i, this[i]);
			}
			return map;

		}

		#region MyRegion 
		public static Key_String_Map Read( BinaryReader myBinaryReader)
		{
            int iSize = myBinaryReader.ReadInt32();

            int key = 0;
            Key_String_Map map = new Key_String_Map();
            for (int i = 0; i < iSize; i++)
            {
                // Duplicate keys in the stream collapse through Add, with the later string
                // winning.
                key = myBinaryReader.ReadInt32();

                map.Add(key, myBinaryReader.ReadString());

            }

            return map;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(Count);

			// Pairs are written in hash-table enumeration order, not sorted by key.
			foreach(int key in Keys )
			{
				myBinaryWriter.Write(key);

				myBinaryWriter.Write(this[key]);

			}
		}
		#endregion

		

		protected override void OnInsert (object key, object value)
		{
			Type keyType = System.Type.GetType("System.Int32");

			if(key.GetType() != keyType)
			{
				throw new ArgumentException("key must be of type Int32.", "key");		
			}
		}

		protected override void OnRemove (object key, object value)
		{
			Type keyType = System.Type.GetType("System.Int32");

			if(key.GetType() != keyType)
			{
				throw new ArgumentException("key must be of type Int32.", "key");		
			}
		}

		protected override void OnSet (object key, object oldValue, object newValue)
		{
			Type keyType = System.Type.GetType("System.Int32");
			if(key.GetType() != keyType)
			{
				throw new ArgumentException("key must be of type String.", "key");		
			}
		}

		protected override void OnValidate (object key, object value)
		{
			// DictionaryBase calls OnValidate before OnInsert and OnSet, so these checks run for
			// every Add and indexer write; a null value fails at value.GetType().
			Type keyType = System.Type.GetType("System.Int32");
			if(key.GetType() != keyType)
			{
				throw new ArgumentException("key must be of type Int32.", "key");		
			}

			Type valueType = System.Type.GetType("System.String");
			if (value.GetType() != valueType)
			{
				throw new ArgumentException("value must be of type System.String.", "value");
			}
		}
	}
	#endregion
}
