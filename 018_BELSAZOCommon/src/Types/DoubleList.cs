/*
 * Wraps an ArrayList of boxed doubles and exposes it as a typed list for XML serialization, binary
 * reading and writing, and parsing from text. Add and AddList append unconditionally by default,
 * or skip a value lying within a tolerance of an existing one when enforcement is off. FirstValue,
 * EndValue and the min and max properties index the list directly and throw on an empty one.
 * Equality goes through ToString, which prints every value with six decimals, so Equals,
 * GetHashCode and the == and != operators all agree on that text.
 */
using System.Xml.Serialization;
using BELSAZO.Common.Util;
using System.Collections;
using System;
using System.IO;
namespace BELSAZO.Common.Types
{
    /// <summary>
    /// double의 일차원 배열
    /// </summary>
    public class DoubleList
    {
        /// <summary>
        /// Default closeness used when Add is called with enforcement off.
        /// </summary>
        public const double tolerance = 1.0E-06;
        ArrayList arrayList;//List of double..

        /// <summary>
        /// Public so XmlSerializer can write the list with each element named double; the setter
        /// replaces the backing list itself.
        /// </summary>
        [XmlArrayItem(ElementName = "double", Type = typeof(double))]
        public ArrayList doubleList
        {
            get { return arrayList; }
            set { arrayList = value; }
        }

        public DoubleList()
        {
            this.arrayList = new ArrayList();
        }
        public DoubleList(ArrayList list)
        {
            this.arrayList = new ArrayList();
            ReadArrayList(list);
        }
        public DoubleList(double[] list)
        {
            arrayList = new ArrayList();
            for (int i = 0; i < list.Length; i++)
                arrayList.Add(list[i]);
        }

        public void Add(double doubleValue)
        {
            this.Add(doubleValue, true);
        }
        public void Add(double doubleValue, bool bEnforce)
        {
            this.Add(doubleValue, bEnforce, tolerance);
        }
        public void Add(double doubleValue, bool bEnforce, double tol)
        {
            // addable ends up true when some stored value lies within tol, and only then is the
            // new value dropped. With [1.0], adding 1.0000005 without enforcement is skipped,
            // since the gap 5e-7 is below 1e-6.
            bool addable = false;
            if (bEnforce)
            {
                arrayList.Add(doubleValue);
                return;
            }
            foreach (double d in arrayList)
                if (Math.Abs(d - doubleValue) < tol)
                    addable = true;
            if (!addable)
                arrayList.Add(doubleValue);
        }
        public void AddList(DoubleList addList)
        {
            this.AddList(addList, true);
        }
        public void AddList(ArrayList addList)
        {
            // Convert unboxes each element as double, so the ArrayList must hold boxed doubles; a
            // boxed int fails the cast.
            this.AddList(DoubleList.Convert(addList), true);
        }
        public void AddList(DoubleList addList, bool enforce)
        {
            if (addList == null)
                return;
            // Each value goes through Add, so with enforce false, values within the default
            // tolerance are dropped, including ones repeated inside addList itself.
            for (int ii = addList.Count, i = 0; i < ii; i++)
            {
                this.Add(addList[i], enforce);
            }
        }
        public void AddList(ArrayList addList, bool enforce)
        {
            this.AddList(DoubleList.Convert(addList), enforce);
        }
        public void AddList(double[] array, bool enforce)
        {
            if (array == null)
                return;
            for (int ii = array.Length, i = 0; i < ii; i++)
            {
                this.Add(array[i], enforce);
            }
        }
        public void AddList(double[] array)
        {
            AddList(array, true);
        }

        public void Insert(int index, double doubleValue)
        {
            arrayList.Insert(index, doubleValue);
        }
        public void Remove(double doubleValue)
        {
            // ArrayList.Remove matches exactly and removes only the first occurrence; no tolerance
            // applies.
            arrayList.Remove(doubleValue);
        }
        public void RemoveAll()
        {
            arrayList.Clear();
        }
        public bool RemoveAt(int index)
        {
            // Returns false for an out-of-range index instead of throwing.
            if (index < 0 || index >= doubleList.Count)
                return false;
            arrayList.RemoveAt(index);
            return true;
        }
        /// <summary>
        /// Growing pads with zeros.
        /// </summary>
        public void SetSize(int size)
        {
            // Growing adds 0.0 at the end and shrinking drops values from the end: with 3 values,
            // SetSize(5) appends two zeros and SetSize(1) removes the last two.
            int diff = size - arrayList.Count;
            if (diff > 0)
                for (int i = 0; i < diff; i++)
                    arrayList.Add(0.0);
            else
                for (int i = 0; i < Math.Abs(diff); i++)
                    arrayList.RemoveAt(Count -1);
        }
        public int GetSize()
        {
            return arrayList.Count;
        }
        public void InsertAt(int index, double val)
        {
            arrayList.Insert(index, val);
        }

