using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// A concentrated load on a node: three forces and three moments in global axes.
    /// </summary>
    public class ConLoad : IJalnodexObject
    {
        public int nNodeK;
        public double dFx;
        public double dFy;
        public double dFz;
        public double dMx;
        public double dMy;
        public double dMz;
        public string strGroup;     // Load Group Name

        public ConLoad(int nNodeK, double dFx, double dFy, double dFz,
                       double dMx, double dMy, double dMz, string strGroup)
        {
            this.nNodeK = nNodeK;
            this.dFx = dFx;
            this.dFy = dFy;
            this.dFz = dFz;
            this.dMx = dMx;
            this.dMy = dMy;
            this.dMz = dMz;
            this.strGroup = strGroup;
            this.Status = MemberStatus.Original;
        }

        /// <summary>
        /// Orders by node, then each component; values within 1e-10 count as equal. The group is
        /// compared last.
        /// </summary>
        public override int CompareTo(object obj)
        {
            ConLoad dt = (ConLoad)obj;

            int nComp = nNodeK.CompareTo(dt.nNodeK);
            if (nComp != 0) return nComp;

            nComp = CompareDouble(dFx, dt.dFx, 1e-10); if (nComp != 0) return nComp;
            nComp = CompareDouble(dFy, dt.dFy, 1e-10); if (nComp != 0) return nComp;
            nComp = CompareDouble(dFz, dt.dFz, 1e-10); if (nComp != 0) return nComp;
            nComp = CompareDouble(dMx, dt.dMx, 1e-10); if (nComp != 0) return nComp;
            nComp = CompareDouble(dMy, dt.dMy, 1e-10); if (nComp != 0) return nComp;
            nComp = CompareDouble(dMz, dt.dMz, 1e-10); if (nComp != 0) return nComp;

            return string.CompareOrdinal(strGroup, dt.strGroup);
        }
    }
}
