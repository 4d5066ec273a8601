/*
 * Keeps the concrete, steel and SRC aseismic classes of one element and orders such records by
 * element number, then by each class in that order, so records match only when all four values
 * agree.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// Aseismic classes of one element for concrete, steel and SRC design. The element number
    /// doubles as the object ID.
    /// </summary>
    public class EarthResGrade : IJalnodexObject
    {
        public int nElemK;
        public int nConcClass;
        public int nSteelClass;
        public int nSRCClass;

        public EarthResGrade(int nElemK, int nConcClass, int nSteelClass, int nSRCClass)
        {
            this.ID = nElemK;
            this.nElemK = nElemK;
            this.nConcClass = nConcClass;
            this.nSteelClass = nSteelClass;
            this.nSRCClass = nSRCClass;
            this.Status = MemberStatus.Original;
        }

        public override int CompareTo(object obj)
        {
            EarthResGrade dt = (EarthResGrade)obj;

            // Element number first, so all records of one element sort together; the classes only
            // break ties, and equal classes return 0.
            int nComp = nElemK.CompareTo(dt.nElemK);
            if (nComp != 0) return nComp;
            nComp = nConcClass.CompareTo(dt.nConcClass);
            if (nComp != 0) return nComp;
            nComp = nSteelClass.CompareTo(dt.nSteelClass);
            if (nComp != 0) return nComp;
            return nSRCClass.CompareTo(dt.nSRCClass);
        }
    }
}
