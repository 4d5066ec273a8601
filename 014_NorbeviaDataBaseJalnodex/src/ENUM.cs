using System;

namespace Norbevia.DataBase.Jalnodex
{
	/// <summary>
	/// Explicit values; keep them stable if numbers are stored or exchanged.
	/// Other parts name some members differently; those names are aliases of the same value.
	/// Where a value has several names, the runtime's ToString finds the name by a binary search
	/// over the members in declaration order, so each canonical name sits at the place that search
	/// lands on (the aliases around it), which keeps the text written to model files canonical.
	/// </summary>
	public enum ElementType
	{
		UNDEFINED = 0,
		NONE = 0,
		TRUSS = 1,
		BEAM = 2,
		COLUMN = 3,
		BRACE = 4,
		TENSTR = 5,
		TENSION_ONLY = TENSTR,
		COMPTR = 6,
		COMPRESSION_SOLT = COMPTR,
		PLATE = 7,
		PLANE_STRESS = 8,
		PLSTRS = 8,		
		PLSTRN = 9,
		AXISYM = 10,
		SOLID = 11,
		WALL = 12,
		NODE = 13,
		SHELL = 14,
		PLANE = 15,
		AREA = 16,
		QUAD = 17,
		FLOOR = 18,
		HWALL = 19,
		PLATEWALL = 20,
		SBCBRACE = 21,
		TENSTRBRACE = 22,
		COMPSTRBRACE = 23,
		LINEARBRACE = 24,
		VOIDELEMENT = 25,
		PLANAR = 26,
		General = 27,
		eBeam = 28,
		e2DBeam = 29,
		/// <summary>
		/// A line element, so below PLATE like the others; declared last because the runtime
		/// orders the values unsigned.
		/// </summary>
		STIFF_BEAM = -1
	}

    public enum BCType
	{
        Point = 0,  // Nodal Boundary Condition
        Line,       // Line Boundary Condition
        Area,        // Area Boundary Condition        
    }

    public enum BCState
    {
        Fixed = 0,  // Fixed
        Pinned,     // Pinned
        Roller,     // Roller
        User        // User Specified
    }

    public enum BCTranslationRotation
    {
        Fixed = 0,
        Released,
        Spring,
    }

    /// <summary>
    /// Descriptions are Chinese display labels, read by code that uses DescriptionAttribute.
    /// </summary>
    public enum LoadType
	{
        POINT_LOAD = 0,
        eConcentratedForce = 0,
		[System.ComponentModel.Description("集中荷载")]
        CONLOAD = 0,
        POINT_MOMENT = 1,
        [System.ComponentModel.Description("集中弯矩")]
        CONMOMENT = 1,
        eConcentratedMoment = CONMOMENT,
		[System.ComponentModel.Description("分布荷载")]
        UNILOAD,
        LINE_LOAD = UNILOAD,
        eConfiguredForce = UNILOAD,
        BEAM = UNILOAD,
		[System.ComponentModel.Description("分布弯矩")]
        UNIMOMENT,
        LINE_MOMENT = UNIMOMENT,
        eConfiguredMoment = UNIMOMENT,
        BEAM_T = UNIMOMENT
	}

    public enum SectionType
    {
        STEEL = 0,
        DBUSER = 0,                   // Steel, Custom, SRC(DB USER) 
        GENERAL = DBUSER,
        BEAMCOLUMN = DBUSER,          // a catalogue section read from one record
        VALUE,                        // PSC, General, Tapered Steel
        SRC,                          
        COMPOSITE = 3,                // two catalogue parts (m_Sect1, m_Sect2)
        COMBINED = 3,                     
        TAPERED,                      
        BRACING,                      // a catalogue brace whose second name (strName2) gives sizes 4-7
    }

    public enum MaterialType
	{
		STEEL = 0,                          // Code-Based
		CONCRETE = 1,
		CONC = 1,                           // Code-Based
		SRC,                                // Composite (C+S)
		USER,                               // From SRC
		OTHER = USER
	}

    /// <summary>
    /// How a MatlData is given, as MatlData.DBTypoe() returns it: by code and database names, or
    /// by values.
    /// </summary>
    public enum MatType
    {
        DBName = 1,
        Value = 2
    }

    /// <summary>
    /// All = 0 is a filter value; new objects start as Original.
    /// </summary>
    public enum MemberStatus
    {
        All = 0,
        Original,
        Edit,
        Delete,
        New
    }

