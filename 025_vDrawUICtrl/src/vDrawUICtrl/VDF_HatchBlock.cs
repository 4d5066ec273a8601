/*
 * Gathers hatch pattern names as string constants in VDF_HatchBlock, letting callers write a
 * checked identifier instead of the literal. Each constant's value is its own name, except that a
 * hyphen in the value becomes an underscore in the identifier, since a C# identifier cannot hold a
 * hyphen; AR_B816 holds "AR-B816", for example. The class has no instances, methods or checks,
 * only const string fields.
 */
using MiviTro.Geometry;
#region 填充替代的名称定义类

namespace vDrawUICtrl
{
    /// <summary>
    /// The values are ordinary strings, so any of them can be stored in a string field such as
    /// VDF_FigHatch.m_strHatchPatten or m_strHatchBlock, or used as a VDF_FigHatchMgr key. The
    /// manager's dictionary uses the default ordinal, case-sensitive comparer, so "ANSI31" and
    /// "ansi31" are different keys. Being const, the values cannot change at run time, and a name
    /// not listed here can still be used by passing the literal directly.
    /// </summary>
    public class VDF_HatchBlock
    {
        /// <summary>ANGLE</summary>
        public const string ANGLE = "ANGLE";

        /// <summary>ANSI31</summary>
        public const string ANSI31 = "ANSI31";

        /// <summary>ANSI32</summary>
        public const string ANSI32 = "ANSI32";

        /// <summary>ANSI33</summary>
        public const string ANSI33 = "ANSI33";

        /// <summary>ANSI34</summary>
        public const string ANSI34 = "ANSI34";

        /// <summary>ANSI35</summary>
        public const string ANSI35 = "ANSI35";

        /// <summary>ANSI36</summary>
        public const string ANSI36 = "ANSI36";

        /// <summary>ANSI37</summary>
        public const string ANSI37 = "ANSI37";

        /// <summary>ANSI38</summary>
        public const string ANSI38 = "ANSI38";

        /// <summary>AR-B816</summary>
        public const string AR_B816 = "AR-B816";

        /// <summary>AR_B816C</summary>
        public const string AR_B816C = "AR-B816C";

        /// <summary>AR_B88</summary>
        public const string AR_B88 = "AR-B88";

        /// <summary>AR_BRELM</summary>
        public const string AR_BRELM = "AR-BRELM";

        /// <summary>AR_BRSTD</summary>
        public const string AR_BRSTD = "AR-BRSTD";

        /// <summary>AR_CONC</summary>
        public const string AR_CONC = "AR-CONC";

        /// <summary>AR_HBONE</summary>
        public const string AR_HBONE = "AR-HBONE";

        /// <summary>AR_PARQ1</summary>
        public const string AR_PARQ1 = "AR-PARQ1";

        /// <summary>AR_RROOF</summary>
        public const string AR_RROOF = "AR-RROOF";

        /// <summary>AR_RSHKE</summary>
        public const string AR_RSHKE = "AR-RSHKE";

        /// <summary>AR_SAND</summary>
        public const string AR_SAND = "AR-SAND";

        /// <summary>BOX</summary>
        public const string BOX = "BOX";

        /// <summary>BRASS</summary>
        public const string BRASS = "BRASS";

        /// <summary>BRICK</summary>
        public const string BRICK = "BRICK";

        /// <summary>BRSTONE</summary>
        public const string BRSTONE = "BRSTONE";

        /// <summary>CLAY</summary>
        public const string CLAY = "CLAY";

        /// <summary>CORK</summary>
        public const string CORK = "CORK";

        /// <summary>CROSS</summary>
        public const string CROSS = "CROSS";

        /// <summary>DASH</summary>
        public const string DASH = "DASH";

        /// <summary>DOLMIT</summary>
        public const string DOLMIT = "DOLMIT";

        /// <summary>DOTS</summary>
        public const string DOTS = "DOTS";

        /// <summary>EARTH</summary>
        public const string EARTH = "EARTH";

        /// <summary>ESCHER</summary>
        public const string ESCHER = "ESCHER";

        /// <summary>FLEX</summary>
        public const string FLEX = "FLEX";

        /// <summary>GRASS</summary>
        public const string GRASS = "GRASS";

        /// <summary>GRATE</summary>
        public const string GRATE = "GRATE";

        /// <summary>HEX</summary>
        public const string HEX = "HEX";

        /// <summary>HONEY</summary>
        public const string HONEY = "HONEY";

        /// <summary>HOUND</summary>
        public const string HOUND = "HOUND";

        /// <summary>INSUL</summary>
        public const string INSUL = "INSUL";

        /// <summary>LINE</summary>
        public const string LINE = "LINE";

        /// <summary>MUDST</summary>
        public const string MUDST = "MUDST";

        /// <summary>NET</summary>
        public const string NET = "NET";

        /// <summary>NET3</summary>
        public const string NET3 = "NET3";

        /// <summary>PLAST</summary>
        public const string PLAST = "PLAST";

        /// <summary>PLASTI</summary>
        public const string PLASTI = "PLASTI";

        /// <summary>SACNCR</summary>
        public const string SACNCR = "SACNCR";


        /// <summary>SQUARE</summary>
        public const string SQUARE = "SQUARE";

        /// <summary>STARS</summary>
        public const string STARS = "STARS";

        /// <summary>STEEL</summary>
        public const string STEEL = "STEEL";

        /// <summary>SWAMP</summary>
        public const string SWAMP = "SWAMP";

        /// <summary>TRANS</summary>
        public const string TRANS = "TRANS";

        /// <summary>TRIANG</summary>
        public const string TRIANG = "TRIANG";

        /// <summary>ZIGZAG</summary>
        public const string ZIGZAG = "ZIGZAG";
	}
}
#endregion
