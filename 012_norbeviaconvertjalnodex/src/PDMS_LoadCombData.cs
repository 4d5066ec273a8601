/*
 * Builds one load combination from a list of PDMS_CaseData entries together with a name, kind,
 * active flag, description, type and index. Covert turns it into a LoadComb record with parallel
 * arrays of analysis type, case name and factor. The copy constructor gives the copy its own list,
 * but that list still refers to the same PDMS_CaseData objects, so editing an entry through one
 * combination also shows in the other.
 */
using System.Collections.Generic;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// PDMS荷载组合数据（包括具体的PDMS荷载工况数据）
    /// </summary>
    public class PDMS_LoadCombData
    {
        public List<PDMS_CaseData> m_arrCase;
        private string m_strName;
        private string m_strKind;
        private string m_strActive;
        private string m_strbEs;
        private string m_strDes;
        private int m_nType;
        private int m_nIndex;
        public string m_StrDetail;

        public PDMS_LoadCombData()
        {
            m_arrCase = new List<PDMS_CaseData>();
            m_strName = "";
            m_strKind = "GEN";
            m_strActive = "ACTIVE";
            m_strbEs = "NO";
            m_nType = 0;
            m_nIndex = 0;
            m_StrDetail = "";
        }

        public PDMS_LoadCombData(PDMS_LoadCombData src)
        {
            m_arrCase = new List<PDMS_CaseData>(src.m_arrCase);
            m_strName = src.m_strName;
            m_strKind = src.m_strKind;
            m_strActive = src.m_strActive;
            m_strbEs = src.m_strbEs;
            m_nType = src.m_nType;
            m_nIndex = src.m_nIndex;
            m_StrDetail = src.m_StrDetail;
        }

        public string p_strName
        {
            get
            {
                return m_strName;
            }

            set
            {
                m_strName = value;
            }
        }
        public string p_strKind
        {
            get
            {
                return m_strKind;
            }

            set
            {
                m_strKind = value;
            }
        }
        /// <summary>
        /// 将PDMS的荷载组合数据转换成Midas的LCCB数据
        /// </summary>
        /// <returns></returns>
        public LoadComb Covert()
        {
            // Active, bEs and the general kind are fixed values here; p_strActive, p_strbEs and
            // p_strKind are not read.
            LoadComb LossLCCB = new LoadComb();

            LossLCCB.Active = LoadCombActive.IsActive;
            LossLCCB.bEs    = false;
            LossLCCB.nKind  = LoadCombType.LCCB_GENERAL;

            LossLCCB.nType  = p_nType;
            ((IJalnodexObject)LossLCCB).ID = p_nIndex;
            // The three arrays are sized to the case count and filled at the same index, so
            // position i in each one belongs to m_arrCase[i]. An empty list gives three empty
            // arrays, and a null entry in the list throws. For example, two cases with ratios 1.2
            // and -1 give dFactor {1.2, -1}.
            int countCase   = this.m_arrCase.Count;
            LossLCCB.strDesc = p_strDes;
            LossLCCB.strName = p_strName;
            LossLCCB.strAnaType = new string[countCase];
            LossLCCB.strCaseName = new string[countCase];
            LossLCCB.dFactor = new double[countCase];

            for (int i = 0; i < countCase; i++)
            {
                LossLCCB.strAnaType[i]  = this.m_arrCase[i].p_strType;
                LossLCCB.strCaseName[i] = this.m_arrCase[i].p_strName;
                LossLCCB.dFactor[i]     = this.m_arrCase[i].p_dRatio;
            }
            return LossLCCB;
        }

        public string p_strActive
        {
            get
            {
                return m_strActive;
            }

            set
            {
                m_strActive = value;
            }
        }

        public string p_strbEs
        {
            get
            {
                return m_strbEs;
            }

            set
            {
                m_strbEs = value;
            }
        }
        public string p_strDes
        {
            get
            {
                return m_strDes;
            }

            set
            {
                m_strDes = value;
            }
        }
        public int p_nType
        {
            get
            {
                return m_nType;
            }

            set
            {
                m_nType = value;
            }
        }
        public int p_nIndex
        {
            get
            {
                return m_nIndex;
            }

            set
            {
                m_nIndex = value;
            }
        }

        /// <summary>
        /// Returns m_StrDetail when it has text, and otherwise the type name from
        /// object.ToString(). Both constructors set or copy a string here; a null value would throw
        /// on Length.
        /// </summary>
        public override string ToString()
        {
            if(m_StrDetail.Length>0)
            return m_StrDetail;
            return base.ToString();

        }
    }
}
