/*
 * Holds a material record keyed by an integer ID, with a name, mass density, Poisson ratio,
 * thermal coefficient, Young modulus and an integer category; the class only stores values and
 * enforces no units, ranges or category codes.
 */
using System;
using TSCommon.TSBasePool;

namespace TSCommon.Object
{
    public class Material : ObjectData
    {
        public int ID
        {
            get;set;
        }

        public string Name 
        {
            get;set;
        }

        public double MassDensity
        {
            get;set;
        }

        public double PoissonRatio
        {
            get;set;
        }

        public double ThermaCoefficient
        {
            get;set;
        }

        public double YoungModulus
        {
            get;set;
        }

        public int Category 
        {
            get;set;
        }

    }
}
