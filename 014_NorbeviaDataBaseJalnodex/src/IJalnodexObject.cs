using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// Base of every model record. The record classes override CompareTo to order and match
    /// records in a NorbeviaDataPool; those that don't are ordered by ID.
    /// </summary>
    public abstract class IJalnodexObject : IComparable
    {
        public int ID;
        public MemberStatus Status;
        /// <summary>
        /// Reference of the same object in the other program's model.
        /// </summary>
        public string ForeignID;

        public virtual int CompareTo(object obj)
        {
            IJalnodexObject other = (IJalnodexObject)obj;
            return ID.CompareTo(other.ID);
        }

        /// <summary>
        /// Orders by length (null before any array), then item by item.
        /// </summary>
        public static int Compare<T>(T[] a, T[] b) where T : IComparable
        {
            if (a == null || b == null)
                return (a == null ? 0 : 1) - (b == null ? 0 : 1);

            int nComp = a.Length.CompareTo(b.Length);
            if (nComp != 0) return nComp;

            for (int i = 0; i < a.Length; i++)
            {
                nComp = a[i] == null ? (b[i] == null ? 0 : -1) : a[i].CompareTo(b[i]);
                if (nComp != 0) return nComp;
            }
            return 0;
        }

        /// <summary>
        /// 0 when a and b are within tol of each other, else the sign of a - b.
        /// </summary>
        protected static int CompareDouble(double a, double b, double tol)
        {
            if (a - b > tol) return 1;
            if (a - b < -tol) return -1;
            return 0;
        }
    }
}
