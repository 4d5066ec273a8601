namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Steel and concrete grade of SRC members. A value type: PDMSGlobalData initialises its
    /// field in place and compares it by value.
    /// </summary>
    public struct PDMSSRCMatData
    {
        public PDMSSteelGrade m_SteelGrade;
        public PDMSConcGrade m_ConcGrade;

        public void Initial()
        {
            m_SteelGrade = PDMSSteelGrade.Q235;
            m_ConcGrade = PDMSConcGrade.C30;
        }
    }

    /// <summary>
    /// A range of distances, compared by value, shown as "min~max".
    /// </summary>
    public struct ColDis
    {
        public double minDis;
        public double maxDis;

        public ColDis(double minDis, double maxDis)
        {
            this.minDis = minDis;
            this.maxDis = maxDis;
        }

        public override string ToString()
        {
            return string.Format("{0}~{1}", minDis, maxDis);
        }
    }

    /// <summary>
    /// One gravity load and the factor it goes into the mass with. A value type, so the entries
    /// of PDMSEarthquakeData's array are written in place.
    /// </summary>
    public struct LoadToMass
    {
        public PDMSLoadtomass m_LoadType;
        public double m_Coefficient;
    }

    /// <summary>
    /// Outcome of a conversion, reset by the service in place.
    /// </summary>
    public struct ConvertResult
    {
        public void Initialize()
        {
        }
    }
}
