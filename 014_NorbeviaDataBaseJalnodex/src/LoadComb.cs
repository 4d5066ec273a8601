/*
 * A load-combination record whose copy constructor clones its three arrays, whose Equals looks
 * only at the ID, and whose ordering walks every field in turn, the arrays through the base
 * Compare helper and the status last.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// A load combination. The case names, analysis types and factors are parallel arrays, and the
    /// copy constructor makes its own copies of those arrays.
    /// </summary>
    public class LoadComb : IJalnodexObject
    {
        public string strName;
        public LoadCombType nKind;
        public LoadCombActive Active;
        public bool bEs;
        public int nType;
        public string strDesc;
        public string[] strAnaType;
        public string[] strCaseName;
        public double[] dFactor;

        public LoadComb()
        {
            ID = 0;
            strName = string.Empty;
            nKind = LoadCombType.GEN;
            Active = LoadCombActive.ACTIVE;
            bEs = false;
            nType = 1;
            strDesc = string.Empty;
            strAnaType = null;
            strCaseName = null;
            dFactor = null;
            // Defaults are a GEN, ACTIVE combination with nType 1 and no cases; the three arrays
            // stay null until they are filled.
            Status = MemberStatus.Original;
        }

        public LoadComb(LoadComb lc)
        {
            ID = lc.ID;
            strName = lc.strName;
            nKind = lc.nKind;
            Active = lc.Active;
            bEs = lc.bEs;
            nType = lc.nType;
            strDesc = lc.strDesc;
            strAnaType = lc.strAnaType == null ? null : (string[])lc.strAnaType.Clone();
            strCaseName = lc.strCaseName == null ? null : (string[])lc.strCaseName.Clone();
            dFactor = lc.dFactor == null ? null : (double[])lc.dFactor.Clone();
            Status = lc.Status;
        }

        /// <summary>
        /// Two combinations with the same ID are equal here even when names or factors differ,
        /// while CompareTo still tells them apart; an argument that is not a LoadComb makes the
        /// cast throw.
        /// </summary>
        public override bool Equals(object obj)
        {
            LoadComb src = (LoadComb)obj;
            return ID == src.ID;
        }

        /// <summary>
        /// Each key is tried in order and the first nonzero result is returned; an argument that is
        /// not a LoadComb yields 0, so it sorts as equal.
        /// </summary>
        public override int CompareTo(object obj)
        {
            LoadComb src = obj as LoadComb;
            if (src == null)
                return 0;

            int nComp = 0;

            // 荷载组合 번호 비교
            nComp = ID.CompareTo(src.ID);
            if (nComp != 0) return nComp;

            // 이름 비교
            nComp = strName.CompareTo(src.strName);
            if (nComp != 0) return nComp;

            // Combination Kind 비교
            nComp = nKind.CompareTo(src.nKind);
            if (nComp != 0) return nComp;

            // Active 비교
            nComp = Active.CompareTo(src.Active);
            if (nComp != 0) return nComp;

            // Essential Combination 비교
            nComp = bEs.CompareTo(src.bEs);
            if (nComp != 0) return nComp;

            // Combination Type (Group or No Group) 비교
            nComp = nType.CompareTo(src.nType);
            if (nComp != 0) return nComp;

            // 해석 타입 비교
            nComp = IJalnodexObject.Compare<string>(strAnaType, src.strAnaType);
            if (nComp != 0) return nComp;

            // 하중 명칭 비교
            nComp = IJalnodexObject.Compare<string>(strCaseName, src.strCaseName);
            if (nComp != 0) return nComp;

            // 하중 계수 비교
            nComp = IJalnodexObject.Compare<double>(dFactor, src.dFactor);
            if (nComp != 0) return nComp;

            // Status takes part in the ordering, so an otherwise identical copy with a different
            // status does not compare as 0.
            nComp = Status.CompareTo(src.Status);
            if (nComp != 0) return nComp;

            return nComp;
        }
    }
}
