using System.Xml.Serialization;

namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Section class
    /// </summary>
    [XmlInclude(typeof(FoundationSection))]
    [XmlInclude(typeof(ConcreteSection))]
    public class Section : StdObject
    {
        /// <summary>
        /// Derived section types are listed in XmlInclude so the serializer can write and read them
        /// through a Section reference.
        /// </summary>
        protected EMaterialType m_eMatType;
        protected EProfileShape m_eShape;
        protected string m_strName;

        /// <summary>
        /// Constructor
        /// </summary>
        public Section()
        {
            m_eShape = EProfileShape.Undefined;
            m_eMatType = EMaterialType.Undefined;
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="oSection">Data to copy from</param>
        public Section(Section oSection)
        {
            m_lID = oSection.m_lID;
            m_eMatType = oSection.m_eMatType;
            m_strName = oSection.m_strName;
            m_eShape = oSection.m_eShape;
        }

        /// <summary>
        /// Constructor 
        /// </summary>
        /// <param name="lSectionID">Section ID</param>
        /// <param name="eMatType">Material type</param>
        /// <param name="strName">Section name</param>
        public Section(long lSectionID, EMaterialType eMatType, string strName)
        {
            m_lID = lSectionID;
            m_eMatType = eMatType;
            m_strName = strName;
            m_eShape = EProfileShape.Undefined;
        }

        /// <summary>
        /// Get double angle leg configuration
        /// </summary>
        /// <returns>Leg configuration</returns>
        public ELegs GetDoubleAngleLegConfiguration()
        {
            ELegs eLegs = ELegs.None;
            // The result comes only from the name text and the match is case-sensitive. If both
            // tags appear, LLBB wins because it is checked second.
            if (m_eShape == EProfileShape.Angle_Double)
            {
                if (m_strName.Contains("SLBB"))
                {
                    eLegs = ELegs.SLBB;
                }
                if (m_strName.Contains("LLBB"))
                {
                    eLegs = ELegs.LLBB;
                }
            }
            return eLegs;
        }

        /// <summary>
        /// Get double angle spacing
        /// </summary>
        /// <returns>Spacing</returns>
        public double GetDoubleAngleSpacing()
        {
            double dSpacing = 0;
            if (m_eShape == EProfileShape.Angle_Double)
            {
                // Expects four 'X'-separated parts. The last part is the spacing plus an optional
                // leg tag, e.g. "2L4X3X1/4X3/8LLBB" gives "3/8" and a spacing of 0.375.
                string[] aSeg = m_strName.Split('X');
                if (aSeg.Length != 4)
                {
                    return dSpacing;
                }
                string str = aSeg[3];
                int nInd = str.IndexOf("LLBB");
                if (nInd >= 0)
                {
                    str = str.Remove(nInd);
                }
                else
                {
                    nInd = str.IndexOf("SLBB");
                    if (nInd >= 0)
                    {
                        str = str.Remove(nInd);
                    }
                }
                // Only a whole number ("3" gives 3) or a simple fraction is accepted. Anything
                // else leaves the spacing at 0.
                string[] aSlashSeg = str.Split('/');
                if (aSlashSeg.Length == 1)
                {
                    try
                    {
                        dSpacing = int.Parse(aSlashSeg[0]);
                    }
                    catch
                    {
                        // not correct format of section name... checking fractional values not supported.
                    }
                    return dSpacing;
                }
                else if (aSlashSeg.Length != 2)
                {
                    return dSpacing;
                }
                try
                {
                    int nNum = int.Parse(aSlashSeg[0]);
                    int nDen = int.Parse(aSlashSeg[1]);
                    dSpacing = ((double)nNum) / ((double)nDen);
                }
                catch
                {
                    // not correct format of section name... checking fractional values not supported.
                }
            }
            return dSpacing;
        }

        /// <summary>
        /// Simplify section name, so that the two leg configurations
        /// will have the same section name for double angles
        /// </summary>
        /// <returns>Name of section</returns>
        public string GetSimpleName()
        {
            // For double angles, strips the leg tag and then the spacing part, so
            // "2L4X3X1/4X3/8LLBB" and "2L4X3X1/4X3/8SLBB" both become "2L4X3X1/4".
            string strName = m_strName;
            if (m_eShape == EProfileShape.Angle_Double)
            {
                int nInd = strName.IndexOf("LLBB");
                if (nInd >= 0)
                {
                    strName = strName.Remove(nInd);
                }
                nInd = strName.IndexOf("SLBB");
                if (nInd >= 0)
                {
                    strName = strName.Remove(nInd);
                }
                // The spacing is dropped only when exactly four 'X' parts remain, so a name with
                // no spacing keeps its last part.
                if (strName.Split('X').Length == 4)
                {
                    nInd = strName.LastIndexOf('X');
                    strName = strName.Substring(0, nInd);
                }
            }
            return strName;
        }

        /// <summary>
        /// Material type
        /// </summary>
        public EMaterialType MaterialType
        {
            get { return m_eMatType; }
            set { m_eMatType = value; }
        }

        /// <summary>
        /// Section name
        /// </summary>
        public string Name
        {
            get { return m_strName; }
            set { m_strName = value; }
        }

        /// <summary>
        /// Profile shape
        /// </summary>
        public EProfileShape Shape
        {
            get { return m_eShape; }
            set { m_eShape = value; }
        }
    }
}
