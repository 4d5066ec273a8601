/*
 * Holds a table of 28 load cases, one PDMS_LoadRatio for each PDMS_LoadCaseType value, together
 * with earthquake and frame switches that start false. Callers fill in ratios with SetRatio, from
 * numbers or from text. Covert2CaseData then multiplies a chosen set of one case's ratios by a
 * sign or factor to produce a PDMS_CaseData entry.
 */
using System;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    ///  PDMS转换载荷系数
    /// </summary>
    public class PDMS_LoadRatioData
    {
        private PDMS_LoadRatio[]	m_loadRatio;            // 载荷系数
        private bool				m_Can_bCalHEarth;       // 是否计算地震
        private bool				m_Can_bCalFrame;        // 是否转换框架

        public PDMS_LoadRatioData()
        {
            InitialRatio();

            this.m_Can_bCalFrame    = false;
			this.m_Can_bCalHEarth   = false;
        }

        public PDMS_LoadRatioData(PDMS_LoadRatioData data)
        {
            InitialRatio();

			this.m_Can_bCalFrame    = data.p_Can_bCalFrame;
			this.m_Can_bCalHEarth   = data.p_Can_bCalHEarth;
			// Each case gets a new PDMS_LoadRatio copied from the source's, so later edits to
			// either table stay separate.
			for (int i = 0; i < 28; ++i)
			{
				this.m_loadRatio[i] = new PDMS_LoadRatio(data.GetLoadCase((PDMS_LoadCaseType)i));
			}
        }

        /// <summary>
        /// Public, and replaces the whole table with fresh all-zero cases, which discards any
        /// ratios already set.
        /// </summary>
        public void InitialRatio()
        {
            int nSize = 28;
            m_loadRatio = new PDMS_LoadRatio[nSize];

            for (int i = 0; i < nSize; ++i)
            {
                m_loadRatio[i] = new PDMS_LoadRatio();
            }
        }

        public PDMS_LoadRatio GetLoadCase(PDMS_LoadCaseType type)
        {
            // Returns null, instead of throwing, for a type outside 0 to 27 or before the table
            // exists.
            if (null == m_loadRatio)
                return null;
            if ((int)type >= 28 || (int)type < 0)
                return null;
            return m_loadRatio[(int)type];
        }

        public bool p_Can_bCalHEarth
        {
            get
            {
                return m_Can_bCalHEarth;
            }

            set
            {
                m_Can_bCalHEarth = value;
            }
        }

        public bool p_Can_bCalFrame
        {
            get
            {
                return m_Can_bCalFrame;
            }

            set
            {
                m_Can_bCalFrame = value;
            }
        }
        public void SetRatio(Double dValue,PDMS_LoadCaseType eType,PDMS_RatioType eRatioType)
        {
            // A case type outside the table makes GetLoadCase return null, so this call throws
            // NullReferenceException. A ratio type outside the eight slots is ignored.
            GetLoadCase(eType).SetRatio(eRatioType, dValue);
        }
        public void SetRatio(string strRatio, PDMS_LoadCaseType eType, PDMS_RatioType eRatioType)
        {
            Double dValue = 0.0;
            // Text that Double.TryParse cannot read under the current culture stores 0.0: "1.5"
            // stores 1.5, and "abc" stores 0.
            if (false == Double.TryParse(strRatio, out dValue))
            {
                dValue = 0.0;
            }
            SetRatio(dValue, eType, eRatioType);
        }

        public PDMS_CaseData Covert2CaseData(PDMS_LoadCaseType eType, params PDMS_RatioType[] eRatioType)
        {
            return Covert2CaseData(true, eType, eRatioType);
        }
        public PDMS_CaseData Covert2CaseData(bool bPlus,PDMS_LoadCaseType eType, params PDMS_RatioType[] eRatioType)
        {
            // bPlus true gives factor 1 and false gives -1, so it only flips the sign of the
            // result.
            return Covert2CaseData((double)(bPlus?1:-1),  eType, eRatioType);
        }

        public PDMS_CaseData Covert2CaseData(double dRatio, PDMS_LoadCaseType eType, params PDMS_RatioType[] eRatioType)
        {
            return Covert2CaseData(dRatio, eType, false, eRatioType);
        }
        /// <summary>
        /// The result factor is 1.0 times each listed ratio of the case, times dRatio: ratios 1.2
        /// and 0.9 with dRatio -1 give -1.08, and an empty list gives dRatio itself. PL_EX, PL_EY
        /// and PL_EZ get type "RS", and every other case gets "ST". Any exception, such as one from
        /// a case type outside the table, returns null instead of an entry.
        /// </summary>
        public PDMS_CaseData Covert2CaseData(double dRatio, PDMS_LoadCaseType eType,bool bMustHave, params PDMS_RatioType[] eRatioType)
        {
            try
            {
                PDMS_CaseData data = new PDMS_CaseData();
                if (eType == PDMS_LoadCaseType.PL_EX
                    || eType == PDMS_LoadCaseType.PL_EY
                    || eType == PDMS_LoadCaseType.PL_EZ
                    )
                {
                    data.p_strType = "RS";
                }
                else
                {
                    data.p_strType = "ST";
                }
                data.p_strName  = eType.ToString();
                data.m_bMustHave = bMustHave;
                data.p_dRatio   = 1.0;
                for (int i = 0; i < eRatioType.Length; ++i)
                {
                    data.p_dRatio *= this.GetLoadCase(eType).GetRatio(eRatioType[i]);
                }
                data.p_dRatio *= dRatio;
                
                return data;
            }
            catch
            {
                return null;
            }
        }
    }
}