        public void RemoveDuplicateValue()
        {
            DoubleList tempList = new DoubleList();
            int ii = Count;
            // Keeps the first occurrence of each exact value, in order. Unlike Add with
            // enforcement off, 1.0 and 1.0000001 both stay.
            for (int i = 0; i < ii; i++)
                if (!(tempList.doubleList.Contains(this.doubleList[i])))
                    tempList.Add((double)this.doubleList[i]);
            
            this.RemoveAll();
            for (int i = 0; i < tempList.Count; i++)
                this.Add(tempList[i]);
        }

        /// <summary>Generate new DoubleList instance by repeating value</summary>
        /// <param name="repeat">number of repeat</param>
        /// <param name="val">repeated value</param>
        /// <returns></returns>
        public static DoubleList Repeat(int repeat, double val)
        {
            // A repeat count of zero or less gives an empty list.
            DoubleList list = new DoubleList();
            for (int i = 0; i < repeat; i++)
                list.Add(val, true);
            return list;
        }
        /// <summary>implicitly converts an ArrayList into DoubleList instance</summary>
        /// <param name="list">instance of ArrayList</param>
        /// <returns>new DoubleList instance</returns>
        public static DoubleList Convert(ArrayList list)
        {
            DoubleList newObj = new DoubleList();
            for (int i = 0; i < list.Count; i++)
                newObj.Add((double)list[i], true);
            return newObj.Clone();
        }

        /// <summary>
        /// returns the ArrayList instance
        /// </summary>
        /// <returns>the ArrayList instance</returns>
        public ArrayList ConvertToArrayList()
        {
            // Returns the backing list itself, so changes made through it show up in this
            // DoubleList.
            return this.arrayList;
        }
        /// <summary>
        /// returns an instance of array of doubles
        /// </summary>
        /// <returns>array of doubles</returns>
        public double[] ConvertToDoubleArray()
        {
            // Builds a new double array; each stored element must be a boxed double for the typed
            // copy to succeed.
            return (double[])arrayList.ToArray(typeof(double));
        }
        public void Sort()
        {
            double temp = 0;
            // For each position ii, later values are scanned from the end and swapped in whenever
            // smaller, so ii ends up holding the smallest remaining value. The result is
            // ascending, after O(n²) comparisons.
            for (int ii = 0; ii < arrayList.Count; ii++)
            {
                for (int jj = arrayList.Count - 1; jj > ii; jj--)
                {
                    if ((double)arrayList[ii] > (double)arrayList[jj])
                    {
                        temp = (double)arrayList[ii];
                        arrayList[ii] = arrayList[jj];
                        arrayList[jj] = temp;
                    }
                }
            }
        }
        public void SortReverse()
        {
            Sort();
            // An ascending sort followed by a reversal gives descending order.
            doubleList.Reverse();
        }
        public static DoubleList Read(BinaryReader myBinaryReader)
        {
            // The format matches Write: an Int32 count followed by that many doubles. Values are
            // added with enforcement on, so repeats survive a round trip.
            int itemCount = myBinaryReader.ReadInt32();
            DoubleList doubleList = new DoubleList();
            for (int i = 0; i < itemCount; i++)
            {
                doubleList.Add(myBinaryReader.ReadDouble());
            }

            return doubleList;
        }
        public void Write(BinaryWriter myBinaryWriter)
        {
            myBinaryWriter.Write(Count);
            for (int i = 0; i < Count; i++)
            {
                myBinaryWriter.Write((double)this[i]);
            }
        }
        
        public bool IsValid()
        {
            if (arrayList.Count > 0)
                return true;
            return false;
        }


        #region some properties
        public int Count
        {
            get { return doubleList.Count; }
        }