    /// <summary>
    /// Names double as the text parsed by STLDCase.GetTypeByString, so renaming a member changes
    /// which strings parse.
    /// </summary>
    public enum LoadCaseType
    {
        DEAD = 0,
        [System.ComponentModel.Description("恒荷载")]
        D = 0,
        LIVE = 1,
        [System.ComponentModel.Description("活荷载")]
        L = 1,
        [System.ComponentModel.Description("屋面活荷载")]
        LR,
        [System.ComponentModel.Description("风荷载")]
        W,
        WIND = W,
        EARTHQUAKE = 4,
        [System.ComponentModel.Description("地震荷载")]
        E = 4,
        SNOW = 5,
        [System.ComponentModel.Description("雪荷载")]
        S = 5,
        [System.ComponentModel.Description("雨荷载")]
        R,
        [System.ComponentModel.Description("冰压力")]
        IP,
        [System.ComponentModel.Description("地面压力")]
        EP,
        [System.ComponentModel.Description("地下水压力")]
        WP,
        [System.ComponentModel.Description("流体压力")]
        FP,
        [System.ComponentModel.Description("流水压力")]
        SF,
        [System.ComponentModel.Description("浮力")]
        B,
        [System.ComponentModel.Description("徐变")]
        CR,
        [System.ComponentModel.Description("收缩")]
        SH,
        TM = 15,
        [System.ComponentModel.Description("温度")]
        T = 15,
        [System.ComponentModel.Description("预应力")]
        PS,
        [System.ComponentModel.Description("施工阶段荷载")]
        CS,
        [System.ComponentModel.Description("施工荷载")]
        ER,
        [System.ComponentModel.Description("汽车冲击力")]
        IL,
        [System.ComponentModel.Description("活荷载引起的纵向内力")]
        BK,
        [System.ComponentModel.Description("与车辆活荷载同时作用的风荷载")]
        WL,
        [System.ComponentModel.Description("离心力")]
        CF,
        [System.ComponentModel.Description("冲击力")]
        CO,
        [System.ComponentModel.Description("温度梯度")]
        TPG,
        [System.ComponentModel.Description("水平地震")]
        RSH,
        [System.ComponentModel.Description("竖向地震")]
        RSV,
        /// <summary>
        /// Fallback for unrecognised load case text.
        /// </summary>
        [System.ComponentModel.Description("用户自定义")]
        USER,
        OTHER = USER
    }

    public enum LoadCombType
    {
        LCCB_GENERAL = 0,
        GEN = 0,
        STEEL,
        CONC,
        SRC,
        FDN,
        // How the cases are combined, as the LOADCOMB kind field reads it.
        ADD,
        MIN,
        ABS,
        SRSS
    }

    public enum LoadCombActive
    {
        INACTIVE = 0,
        ACTIVE,
        IsActive = ACTIVE,
        SERVICE,
        SPECIAL,
        VERTICAL,
        STRENGTH
    }

    public enum ElemLineType
    {
        CCWARC = 0,     // Counter Clock Wise Arc
        LINE,
        CWARC           // Clock Wise Arc
    }

    // Cutting Pattern of <SLAB.1>
    public enum SubLoadCaseType
    {      
        DL = 0,
        PL_1,
        PL_2,
        PL_3,
        PL_4,
        CYL_1,
        CYL_2,
        CYL_3,
        ML_1,
        ML_2,
        ML_4,
        EL_1,
        EL_2,
        EL_3,
        EL_4,
        DGL_2,
        QDL_2,
        FL1_A_z,
        FL1_A_c,
        FL1_B_z,
        FL1_B_c,
        FL1_C_z,
        FL1_C_c,
        FL1_D_z,
        FL1_D_c,
        FL2_A_z,
        FL2_A_c,
        FL2_B_z,
        FL2_B_c,
        FL2_C_z,
        FL2_C_c,
        FL2_D_z,
        FL2_D_c,
        FL2_E_z,
        FL2_E_c,
        FL2_F_z,
        FL2_F_c,
        FL3_A_z,
        FL3_A_c,
        FL3_B_z,
        FL3_B_c,
        FL4_A_z,
        FL4_A_c,
        FL4_B_z,
        FL4_B_c,
        FL4_C_z,
        FL4_C_c,
        FL4_D_z,
        FL4_D_c,
        FL4_E_z,
        FL4_E_c,
        FL4_F_z,
        FL4_F_c,
        FL4_G_z,
        FL4_G_c,
        FL5_A_z,
        FL5_A_c,
        FL5_B_z,
        FL5_B_c,
        FL5_C_z,
        FL5_C_c,
        FL5_D_z,
        FL5_D_c,
        FL5_E_z,
        FL5_E_c,
        FL6_A_z,
        FL6_A_c,
        FL6_B_z,
        FL6_B_c,
        FL7_A_z,
        FL7_A_c,
        FL7_B_z,
        FL7_B_c,
        FL8_A_z,
        FL8_A_c,
        FL8_B_z,
        FL8_B_c,
        FL9_A_z,
        FL9_A_c,
        FL9_B_z,
        FL9_B_c,
        FL10_A_z,
        FL10_A_c,
        FL10_B_z,
        FL10_B_c,
        FL11_z,
        FL11_c,
        FL12_A_z,
        FL12_A_c,
        FL12_B_z,
        FL12_B_c,
        FL12_C_z,
        FL12_C_c,
        FL12_D_z,
        FL12_D_c,
        FL13_z,
        FL13_c,
        WLX,
        WLY,
        RSX,
        RSY,
        EX,
        EY,
        RSV,
        S,
        T,
        /// <summary>
        /// Terminal placeholder value.
        /// </summary>
        NULL
    }

    // Type of Beam,Column
    public enum MEMBERTYPE
    {
        NONE = 0,
        COLUMN,
        BEAM,
        BRACE,
        SLAB,
        WALL
    }
}

namespace norbevia.convert
{
	/// <summary>
	/// Scale factors to newtons.
	/// </summary>
	public enum FORCEUNIT{ N, KN } ;
	/* N : Newton, 1, KN : kilo Newton, 1000, */
	public enum LENGTHUNIT{ MM, CM, M } ;
	/* MM : millimet, 0.001, CM : centimeter, 0.01, M : meter, 1, */
}
