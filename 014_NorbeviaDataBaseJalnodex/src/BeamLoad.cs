using System;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// A load on an element (beam): concentrated or distributed force or moment, in a direction
    /// ("GX", "GY", "GZ" global, "LX", "LY", "LZ" local), given at up to four distance/value pairs.
    /// </summary>
    public class BeamLoad : IJalnodexObject
    {
        public int nElemK;
        public string strCmd;       // "BEAM", ...
        public LoadType nType;
        public string strDir;
        public bool bProj;
        public double dDist1;
        public double dDist2;
        public double dDist3;
        public double dDist4;
        public double dVal1;
        public double dVal2;
        public double dVal3;
        public double dVal4;
        public string strDesc;
        public string strGroup;     // Load Group Name

        public BeamLoad()
        {
            strCmd = "BEAM";
            nType = LoadType.UNILOAD;
            strDir = "GZ";
            strDesc = string.Empty;
            strGroup = string.Empty;
            Status = MemberStatus.Original;
        }

        public BeamLoad(int nElemK, string strCmd, LoadType nType, string strDir, bool bProj,
            double dDist1, double dVal1, double dDist2, double dVal2,
            double dDist3, double dVal3, double dDist4, double dVal4,
            string strDesc, string strGroup)
        {
            this.nElemK = nElemK;
            this.strCmd = strCmd;
            this.nType = nType;
            this.strDir = strDir;
            this.bProj = bProj;
            this.dDist1 = dDist1;
            this.dVal1 = dVal1;
            this.dDist2 = dDist2;
            this.dVal2 = dVal2;
            this.dDist3 = dDist3;
            this.dVal3 = dVal3;
            this.dDist4 = dDist4;
            this.dVal4 = dVal4;
            this.strDesc = strDesc;
            this.strGroup = strGroup;
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Element, load type and direction, e.g. "12:UNILOAD:GZ": the record key of the load
        /// within its load case.
        /// </summary>
        public string GetRefKey()
        {
            return string.Format("{0}:{1}:{2}", nElemK, nType, strDir);
        }

        /// <summary>
        /// Orders by element, command, type, direction and projection, then the distance/value
        /// pairs (within 1e-10), then description and group.
        /// </summary>
        public override int CompareTo(object obj)
        {
            BeamLoad dt = (BeamLoad)obj;

            int nComp = nElemK.CompareTo(dt.nElemK);
            if (nComp != 0) return nComp;
            nComp = string.CompareOrdinal(strCmd, dt.strCmd);
            if (nComp != 0) return nComp;
            nComp = nType.CompareTo(dt.nType);
            if (nComp != 0) return nComp;
            nComp = string.CompareOrdinal(strDir, dt.strDir);
            if (nComp != 0) return nComp;
            nComp = bProj.CompareTo(dt.bProj);
            if (nComp != 0) return nComp;

            double[] pairs = { dDist1, dVal1, dDist2, dVal2, dDist3, dVal3, dDist4, dVal4 };
            double[] otherPairs = { dt.dDist1, dt.dVal1, dt.dDist2, dt.dVal2, dt.dDist3, dt.dVal3, dt.dDist4, dt.dVal4 };
            for (int i = 0; i < pairs.Length; i++)
            {
                nComp = CompareDouble(pairs[i], otherPairs[i], 1e-10);
                if (nComp != 0) return nComp;
            }

            nComp = string.CompareOrdinal(strDesc, dt.strDesc);
            if (nComp != 0) return nComp;
            return string.CompareOrdinal(strGroup, dt.strGroup);
        }
    }
}
