/*
 * Stores the earthquake settings that PDMSDataCtrl holds: group, intensity, site class, damping
 * ratio, period, coefficient, mode count, three grade enums and a fixed table of 15 load-to-mass
 * entries. The default constructor fills in a preset. The copy constructor reads every setting
 * back through the p_ properties and builds a new table, so the copy does not share the source's
 * array. Each p_ property reads and writes its field with no range check, so a negative damping
 * ratio or mode count is stored as given.
 */
namespace norbevia.convert.jalnodex
{
    public class PDMSEarthquakeData
    {
        private PDMSEarthquakeGroup     m_QuakeGroup;
        private PDMSEarthquakeintensity m_QuakeIntensity;
        private PDMSSiteSort            m_SiteSort;
        private double                  m_Dampingratio;
        private bool                    m_Isfrequake;
        private double                  m_Paraperiod;
        private double                  m_Discoefficient;
        private int                     m_ModeCalCount;
        private bool                    m_IsSrss;
        private PDMSConAseiGrade        m_ConAseiGrade;
        private PDMSSteAseiGrade        m_SteAseiGrade;
        private PDMSSrcAseiGrade        m_SrcAseiGrade;
        private LoadToMass[]            m_arrLoadToMass;

        public PDMSEarthquakeData()
        {
            m_QuakeGroup        = PDMSEarthquakeGroup.eGroup_1;
            m_QuakeIntensity    = PDMSEarthquakeintensity.eIntensity_2;
            m_SiteSort          = PDMSSiteSort.eSort_2;
            m_Dampingratio      = 0.05;
            m_Isfrequake        = true;
            m_Paraperiod        = 0.35;
            m_Discoefficient    = 0.8;
            m_ModeCalCount      = 3;
            m_IsSrss            = true;
            m_ConAseiGrade      = PDMSConAseiGrade.eConGrade_4;
            m_SteAseiGrade      = PDMSSteAseiGrade.eSteGrade_8;
            m_SrcAseiGrade      = PDMSSrcAseiGrade.eSrcGrade_8;

            // Entry i is tagged with load type (PDMSLoadtomass)i, so the array index and the
            // stored type stay in step for all 15 entries.
            m_arrLoadToMass = new LoadToMass[15];
            for( int i = 0; i < 15; i++ )
            {
                m_arrLoadToMass[i].m_LoadType       = (PDMSLoadtomass)i;
                // Every entry starts at coefficient 1, and entries from index 2 on are then
                // lowered: indices 0 and 1 end at 1.0, and indices 2 through 14 end at 0.5.
                m_arrLoadToMass[i].m_Coefficient    = 1;
                if( i > 1 )
                {
                    m_arrLoadToMass[i].m_Coefficient = 0.5;
                }
            }
        }

        /// <summary>
        /// Needs a non-null source whose p_arrLoadToMass has at least 15 entries; a shorter array
        /// throws IndexOutOfRangeException in the loop below.
        /// </summary>
        public PDMSEarthquakeData( PDMSEarthquakeData data )
        {
            m_QuakeGroup        = data.p_QuakeGroup;
            m_QuakeIntensity    = data.p_QuakeIntensity;
            m_SiteSort          = data.p_SiteSort;
            m_Dampingratio      = data.p_Dampingratio;
            m_Isfrequake        = data.p_Isfrequake;
            m_Paraperiod        = data.p_Paraperiod;
            m_Discoefficient    = data.p_Discoefficient;
            m_ModeCalCount      = data.p_ModeCalCount;
            m_IsSrss            = data.p_IsSrss;
            m_ConAseiGrade      = data.p_ConAseiGrade;
            m_SteAseiGrade      = data.p_SteAseiGrade;
            m_SrcAseiGrade      = data.p_SrcAseiGrade;
            // A new array is allocated here, so the copy keeps its own array object and does not
            // point at the source's.
            m_arrLoadToMass     = new LoadToMass[15];
            for( int i = 0; i < 15; i++ )
            {
                m_arrLoadToMass[i].m_LoadType       = data.p_arrLoadToMass[i].m_LoadType;
                m_arrLoadToMass[i].m_Coefficient    = data.p_arrLoadToMass[i].m_Coefficient;
            }
        }

        public PDMSEarthquakeGroup p_QuakeGroup
        {
            get{ return m_QuakeGroup; }
            set{ m_QuakeGroup = value; }
        }

        public PDMSEarthquakeintensity p_QuakeIntensity
        {
            get{ return m_QuakeIntensity; }
            set{ m_QuakeIntensity = value; }
        }

        public PDMSSiteSort p_SiteSort
        {
            get{ return m_SiteSort; }
            set{ m_SiteSort = value; }
        }

        public double p_Dampingratio
        {
            get{ return m_Dampingratio; }
            set{ m_Dampingratio = value; }
        }

        public bool p_Isfrequake 
        {
            get{ return m_Isfrequake; }
            set{ m_Isfrequake = value; }
        }

        public double p_Paraperiod 
        {
            get{ return m_Paraperiod; }
            set{ m_Paraperiod = value; }
        }
        
        public double p_Discoefficient 
        {
            get{ return m_Discoefficient; }
            set{ m_Discoefficient = value; }
        }

        public int p_ModeCalCount 
        {
            get{ return m_ModeCalCount; }
            set{ m_ModeCalCount = value; }
        }

        public bool p_IsSrss 
        {
            get{ return m_IsSrss; }
            set{ m_IsSrss = value; }
        }

        public PDMSConAseiGrade p_ConAseiGrade 
        {
            get{ return m_ConAseiGrade; }
            set{ m_ConAseiGrade = value; }
        }
        
        public PDMSSteAseiGrade p_SteAseiGrade 
        {
            get{ return m_SteAseiGrade; }
            set{ m_SteAseiGrade = value; }
        }
        
        public PDMSSrcAseiGrade p_SrcAseiGrade 
        {
            get{ return m_SrcAseiGrade; }
            set{ m_SrcAseiGrade = value; }
        }

        /// <summary>
        /// The setter stores the caller's array as it is, with no length check, and the getter
        /// hands out the live array, so edits made through it change this object. The copy
        /// constructor still needs the 15 entries noted above.
        /// </summary>
        public LoadToMass[] p_arrLoadToMass 
        {
            get{ return m_arrLoadToMass; }
            set{ m_arrLoadToMass = value; }
        }
    }
}
