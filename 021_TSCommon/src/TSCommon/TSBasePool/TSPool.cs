/*
 * An integer-keyed store of ObjectData built on DictionaryBase. Add chooses each key itself, and
 * reading follows a cursor style: GetStartPosition opens an enumerator, then repeated GetNextAssoc
 * calls return values until the position drops to 0. Only one walk can run at a time, because
 * every walk uses the same enumerator field.
 */
using System;
using System.Collections;

namespace TSCommon.TSBasePool
{
    public class TSPool : DictionaryBase
    {
        /// <summary>
        /// Reading a missing key gives null rather than throwing, because DictionaryBase's inner
        /// Hashtable returns null; assigning adds the key or replaces its value.
        /// </summary>
        public ObjectData this[int key] 
        {
            get { return (ObjectData)Dictionary[key]; }
            set { Dictionary[key] = value; }
        }

        public bool Contains(int key)
        {
            return Dictionary.Contains(key);
        }

        private ICollection Keys
        {
            get { return Dictionary.Keys; }
        }

        public ICollection Values
        {
            get { return Dictionary.Values; }  
        }

        public void Add (ObjectData value)
        {
            // Each value goes under the next free integer key, which the walk reads back as an
            // int.
            int key = this.Count;
            // With keys 0, 1 and 3, Count is 3, so the search starts at 3, finds it taken and
            // settles on 4.
            while (Dictionary.Contains(key))
            {
                key++;
            }
            
            Dictionary.Add(key, value);
        }

        /// <summary>
        /// Set only by GetStartPosition; adding or removing entries during a walk makes MoveNext
        /// throw InvalidOperationException.
        /// </summary>
        private IDictionaryEnumerator iEn;

        /// <summary>
        /// Returns 0 for an empty pool without creating an enumerator, otherwise 1; this value is
        /// the rPos to pass to GetNextAssoc, which needs the enumerator set here first.
        /// </summary>
        public int GetStartPosition()
        {
            if (this.Count == 0)
            {
                return 0;
            }
            iEn = Dictionary.GetEnumerator();
            iEn.Reset();
            return 1;
        }

        /// <summary>
        /// rPos rises by one per value, and values come in hash order rather than insertion order.
        /// With three values, rPos moves from 1 to 2, 3 and then 4, which exceeds Count and is
        /// reset to 0 as the last value is returned, so a loop that runs while rPos is nonzero
        /// stops after exactly three values. Once the enumerator is exhausted, rPos is 0 and the
        /// result is null.
        /// </summary>
        public ObjectData GetNextAssoc(ref int rPos)
        {
            if (iEn.MoveNext())
            {
                rPos = rPos + 1;
                int key = (int)iEn.Key;  

                if (rPos > this.Count)
                {
                    rPos = 0;
                }
                return (ObjectData)iEn.Value;
            }
            rPos = 0;
            return null;
               
        }

        /// <summary>
        /// Same walk, but also returns each value's key; at the end Key is 0, which can also be a
        /// real key, so the null result is the one to test.
        /// </summary>
        public ObjectData GetNextAssoc(ref int rPos, out int Key)
        {
            if (iEn.MoveNext())
            {
                rPos = rPos + 1;
                Key = (int)iEn.Key;
               
                if (rPos > this.Count)
                {
                    rPos = 0;
                }
                return (ObjectData)iEn.Value;
            }

            rPos = 0;
            Key = 0;
            return null;
        }      
    }
}
