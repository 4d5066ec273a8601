/*
 * Maps int keys to Point2D values on top of DictionaryBase. Add overwrites duplicates, and the
 * validation hooks admit only Int32 keys and values whose runtime type is exactly Point2D. A
 * shared enumerator walks the entries through GetStartPosition and then GetNextKey or
 * GetNextAssoc. GetKeys copies the keys into a Key_List. Read and Write use a count followed by
 * key and point pairs, leaving each point's bytes to Point2D's own Read and Write.
 */
using System;
using System.IO;

using BELSAZO.Common.Geometry2D;

using System.Collections;

namespace BELSAZO.Common.Types
{
	#region support for Point2d_map of polyline

	/// <summary>
	/// Summary description for Point2D_Map.
	/// </summary>
	public class Point2D_Map:System.Collections.DictionaryBase
	{
		#region public Point2D this[int key]  {get{}set{}} 
		public Point2D this[int key]
		{
			get 
			{
				
				return (Point2D)Dictionary[key];
			}
			set
			{
				
				Dictionary[key] = value;
			}

		}
		#endregion

		#region keys and values
		public System.Collections.ICollection Keys { get { return ( Dictionary.Keys ); } }

        public Key_List GetKeys()
        {
            Key_List list = new Key_List();
            // The list holds the keys in hash-table enumeration order, not sorted.
            foreach (int key in Keys)
            {
                list.Add(key);
            }
            return list;

        }
		public System.Collections.ICollection Values { get { return ( Dictionary.Values ); } }

		#endregion

		#region public void Add(int key,point2d value)
		public void Add(int key,Point2D value)
		{
			// Removing first makes Add replace an existing point instead of throwing on the
			// duplicate key.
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
			if( Count == 0) return 0;

			// The enumerator lives in a field, so only one walk can run at a time and a new start
			// discards the old position. Adding or removing entries during a walk makes the next
			// MoveNext throw.
			iEn = Dictionary.GetEnumerator();
			iEn.Reset();

			return 1;

		}
		#endregion

		#region key 만만 얻어오기 
		public void GetNextKey(ref int rPos, ref int Key) 
		{

			// rPos is expected to start at 1 from GetStartPosition. After k keys it is k+1, so it
			// passes Count, and drops to 0, on the call that returns the last key: with two keys
			// the caller sees 2 and then 0.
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

		public void GetNextAssoc(ref int rPos, ref int Key, ref Point2D Data)
		{
			
			// Counting works as in GetNextKey. When MoveNext fails, Key and Data keep their
			// previous values and only rPos becomes 0.
			if(iEn.MoveNext() )
			{
				rPos++;    // position increment
				Key = (int)iEn.Key;
				Data = (Point2D)iEn.Value;

				if( rPos > Count ) rPos = 0;
				
			}
			else rPos = 0;

		}
		#endregion

		/// <summary>
		/// Copies the Point2D values into this map, overwriting keys already present. Point2D is a
		/// struct, so each point stored is a copy.
		/// </summary>
		public bool DeepCopy( Point2D_Map map)
		{
			
			foreach(int i in map.Keys)
			{
				Add(i, map[i]);
			}
			return true;
		}

		/// <summary>
		/// Point2D is a struct, so the new map holds copies of the points.
		/// </summary>
		public Point2D_Map DeepCopy()
		{
			Point2D_Map map = new Point2D_Map();

			foreach(int i in Keys)
			{
				map.Add(i, this[i]);
			}
			return map;

		}

		#region MyRegion 
		public static Point2D_Map Read( BinaryReader myBinaryReader)
		{
            int iSize = myBinaryReader.ReadInt32();

            int key=0;
            Point2D_Map map = new Point2D_Map();
            for(int i=0;i<iSize;i++)
            {
                // Each key is followed by the point's own encoding, so this loop reads exactly the
                // count-then-pairs layout that Write produces.
                key = myBinaryReader.ReadInt32();
                
                map.Add(key, Point2D.Read(myBinaryReader));

            }

            return map;
		}

		public void Write(BinaryWriter myBinaryWriter)
		{
			myBinaryWriter.Write(Count);

			foreach(int key in Keys )
			{
				myBinaryWriter.Write(key);

				this[key].Write(myBinaryWriter);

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
				throw new ArgumentException("key must be of type Int32.", "key");		
			}
		}

		protected override void OnValidate (object key, object value)
		{
			Type keyType = System.Type.GetType("System.Int32");
			// OnValidate runs before OnInsert and OnSet, so every Add and indexer write reaches
			// this key and value check; a null value fails at value.GetType().
			if(key.GetType() != keyType)
			{
				throw new ArgumentException("key must be of type Int32.", "key");		
			}

			Type valueType = System.Type.GetType("BELSAZO.Common.Geometry2D.Point2D");
			if (value.GetType() != valueType)
			{
				throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Point2D.", "value");
			}
		}
	}
	#endregion
}
