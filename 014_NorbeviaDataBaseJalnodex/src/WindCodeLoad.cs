/*
 * Holds wind-load settings in public fields, most with preset values: code text, description,
 * several coefficients, a comma-separated text of further options, three coordinates and a list of
 * extra strings.
 */
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    public class WindCodeLoad : IJalnodexObject
    {
        #region Public

        public string m_strCode = "CODE=CH2012";
        public string m_Desp = "";
        public string m_strRC = "A";

        public double m_dBWP = 0.3;
        public double m_dTOPO = 1.0;
        public double m_dWPCX = 0.8;
        public double m_dWPCY = 0.8;
        public double m_dLPCX = -0.5;
        public double m_dLPCY = -0.5;
        public double m_dDAMP = 0.05;
        public string m_OtherInf1 = " 0, NO, NO, 0, 0, YES, NO, YES, 0, 0, 0, YES, 0.5, YES, 0.3, 0.05";

        public double m_dX;
        public double m_dY;
        public double m_dZ;
        public List<string> m_OtherInfos;

        #endregion

        /// <summary>
        /// Only ID, Status and an empty m_OtherInfos are set here; m_dX, m_dY and m_dZ stay 0.
        /// </summary>
        public WindCodeLoad()
        {
            this.ID = 0;
            m_OtherInfos = new List<string>();
            this.Status = MemberStatus.Original;
        }

    } // end of class
} // end of namespace