        public int LastIndex
        {
            get { return Count-1; }
        }

        /// <summary>
        /// returns the element of specified index
        /// </summary>
        public double this[int index]
        {
            get
            {
                // Only the upper bound is checked here; a negative index reaches the ArrayList,
                // which throws its own exception.
                if (index >= doubleList.Count) throw new Exception("Out of range");
                return (double)arrayList[index];
            }
            set
            {
                if (index >= doubleList.Count) throw new Exception("Out of range");
                arrayList[index] = value;;
            }
        }
        /// <summary>
        /// returns the element of first index
        /// </summary>
        public double FirstValue
        {
            get
            {
                return (double)arrayList[0];
            }
        }
        /// <summary>
        /// returns the element of last index
        /// </summary>
        public double EndValue
        {
            get
            {
                return (double)arrayList[(arrayList.Count - 1)];
            }
        }
        /// <summary>
        /// returns the maximum value in the double[] instance
        /// </summary>
        public double Max{get{
            double max = this.FirstValue;
            foreach (double d in arrayList)
                if (d > max)
                    max = d;
            return max;
        }}
        /// <summary>
        /// returns the minimum value in the double[] instance
        /// </summary>
        public double Min{get{
            double min = this.FirstValue;
            foreach (double d in arrayList)
                if (d < min)
                    min = d;
            return min;
        }}
        /// <summary>
        /// returns the maximum value in the double[] instance
        /// </summary>
        public double AbsMax{get{
            // Compares magnitudes but returns the signed value: for [3, -5] the result is -5. Ties
            // keep the earlier value.
            double max = this.FirstValue;
            foreach (double d in arrayList)
                if (Math.Abs(d) > Math.Abs(max))
                    max = d;
            return max;
        }}
        /// <summary>
        /// returns the minimum value in the double[] instance
        /// </summary>
        public double AbsMin{get{
            double min = this.FirstValue;
            foreach (double d in arrayList)
                if (Math.Abs(d) < Math.Abs(min))
                    min = d;
            return min;
        }}
        /// <summary>
        /// returns the sum of values in the arrayList
        /// </summary>
        public double Sum{get{
                // An empty list sums to 0, unlike Max and Min, which need a first value.
                double sum = 0;
                foreach (double d in arrayList)
                    sum+=d;
                return sum;
        }}
        #endregion


