/*
 * Keeps an ordered, typed list of Key_List objects on top of CollectionBase, with deep copying and
 * binary reading and writing. The CollectionBase hooks reject any item whose runtime type is not
 * exactly Key_List, so derived types are refused too. Write stores the count and then each item in
 * order, and Read expects that same layout.
 */
using System;
using System.Collections;
using System.IO;

namespace BELSAZO.Common.Types
{
    public class KeyList_List : CollectionBase
    {
        public Key_List this[int index]
        {
            get { return ((Key_List)List[index]); }
            set { List[index] = value; }
        }

        public int Add(Key_List value)
        {
            return List.Add(value);
        }

        public int IndexOf(Key_List value)
        {
            return List.IndexOf(value);
        }

        public void Insert(int index, Key_List value)
        {
            List.Insert(index, value);
        }

        public void Remove(Key_List value)
        {
            List.Remove(value);
        }

        public bool Contains(Key_List value)
        {
            return List.Contains(value);
        }

        /// <summary>
        /// Appends copies of every item in listList after the items already here, without clearing
        /// first, and always returns true.
        /// </summary>
        public bool DeepCopy(KeyList_List	listList)
        {
            for (int i = 0; i < listList.Count; i++)
            {
                Key_List newList = new Key_List();
                newList.DeepCopy(listList[i]);
                this.Add(newList);
            }
            return true;
        }

        /// <summary>
        /// Returns a new list whose items come from each Key_List's own DeepCopy, in the same
        /// order.
        /// </summary>
        public KeyList_List DeepCopy()
        {
            KeyList_List	newList = new KeyList_List();
            for (int i = 0; i < List.Count; i++)
            {
                newList.Add(this [ i ].DeepCopy());
            }
            return newList;
        }
        public static KeyList_List Read(BinaryReader myBinaryReader)
        {
            // The leading Int32 count sets how many Key_List records are read, so the stream must
            // be positioned at data laid out by Write.
            int	nCount = myBinaryReader.ReadInt32();
            KeyList_List	newList = new KeyList_List ();
            for (int i = 0; i < nCount; i++)
            {
                newList.Add(Key_List.Read(myBinaryReader));
            }
            return newList;
        }
        public void Write(BinaryWriter myBinaryWriter)
        {
            myBinaryWriter.Write(List.Count);
            for (int i = 0; i < List.Count; i++)
            {
                this [ i ].Write(myBinaryWriter);
            }
        }
        #region CollectionBase override
        protected override void OnInsert(int index, Object value)
        {
            // Compares exact runtime types, so a derived type fails; a null value makes GetType
            // throw NullReferenceException before the comparison.
            if (value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
            }
        }
        protected override void OnRemove(int index, Object value)
        {
            if (value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.", "value");
            }
        }
        protected override void OnSet(int index, Object oldValue, Object newValue)
        {
            // Only the incoming value is checked; the value being replaced is not.
            if (newValue.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
            {
                throw new ArgumentException("newValue must be of type BELSAZO.Common.Types.Key_List.", "newValue");
            }
        }
        protected override void OnValidate(Object value)
        {
            if (value.GetType() != System.Type.GetType("BELSAZO.Common.Types.Key_List"))
            {
                throw new ArgumentException("value must be of type BELSAZO.Common.Types.Key_List.");
            }
        }
        #endregion

        public override string ToString()
        {
            // Joins items as " item," and then drops the final comma, e.g. items "a" and "b" give
            // " a, b"; an empty list gives an empty string.
            string	strResult = string.Empty;

            foreach(Key_List list in List)
            {
                strResult += string.Format(" {0},", list.ToString());
            }
            if (strResult.Length > 1)
                strResult = strResult.Remove(strResult.Length -1, 1);
            return strResult;
        }
    }
}
