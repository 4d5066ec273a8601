/*
 * Holds three switches that choose which extra load cases are calculated: horizontal earthquake
 * and wind start on, and vertical earthquake starts off. The properties BCalEath_H, BCalEath_V and
 * BCalWind read and write the fields directly with no other effect.
 */
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    public class PDMS_CaseCtrl
    {
        private bool m_bCalEarth_H;
        private bool m_bCalEarth_V;
        private bool m_bCalWind;

        public PDMS_CaseCtrl()
        {
            m_bCalEarth_H = true;
            m_bCalEarth_V = false;
            m_bCalWind=true;
        }

        public bool BCalEath_H
        {
            get
            {
                return m_bCalEarth_H;
            }

            set
            {
                m_bCalEarth_H = value;
            }
        }
        public bool BCalEath_V
        {
            get
            {
                return m_bCalEarth_V;
            }

            set
            {
                m_bCalEarth_V= value;
            }
        }
        public bool BCalWind
        {
            get
            {
                return m_bCalWind;
            }

            set
            {
                m_bCalWind=value;
            }
        }
    }
}
