/*
 * Maps int keys to Polyline2D values on top of DictionaryBase, and the On* overrides reject any
 * key that is not exactly Int32 and any value that is not exactly Polyline2D. Add replaces an
 * existing entry instead of throwing. GetStartPosition and GetNextAssoc walk the entries through
 * one shared enumerator field and a position counter that drops to 0 after the last entry.
 * DeepCopy clones each polyline with its copy constructor, and Read and Write use a count followed
 * by key and polyline pairs.
 */
using BELSAZO.Common.Geometry2D;
using System;
using System.Collections;
using System.IO;

namespace BELSAZO.Common.Types
{
    public class Polyline2DMap : DictionaryBase
    {
        /// <summary>
        /// Set only by GetStartPosition, which must therefore be called on a non-empty map before
        /// GetNextAssoc.
        /// </summary>
        IDictionaryEnumerator iEn;  
        public Polyline2D this[int key]
        {
            get { return (Polyline2D)Dictionary[key]; }
            set { Dictionary[key] = value; }
        }
        public ICollection Keys { get { return Dictionary.Keys; } }
        public ICollection Values { get { return Dictionary.Values; } }
        public void Add(int key, Polyline2D value)
        {
            // Removing first lets a repeated key overwrite its entry instead of throwing, as the
            // underlying Hashtable's Add would.
            if (Dictionary.Contains(key)) { Dictionary.Remove(key); }
            Dictionary.Add(key, value);
        }
        public bool Contains(int key) { return Dictionary.Contains(key); }
        public void Remove(int key) { Dictionary.Remove(key); }
        public int GetStartPosition()
        {
            // 0 marks an empty map and tells the caller to skip GetNextAssoc; 1 is the first
            // position.
            if (Count == 0) return 0;
            iEn = Dictionary.GetEnumerator();
            iEn.Reset();
            return 1;
        }
        public void GetNextAssoc(ref int rPos, ref int Key, ref Polyline2D Data)
        {
            if (iEn.MoveNext() == true)
            {
                rPos++;
                Key = (int)iEn.Key;
                Data = (Polyline2D)iEn.Value;
                // The position runs one ahead of the entries returned, so it passes Count as soon
                // as the last entry is handed out; e.g. with 2 entries rPos goes 1, 2, then 3,
                // which becomes 0 while the second entry is still returned.
                if (rPos > this.Count)
                {
                    rPos = 0;
                }
            }
            else
            {
                // Reached when GetNextAssoc is called again after the last entry.
                rPos = 0;
            }
        }
        public bool DeepCopy(Polyline2DMap map)
        {
            // Merges into this map without clearing it; keys already present are replaced by the
            // copies, and the result is always true.
            foreach (int key in map.Keys)
            {
                Polyline2D _val = new Polyline2D(map[key]);
                this.Add(key, _val);
            }
            return true;
        }
        public Polyline2DMap DeepCopy()
        {
            Polyline2DMap map = new Polyline2DMap();
            foreach (int key in this.Keys)
            {
                Polyline2D _val = new Polyline2D(this[key]);
                map.Add(key, _val);
            }
            return map;
        }
        public static Polyline2DMap Read(BinaryReader myBinaryReader)
        {
            // Format: an Int32 count, then for each entry an Int32 key followed by the polyline's
            // own data; a key repeated in the stream replaces the earlier entry through Add.
            int count = myBinaryReader.ReadInt32();
            Polyline2DMap map = new Polyline2DMap();
            for (int i = 0; i < count; i++)
            {
                int key = myBinaryReader.ReadInt32();
                map.Add(key, Polyline2D.Read(myBinaryReader));
            }
            return map;
        }
        public void Write(BinaryWriter myBinaryWriter)
        {
            // Count is written as Int32, so Read can take it back with ReadInt32.
            myBinaryWriter.Write(this.Count);
            foreach (int key in this.Keys)
            {
                myBinaryWriter.Write(key);
                this[key].Write(myBinaryWriter);
            }
        }
        protected override void OnInsert(Object key, Object value)
        {
            if (key.GetType() != Type.GetType("System.Int32"))
            {
                throw new ArgumentException("key must be of type Int32.", "key");
            }
            // An exact type comparison, so subclasses of Polyline2D are rejected too.
            if (value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.", "value");
            }
        }

        protected override void OnRemove(Object key, Object value)
        {
            if (key.GetType() != Type.GetType("System.Int32"))
            {
                throw new ArgumentException("key must be of type Int32.", "key");
            }
            if (value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.", "value");
            }
        }
        protected override void OnSet(Object key, Object oldValue, Object newValue)
        {
            if (key.GetType() != Type.GetType("System.Int32"))
            {
                throw new ArgumentException("key must be of type Int32.", "key");
            }
            // The old value is null when the indexer adds a new key, so it is checked only when
            // present.
            if (oldValue != null && oldValue.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.", "value");
            }
            if (newValue.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.", "value");
            }
        }

        /// <summary>
        /// DictionaryBase also runs this on Add, Remove and indexer set, so those calls check the
        /// types twice.
        /// </summary>
        protected override void OnValidate(Object key, Object value)
        {
            if (key.GetType() != Type.GetType("System.Int32"))
            {
                throw new ArgumentException("key must be of type Int32.", "key");
            }
            if (value.GetType() != Type.GetType("BELSAZO.Common.Geometry2D.Polyline2D"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Geometry2D.Polyline2D.", "value");
            }
        }
    }
}