        #region some Behaviors
        /// <summary>
        /// returns a simple string description
        /// </summary>
        /// <returns></returns>
        public string ToSimpleString()
        {
            return ToSimpleString(1);
        }
        /// <summary>
        /// returns a simple string description with post-dividing by the given double value
        /// </summary>
        /// <param name="DivideScale"></param>
        /// <returns></returns>
        public string ToSimpleString(double DivideScale)
        {
            // Runs of equal adjacent texts collapse to count@value. For [100, 100, 200] with
            // DivideScale 100, the first 1 starts a run and the second raises the count to 2,
            // rewriting the entry as 2@1. Then 2 starts a new entry, giving 2@1,2.
            string s = "";
            string temp1;
            string temp2 = "";
            ArrayList values = new ArrayList();
            int methodIndex = 1;

            for (int i = 0; i < Count; i++)
            {
                // The comparison is on the text after division, so values that print alike form
                // one run. Equal values that are not adjacent are not merged.
                temp1 = ((this[i] / DivideScale)).ToString();
                if (temp1 == temp2)
                {
                    methodIndex++;
                }
                else
                {
                    methodIndex = 1;
                    values.Add(temp1);
                }
                if (methodIndex > 1)
                    values[values.Count - 1] = string.Format("{0}@{1}", methodIndex, temp1);

                temp2 = temp1;
            }

            for (int i = 0; i < values.Count - 1; i++)
            {
                s += (string)values[i] + ",";
            }
            // Indexes values.Count - 1 only when a value was collected, so an empty list gives "".
            if (values.Count > 0)
                s += (string)values[values.Count - 1];
            return s;
        }
        /// <summary>multiply the given value to all the valid values</summary>
        /// <param name="scale">the ScaleFactor Value</param>
        public void ScaleTransform(double scale)
        {
            for (int i = 0; i < arrayList.Count; i++)
                arrayList[i] = (double)arrayList[i] * scale;
        }
        /// <summary>This will translate the instance upon given distance value</summary>
        /// <param name="dist">the translating distance</param>
        public void Offset(double dist)
        {
            for (int i = 0; i < arrayList.Count; i++)
                arrayList[i] = (double)arrayList[i] + dist;
        }
        /// <summary>Parse the ArrayList</summary>
        /// <param name="arrList">the ArrayList instance to be parsed</param>
        public void ReadArrayList(ArrayList arrList)
        {
            this.arrayList.Clear();
            for (int i = 0; i < arrList.Count; i++)
            {
                try
                {
                    // Each element is parsed from its ToString text with Double.Parse. Null
                    // elements and text that fails to parse become -1E+10, so each input element
                    // keeps a matching position.
                    string s = arrList[i] == null ? null : arrList[i].ToString();
                    double d = Double.Parse(s);
                    this.arrayList.Add(d);
                }
                catch (FormatException)
                {
                    this.arrayList.Add(-1E+10);
                }
                catch (ArgumentNullException)
                {
                    this.arrayList.Add(-1E+10);
                }
            }
        }
        /// <summary>set the content of the list</summary>
        /// <param name="listText">list description</param>
        public void ReadString(string listText)
        {
            // Replaces the backing list with the parser's result rather than adding to it.
            arrayList = StringParserBase.Parse(listText);
        }
        public void ReadString(string listText, double scale)
        {
            arrayList = StringParserBase.Parse(listText, scale);
        }
        /// <summary>returns the duplicated instance of DoubleList</summary>
        /// <returns>the duplicated instance of DoubleList</returns>
        public DoubleList Clone()
        {
            // Boxed doubles cannot change in place, so sharing them still gives an independent
            // list: setting an element in one list replaces its box and leaves the other list
            // alone.
            DoubleList list = new DoubleList();
            for (int i = 0; i < this.arrayList.Count; i++)
            {
                list.arrayList.Add(this.arrayList[i]);
            }
            return list;
        }
        /// <summary>reverses the values in this list</summary>
        /// <returns>the reversed instance</returns>
        public DoubleList Reverse()
        {
            // Reverses in place and returns this same instance, not a copy.
            arrayList.Reverse();
            return this;
        }
        /// <summary>returns true if all contained values are the same with instance value</summary>
        /// <param name="o">the instance to be compared with</param>
        /// <returns>true if all contained values are the same</returns>
        public override bool Equals(object o)
        {
            if (o == null) return false;
            DoubleList objDoubleList;

            // Requires the exact DoubleList type, so an instance of a derived type never compares
            // equal.
            if (o.GetType() == typeof(DoubleList))
            {
                objDoubleList = (DoubleList)o;
            }
            else
                return false;

            // Compares hashes of the six-decimal text, so 1.0000001 and 1.0000002 both print as
            // 1.000000, and lists differing only there count as equal.
            if (this.GetHashCode() == objDoubleList.GetHashCode())
                return true;

            return false;
        }

        /// <summary>
        /// Returns true when at least one argument is null, setting equal only if both are null.
        /// Returns false for two non-null values, leaving the caller to call Equals, so the
        /// operators never call Equals on a null list.
        /// </summary>
        static bool nullEquals(object o1, object o2, out bool equal)
        {
            equal = false;
            if (o1 != null && o2 != null)
                return false;
            if (o1 == null && o2 == null)
                equal = true;
            if (o1 == null && o2 != null || o1 != null && o2 == null)
                equal = false;
            return true;
        }
        public static bool operator ==(DoubleList list1, DoubleList list2)
        {
            bool isEqual;
            if (nullEquals(list1, list2, out isEqual))
                return isEqual;
            return list1.Equals(list2);
        }
        public static bool operator !=(DoubleList list1, DoubleList list2)
        {
            bool isEqual;
            if (nullEquals(list1, list2, out isEqual))
                return !isEqual;
            return !list1.Equals(list2);
        }

        public override int GetHashCode()
        {
            // Derived from ToString, so it changes whenever a value changes; a list used as a hash
            // key must not be edited.
            return ToString().GetHashCode();
        }

        public override string ToString()
        {
            string s = "";
            for (int i = 0; i < this.doubleList.Count; i++)
                s += (((double)this.doubleList[i])).ToString("F6");
            return "DoubleList:"+s;
        }
        #endregion


    }
}
