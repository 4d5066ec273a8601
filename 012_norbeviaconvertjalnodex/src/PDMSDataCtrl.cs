/*
 * Groups the global, wind, earthquake and load-ratio settings. The constructor creates each one
 * with its own defaults, so all four fields are non-null until a caller replaces them.
 */
namespace norbevia.convert.jalnodex
{
    public class PDMSDataCtrl
    {
        public PDMSGlobalData m_Global;
        public PDMSWindData m_Wind;
        public PDMSEarthquakeData m_Earth;
        public PDMS_LoadRatioData m_LoadRatio;

        public PDMSDataCtrl()
        {
            this.m_Earth = new PDMSEarthquakeData();
            this.m_Global = new PDMSGlobalData();
            this.m_LoadRatio = new PDMS_LoadRatioData();
            this.m_Wind = new PDMSWindData();
        }
    }
}
