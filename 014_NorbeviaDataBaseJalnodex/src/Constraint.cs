using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// Supports of one node: strConst holds six 0/1 flags in the order UX, UY, UZ, RX, RY, RZ
    /// ("111000" is pinned). The node number doubles as the object ID.
    /// </summary>
    public class Constraint : IJalnodexObject
    {
        public int nNodeK;
        public string strConst;
        public string strGroup;     // Boundary Group Name

        public Constraint(int nNodeK, string strConst, string strGroup)
        {
            this.ID = nNodeK;
            this.nNodeK = nNodeK;
            this.strConst = strConst;
            this.strGroup = strGroup;
            this.Status = MemberStatus.Original;
        }

        /// <summary>
        /// Each flag is 1 when that direction is fixed; any non-zero value counts as fixed.
        /// </summary>
        public Constraint(int nNodeK, int nDx, int nDy, int nDz, int nRx, int nRy, int nRz, string strGroup)
            : this(nNodeK, string.Concat(nDx != 0 ? "1" : "0", nDy != 0 ? "1" : "0", nDz != 0 ? "1" : "0",
                                         nRx != 0 ? "1" : "0", nRy != 0 ? "1" : "0", nRz != 0 ? "1" : "0"), strGroup)
        {
        }

        public override int CompareTo(object obj)
        {
            Constraint dt = (Constraint)obj;

            int nComp = nNodeK.CompareTo(dt.nNodeK);
            if (nComp != 0) return nComp;

            return string.CompareOrdinal(strConst, dt.strConst);
        }
    }
}
