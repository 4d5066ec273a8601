/*
 * Keeps eight ratio values for one load case, one slot for each PDMS_RatioType value, all starting
 * at 0.0. Reads and writes index the array by the enum's integer value.
 */
using System;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    ///  载荷系数
    /// </summary>
    public class PDMS_LoadRatio
    {
        private Double[] m_Ratio; // 载荷系数

        public PDMS_LoadRatio()
        {
            int nSize = 8;
            m_Ratio = new double[nSize];

            for (int i = 0; i < nSize; ++i)
            {
                m_Ratio[i] = 0.0;
            }
        }

        public PDMS_LoadRatio( PDMS_LoadRatio data)
        {
            int nSize = 8;
            m_Ratio = new double[nSize];

            for (int i = 0; i < nSize; ++i)
            {
                m_Ratio[i] = data.GetRatio((PDMS_RatioType)i);
            }
        }

        /// <summary>
        /// 设置系数
        /// </summary>
        /// <param name="eType"></param>
        /// <param name="dValue"></param>
        public void SetRatio(PDMS_RatioType eType, Double dValue)
        {
            // An index outside the eight slots raises IndexOutOfRangeException, which is caught,
            // so the call returns without storing anything and without reporting the problem.
            try
            {
                int idx         = (int)eType;
                m_Ratio[idx]    = dValue;
            }
            catch
            {
                return;
            }
        }


        /// <summary>
        /// 获取系数
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public Double GetRatio(PDMS_RatioType eType)
        {
            // A type outside the slots returns 0.0 instead of throwing, so any product of ratios
            // that uses it becomes zero.
            try
            {
                int idx = (int)eType;
                return m_Ratio[idx];
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// True when the enum's integer value is below the slot count of 8.
        /// </summary>
        public bool Exist(PDMS_RatioType eType)
        {
            return m_Ratio.Length > (int)eType;
        }
    }
}
