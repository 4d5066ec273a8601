/*
 * Describes a material as a type, a name, thermal values and two MatlData blocks, each holding
 * either a code and database name or directly entered elastic constants. Both MatlData.SetData
 * overloads call Initial first, so any field a call does not set falls back to its default. Each
 * Material constructor ends with both blocks set, from defaults, from names, from numbers or from
 * blocks the caller passes. CompareTo lets the base comparison decide first; then, depending on
 * whether the other material has a code name, it compares either the first block's constants or
 * the names.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public struct MatlData
    {
        public string strCodeName;	// KL1
        public string strDBName;	// A4

        public double dElast;	// Mat1.E1
        public double dPoisn;	// Mat1.U12
        public double dThermal;	// Mat1.a1
        public double dDen;		// Mat1.Ro
        public double dMass; 	// Mat1.Ma

        /// <summary>
        /// Copies every field; plain assignment of this struct gives the same result, since
        /// assignment copies the value.
        /// </summary>
        public MatlData(MatlData data)
        {
            strCodeName = data.strCodeName;
            strDBName = data.strDBName;
            dElast = data.dElast;
            dPoisn = data.dPoisn;
            dThermal = data.dThermal;
            dDen = data.dDen;
            dMass = data.dMass;
        }
        /// <summary>
        /// 1: user-data
        /// 2: speicified-data
        /// </summary>
        /// <returns></returns>
        public int DBTypoe()
        {
            // Returns 1 only when both the code name and the database name are non-empty, and 2
            // otherwise, so a block after Initial alone gives 2. Null names throw, so a default
            // struct needs Initial or SetData before this call.
            if (strCodeName.Length > 0 &&
                strDBName.Length > 0)
                return 1;

            return 2;
        }

        /// <summary>
        /// Both names become empty here, and an empty code name is what Material.CompareTo checks
        /// to choose its comparison branch.
        /// </summary>
        public void Initial()
        {
            strCodeName = string.Empty;
            strDBName = string.Empty;
            dElast = 206000.0;
            dPoisn = 0.3;
            dThermal = 10.0;
            dDen = 10.0;
            dMass = 10.0;
        }

        public void SetData(string strCode, string strDBName)
        {
            // Resetting first returns the numeric values to their defaults, so only the two names
            // come from this call.
            Initial();
            strCodeName = strCode;
            this.strDBName = strDBName;
        }

        public void SetData(double dElast, double dPoisn, double dThermal,
            double dDen, double dMass)
        {
            // Resetting first also empties both names, so the block reads as directly entered
            // data; Material passes 0.0 as the mass.
            Initial();
            this.dElast = dElast;
            this.dPoisn = dPoisn;
            this.dThermal = dThermal;
            this.dDen = dDen;
            this.dMass = dMass;
        }
    }


    public class Material : IJalnodexObject
    {
        public MaterialType matType;
        public string strName;
        public double dSpheat;
        public double dHeatco;

        // norbevia 에 없는 데이터들
        public string dPlast;        //Nonlinear 에서 사용됨
        public char cTunit;
        public bool bMass;  //norbevia v745 .lbd export 시엔 없지만 .prd 에는 있음...
        public double dDampRatio;

        /// <summary>
        /// m_Mat1 is the block that the name and number constructors fill and the only one
        /// CompareTo reads; m_Mat2 is either reset or copied from a block the caller passes.
        /// </summary>
        public MatlData m_Mat1;
        public MatlData m_Mat2;
        /// <summary>
        /// Defaults are type CONC, no mass, temperature unit 'C' and damping ratio 0.05, with both
        /// blocks reset.
        /// </summary>
        public Material()
        {
            // Element 초기화
            m_Mat1.Initial();
            m_Mat2.Initial();

            ID = 0;
            matType = MaterialType.CONC;
            strName = "";
            dSpheat = 0.0;
            dHeatco = 0.0;
            bMass = false;

            dPlast = "";
            cTunit = 'C';
            dDampRatio = 0.05;

            Status = MemberStatus.Original;
        }

        public Material(int nId, MaterialType matType, string strName,
          double dSpheat, double dHeatco, bool bMass,
          string strCode, string strDBName)
        {
            // Element 초기화
            m_Mat1.Initial();
            m_Mat2.Initial();

            ID = nId;
            this.matType = matType;
            this.strName = strName;
            this.dSpheat = dSpheat;
            this.dHeatco = dHeatco;
            this.bMass = bMass;

            // Only the names come from the arguments, so the first block's elastic constants stay
            // at the Initial defaults.
            m_Mat1.SetData(strCode, strDBName);

            dPlast = "";
            cTunit = 'C';
            dDampRatio = 0.05;

            Status = MemberStatus.Original;
        }

        public Material(int nId, MaterialType matType, string strName,
            bool bMass, double dElast, double dPoisn, double dThermal,
            double dDen)
        {
            // Element 초기화
            m_Mat1.Initial();
            m_Mat2.Initial();

            ID = nId;
            this.matType = matType;
            this.strName = strName;

            // Both thermal values are fixed at 0.0 in this form; the first block gets the given
            // constants, a mass of 0.0 and empty names.
            dSpheat = 0.0;
            dHeatco = 0.0;
            this.bMass = bMass;

            dPlast = "";
            cTunit = 'C';
            dDampRatio = 0.05;

            m_Mat1.SetData(dElast, dPoisn, dThermal, dDen, 0.0);

            Status = MemberStatus.Original;
        }

        public Material(int nId, MaterialType matType, string strName,
            double dSpheat, double dHeatco, bool bMass,
            MatlData Mat1, MatlData Mat2)
        {
            ID = nId;
            this.matType = matType;
            this.strName = strName;
            this.dSpheat = dSpheat;
            this.dHeatco = dHeatco;
            this.bMass = bMass;

            dPlast = "";
            cTunit = 'C';
            dDampRatio = 0.05;

            // MatlData is a struct, so the material holds its own copies and later changes to the
            // arguments do not reach it.
            m_Mat1 = Mat1;
            m_Mat2 = Mat2;

            Status = MemberStatus.Original;
        }

        public Material(int nId, MaterialType matType, string strName,
            bool bMass,
            MatlData Mat1, MatlData Mat2)
        {
            // Element 초기화
            m_Mat1.Initial();
            m_Mat2.Initial();

            ID = nId;
            this.matType = matType;
            this.strName = strName;

            dSpheat = 0.0;
            dHeatco = 0.0;
            this.bMass = bMass;

            dPlast = "";
            cTunit = 'C';
            dDampRatio = 0.05;

            // The assignments replace what Initial just set; this form differs from the one above
            // only in fixing both thermal values at 0.0.
            m_Mat1 = Mat1;
            m_Mat2 = Mat2;

            Status = MemberStatus.Original;
        }

        public Material(Material matD)
        {
            // Element 초기화
            m_Mat1.Initial();
            m_Mat2.Initial();

            ID = matD.ID;
            matType = matD.matType;
            strName = matD.strName;
            dSpheat = matD.dSpheat;
            dHeatco = matD.dHeatco;
            bMass = matD.bMass;
            // The blocks are copied by value, so changing the copy's blocks leaves the source
            // untouched.
            m_Mat1 = matD.m_Mat1;
            m_Mat2 = matD.m_Mat2;

            dPlast = matD.dPlast;
            cTunit = matD.cTunit;
            dDampRatio = matD.dDampRatio;

            Status = matD.Status;
        }

        public override int CompareTo(object obj)
        {
            Material material = (Material)obj;
            int nComp = 0;

            // Only a 0 from the base comparison moves on to the material data.
            nComp = base.CompareTo(material);
            if (nComp != 0)
                return nComp;

            // 사용자가 물성을 직접 입력한 경우
            if (material.m_Mat1.strCodeName == "")
            {
                // Elasticity 비교
                double dElasDiff = m_Mat1.dElast - material.m_Mat1.dElast;
                if (dElasDiff > 1e-10) return 1;
                if (dElasDiff < -1e-10) return -1;

                // Poisson비 비교
                double dPoisnDiff = m_Mat1.dPoisn - material.m_Mat1.dPoisn;
                if (dPoisnDiff > 1e-10) return 1;
                if (dPoisnDiff < -1e-10) return -1;

                // Thermal 비교
                double dThermalDiff =
                    m_Mat1.dThermal - material.m_Mat1.dThermal;
                if (dThermalDiff > 1e-10) return 1;
                if (dThermalDiff < -1e-10) return -1;

                // Density 비교
                double dDenDiff = m_Mat1.dDen - material.m_Mat1.dDen;
                if (dDenDiff > 1e-10) return 1;
                if (dDenDiff < -1e-10) return -1;
            }
            // Code + Database를 이용하여 물성을 지정한 경우
            else
            {
                // The blocks are not read on this branch: a name difference returns 1, and equal
                // names fall through to 0.
                if (strName != material.strName)
                    return 1;
            }
            return 0;
        }
    }
}
