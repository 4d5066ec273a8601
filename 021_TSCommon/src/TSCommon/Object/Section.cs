/*
 * Section holds a shape code, two size arrays and a set of numeric section properties, with string
 * constants for the shape codes. SectPro is the pool-storable wrapper that owns one Section and an
 * offset. A new Section starts as shape GEN with both flags false and both size arrays filled with
 * zeros.
 */
using System;
using TSCommon.TSBasePool;

namespace TSCommon.Object
{
    public class Section
    {
        /// <summary>
        /// Length the constructor gives SizeI and SizeJ, so valid indexes run from 0 to 59.
        /// </summary>
        public const int D_SECT_SIZE_NUM_MAX = 60;

        public const string D_SECT_SHAPE_REG_L = "L";
        public const string D_SECT_SHAPE_REG_C = "C";
        public const string D_SECT_SHAPE_REG_H = "H";
        public const string D_SECT_SHAPE_REG_T = "T";
        public const string D_SECT_SHAPE_REG_B = "B";
        public const string D_SECT_SHAPE_REG_P = "P";
        public const string D_SECT_SHAPE_REG_SB = "SB";
        public const string D_SECT_SHAPE_REG_SR = "SR";
        public const string D_SECT_SHAPE_REG_2L = "2L";
        public const string D_SECT_SHAPE_REG_2C = "2C";
        public const string D_SECT_SHAPE_REG_CC = "CC";
        public const string D_SECT_SHAPE_REG_URIB = "URIB"; 
        public const string D_SECT_SHAPE_REG_OCT = "OCT";
        public const string D_SECT_SHAPE_REG_SOCT = "SOCT";
        public const string D_SECT_SHAPE_REG_TRK = "TRK";
        public const string D_SECT_SHAPE_REG_STRK = "STRK";
        public const string D_SECT_SHAPE_REG_HTRK = "HTRK";
        public const string D_SECT_SHAPE_REG_CL = "CL";
        public const string D_SECT_SHAPE_REG_ROCT = "ROCT";
        public const string D_SECT_SHAPE_REG_BSTF = "BSTF";
        public const string D_SECT_SHAPE_REG_PSTF = "PSTF";
        public const string D_SECT_SHAPE_REG_GEN = "GEN";
        public const string D_SECT_SHAPE_REG_UDT = "UDT";
        public const string D_SECT_SHAPE_REG_CB = "CB";
        public const string D_SECT_SHAPE_REG_UP = "UP";
        public const string D_SECT_SHAPE_REG_Z = "Z";

        /// <summary>
        /// Kept apart from the D_SECT_SHAPE_REG_ codes under its own prefix.
        /// </summary>
        public const string D_SECT_SHAPE_COMA_H2T = "H2T";

        /// <summary>
        /// The setters accept any array, so a replaced SizeI or SizeJ may be shorter than
        /// D_SECT_SIZE_NUM_MAX or null.
        /// </summary>
        public double[] SizeI { get; set; }
        public double[] SizeJ { get; set; }

        public bool bvariable { get; set; }
        public bool bRoll { get; set; }
        /// <summary>
        /// A plain string, so nothing limits it to the shape constants above.
        /// </summary>
        public string Type { get; set; }
        public double A { get; set; }
        public double Avy { get; set; }
        public double Avz { get; set; }
        public double G { get; set; }
        public double It { get; set; }
        public double Iw { get; set; }
        public double Iy { get; set; }
        public double Iyy { get; set; }
        public double Iz { get; set; }
        public double Izz { get; set; }
        public double Wplyy { get; set; }
        public double Wplzz { get; set; }
        public double Wyy { get; set; }
        public double Wzz { get; set; }
        public string Name { get; set; }

        public Section()
        {
            this.Type = D_SECT_SHAPE_REG_GEN;
            this.bvariable = false;
            this.bRoll = false;

            SizeI = new double[D_SECT_SIZE_NUM_MAX];
            SizeJ = new double[D_SECT_SIZE_NUM_MAX];
        }


    }

    public class SectPro : ObjectData
    {

        /// <summary>
        /// 로컬 딕셔너리 ID
        /// </summary>
        public int ID { get; set; }
        /// <summary>
        /// A public field created in the constructor; OffSet has no initialiser and keeps its
        /// default until assigned.
        /// </summary>
        public Section RegularSect;
        public T_SectOffset OffSet { get; set; }
        public SectPro()
        {
            RegularSect = new Section();
        }


    }

}
