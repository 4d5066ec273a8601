/*
 * Keeps an ordered list of pairs, each a double with an attached object, and offers sorting,
 * near-duplicate removal, conversion to differences and tolerance-based lookup on the doubles. The
 * pairs are boxed private structs in an ArrayList, so changes to a pair go through SetDouble or
 * SetObject, which read a copy, change it and store it back. Optimize, IndexOfFloor and
 * IndexOfCeiling give duplicate, floor or ceiling meaning only on ascending values, as Sort leaves
 * them.
 */
using System;
using System.Collections;

using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common.Types
{
    /// <summary>
    /// double값과 object를 모든 list
    /// </summary>
    public class DoubleObjList
    {
        ArrayList objList;

        //------------------------------ Constructor
        public DoubleObjList()
        {
            objList=new ArrayList();
        }

        // Clone
        public DoubleObjList Clone()
        {
            DoubleObjList newObj = (DoubleObjList)MemberwiseClone();
            // ArrayList.Clone copies only references, so both lists share the boxed pairs and the
            // attached objects; the doubles still stay independent because SetDouble and SetObject
            // store a new box instead of changing the old one.
            newObj.objList=(ArrayList)objList.Clone();
            return newObj;
        }
        
        //------------------------------ Property
        public int Count { get {return objList.Count;} }
        public int LastIndex { get {return objList.Count-1;} }

        public double FirstDouble { get { return ((DoubleObj)objList[0]).doubleValue;} }
        public double EndDouble { get { return ((DoubleObj)objList[LastIndex]).doubleValue;} }
        public object FirstObject { get { return ((DoubleObj)objList[0]).objectValue;} }
        public object EndObject { get { return ((DoubleObj)objList[LastIndex]).objectValue;} }

        //------------------------------ Function
        public void AddDouble(double data){
            Add(data,null);
        }
        public void AddObject(object obj){
            // The double part defaults to 0, so pairs added this way keep their insertion order
            // through Sort.
            Add(0,obj);
        }
        public void Add(double data,object obj){
            objList.Add(new DoubleObj(data,obj));
        }

        public void Insert(int index, double data, object obj){
            objList.Insert(index,new DoubleObj(data,obj));
        }
        public bool Contain(object obj)
        {
            foreach (DoubleObj obj1 in objList)
            {
                // Equals is called on the argument, so a null argument throws
                // NullReferenceException.
                if (obj.Equals(obj1.objectValue))
                    return true;
            }
            return false;
        }
        public void RemoveAt(int index){
            objList.RemoveAt(index);
        }
        public void RemoveAll()
        {
            objList.Clear();
        }
        public void SetDouble(int index,double data){
            // DoubleObj is a struct, so this is an unboxed copy; without the write-back the change
            // would be lost.
            DoubleObj obj=(DoubleObj)objList[index];
            obj.doubleValue=data;
            objList[index]=obj;
        }
        public void SetObject(int index,object obj){
            DoubleObj doubleobj=(DoubleObj)objList[index];
            doubleobj.objectValue=obj;
            objList[index]=doubleobj;
        }
        public double GetDouble(int index){
            return ((DoubleObj)objList[index]).doubleValue;
        }
        public object GetObject(int index){
            return ((DoubleObj)objList[index]).objectValue;
        }
        public Point2D GetObjPoint2D(int index){
            return (Point2D)((DoubleObj)objList[index]).objectValue;
        }
        public double GetObjDouble(int index){
            // Unboxing needs the stored object to be exactly a double; a boxed int or float here
            // throws InvalidCastException.
            return (double)((DoubleObj)objList[index]).objectValue;
        }
        public int GetObjInt(int index){
            return (int)((DoubleObj)objList[index]).objectValue;
        }

        /// <summary>
        /// 인덱스가 커지는 방향으로 소트
        /// </summary>
        public void Sort()
        {
            for (int i = 1; i < Count; ++i)
            {
                DoubleObj doubleObj=(DoubleObj)objList[i];
                int j = i;
                // Insertion sort: larger predecessors shift right one slot, then the held pair
                // drops into the gap. The strict comparison keeps pairs with equal doubles in
                // their original order.
                for (; j > 0 && GetDouble(j-1)>doubleObj.doubleValue; j--)
                {
                    objList[j] = (DoubleObj)objList[j-1];
                }
                objList[j] = doubleObj;
            }
        }

        /// <summary>
        /// 인덱스가 커지는 방향으로 소트 (역순)
        /// </summary>
        public void SortReverse()
        {
            for (int i = 1; i < Count; ++i)
            {
                DoubleObj doubleObj=(DoubleObj)objList[i];
                int j = i;
                for (; j > 0 && GetDouble(j-1)<doubleObj.doubleValue; j--)
                {
                    objList[j] = (DoubleObj)objList[j - 1];
                }
                objList[j] = doubleObj;
            }
        }

        /// <summary>
        /// 값이 동일한 것 제거
        /// </summary>
        public void Optimize(double epsilon)
        {
            for (int i = 1; i < Count; i++)
            {
                if(Math.Abs(GetDouble(i)-GetDouble(i-1))<epsilon){
                    // After a removal i steps back, so the next value is compared with the same
                    // kept predecessor: with epsilon 0.0001, the values 1.0, 1.00005, 1.00009
                    // shrink to 1.0. Only neighbours are compared.
                    RemoveAt(i);
                    i--;
                }
            }
        }

        /// <summary>
        /// 값을 잔차로 변경
        /// </summary>
        /// <param name="isSetNext">뒤의 값을 변경</param>
        public void ConvertValue2Delta(bool isSetNext)
        {
            if (isSetNext)
            {
                // Walking backwards keeps GetDouble(i-1) at its original value when delta i is
                // formed: 1, 4, 9 becomes 1, 3, 5 and then 3, 5 once the first pair is removed, so
                // each delta keeps the object of its later element.
                for (int i = LastIndex; i > 0; i--)
                {
                    double delta = GetDouble(i) - GetDouble(i-1);
                    SetDouble(i, delta);
                }
                if (Count > 0) RemoveAt(0);
            }
            else
            {
                // Walking forwards leaves GetDouble(i+1) unchanged: 1, 4, 9 becomes 3, 5, 9, then
                // 3, 5, so each delta keeps the object of its earlier element. On an empty list
                // both loops are skipped and nothing is removed.
                for (int i = 0; i < LastIndex; i++)
                {
                    double delta = GetDouble(i + 1) - GetDouble(i);
                    SetDouble(i, delta);
                }
                if (Count > 0) RemoveAt(LastIndex);
            }
        }

        public int IndexOf(double doubleValue, double epsilon)
        {
            for (int i = 0; i < objList.Count; i++)
            {
                if( Math.Abs(GetDouble(i)-doubleValue)<epsilon ) return i;
            }
            return -1;
        }

        public int IndexOfNear(double doubleValue)
        {
            // The first element seeds the minimum and ties keep the earlier index. An empty list
            // also returns 0, the same as a match at index 0.
            int index = 0; double minDif = 0;
            for (int i = 0; i < objList.Count; i++)
            {
                double dif = Math.Abs(GetDouble(i) - doubleValue);
                if (i == 0 || dif < minDif) { minDif = dif; index = i; }
            }
            return index;
        }

        public int IndexOfFloor(double doubleValue)
        {
            double epsilon = 0.0001;
            // Scanning from the end returns the last index at or below the target plus 0.0001. On
            // ascending 1, 2, 3 with target 2.5 that is index 1.
            for (int i = objList.Count - 1; i >= 0; i--)
            {
                if (GetDouble(i) <= doubleValue + epsilon) return i;
            }
            return -1;
        }

        public int IndexOfCeiling(double doubleValue)
        {
            double epsilon = 0.0001;
            // Returns the first index at or above the target minus 0.0001. On ascending 1, 2, 3
            // with target 2.5 that is index 2, and it is -1 when every value is smaller.
            for (int i = 0; i < objList.Count; i++)
            {
                if (GetDouble(i) >= doubleValue - epsilon) return i;
            }
            return -1;
        }

        public void Offset( double dist )
        {
            for (int i = 0; i < objList.Count; i++)
            {
                SetDouble(i, GetDouble(i) + dist);
            }
        }

        //.. helper class
        private struct DoubleObj{
            public double   doubleValue;
            public object   objectValue;
            public DoubleObj(double data, object obj){
                doubleValue=data;
                objectValue=obj;
            }
        }
    }
}
