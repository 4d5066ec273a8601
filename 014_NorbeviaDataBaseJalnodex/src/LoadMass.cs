/*
 * Mass-conversion settings made of case names with parallel factors, a direction, four inclusion
 * flags and a gravity value, ordered field by field.
 */
namespace Norbevia.DataBase.Jalnodex
{
    public class LoadMass : IJalnodexObject
    {
        public string strDir;
        public bool bNodal, bBeam, bFloor, bPres;
        public double dGrav;
        public string[] caseName;
        public double[] FactorValue;

        /// <summary>
        /// All four flags start on and the direction starts as "XY"; the arrays stay null and dGrav
        /// keeps the field default of 0.0.
        /// </summary>
        public LoadMass()
        {
            strDir = "XY";
            bNodal = true;
            bBeam = true;
            bFloor = true;
            bPres = true;
        }
        
        /// <summary>
        /// The case names, the factors, the direction, the flags and the gravity value are all
        /// compared, so a change to any of them counts.
        /// </summary>
        public override int CompareTo(object obj)
        {
            LoadMass lm = (LoadMass)obj;
            int nComp = 0;

            nComp = IJalnodexObject.Compare<string>(caseName, lm.caseName);
            if (nComp != 0) return nComp;

            nComp = IJalnodexObject.Compare<double>(FactorValue, lm.FactorValue);
            if (nComp != 0) return nComp;

            // The direction is compared ordinally, so "xy" and "XY" sort as different values.
            nComp = string.CompareOrdinal(strDir, lm.strDir);
            if (nComp != 0) return nComp;
            nComp = bNodal.CompareTo(lm.bNodal);
            if (nComp != 0) return nComp;
            nComp = bBeam.CompareTo(lm.bBeam);
            if (nComp != 0) return nComp;
            nComp = bFloor.CompareTo(lm.bFloor);
            if (nComp != 0) return nComp;
            nComp = bPres.CompareTo(lm.bPres);
            if (nComp != 0) return nComp;
            // Gravity comes last and goes through the base CompareDouble with 1e-10 as its third
            // argument.
            nComp = CompareDouble(dGrav, lm.dGrav, 1e-10);

            return nComp;
        }
    }
}
