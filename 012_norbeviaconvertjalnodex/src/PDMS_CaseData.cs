/*
 * Describes one load case entry inside a combination: analysis type text, case name, factor and a
 * must-have flag. New entries default to type "ST", an empty name and factor 0. The copy
 * constructor copies all four values from a non-null source.
 */
namespace norbevia.convert.jalnodex
{
    public class PDMS_CaseData
    {
        private string m_strType;
        private string m_strName;
        private double m_dRatio;

        public bool m_bMustHave;

        public PDMS_CaseData()
        {
            m_strType = "ST";
            m_strName = "";
            m_dRatio = 0;
            m_bMustHave = false;
        }

        public PDMS_CaseData(PDMS_CaseData src)
        {
            m_strType = src.m_strType;
            m_strName = src.m_strName;
            m_dRatio = src.m_dRatio;
            m_bMustHave = src.m_bMustHave;
        }

        public string p_strType
        {
            get
            {
                return m_strType;
            }

            set
            {
                m_strType = value;
            }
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

        public double p_dRatio
        {
            get
            {
                return m_dRatio;
            }

            set
            {
                m_dRatio = value;
            }
        }
        /// <summary>
        /// Tries each load case type from 0 to 27 and returns true at the first one whose enum name
        /// matches strCase exactly, letter case included; type then holds that value. When nothing
        /// matches, it returns false and leaves type at (PDMS_LoadCaseType)27, the last value
        /// tried.
        /// </summary>
        public static bool String2CaseType(string strCase, ref PDMS_LoadCaseType type)
        {
            for (int i = 0; i < 28;++i )
            {
                type = (PDMS_LoadCaseType)i;
                if (type.ToString() == strCase)
                    return true;
            }
            
            return false;
        }
    }
}
