namespace Norbevia.DataBase.Jalnodex
{
    public class LoadMass : IJalnodexObject
    {
        public string strDir;
        public bool bNodal, bBeam, bFloor, bPres;
        public double dGrav;
        public string[] caseName;
        public double[] FactorValue;

        public LoadMass()
        {
            strDir = "XY";
            bNodal = true;
            bBeam = true;
            bFloor = true;
            bPres = true;
        }
        
        /// <summary>
        /// Only the case names and the factors are compared. The direction, the flags and the
        /// gravity setting do not count as changes.
        /// </summary>
        public override int CompareTo(object obj)
        {
            LoadMass lm = (LoadMass)obj;
            int nComp = 0;

            nComp = IJalnodexObject.Compare<string>(caseName, lm.caseName);
            if (nComp != 0) return nComp;

            nComp = IJalnodexObject.Compare<double>(FactorValue, lm.FactorValue);
            if (nComp != 0) return nComp;

            return nComp;
        }
    }
}
