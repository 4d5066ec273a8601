//하중
namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 하중 케이스 이름
    /// </summary>
    public enum PDMS_LoadCaseType
    {
        /// <summary>
        /// Values are sequential from zero, so inserting or reordering a member shifts every later
        /// number and changes any stored or serialized load case index.
        /// </summary>
        PL_DL = 0,      //DL DEAD LOAD
        PL_ED,          //ED EARTH PRESSURE LOAD
        PL_ODL,         //ODL Dead Load(Plant Dead Load)
        PL_EL,          //EL FREE FIELD EARTHPRESSUR LOAD
        PL_OLL,         //OLL Dead Live Load (Plant Live Load)
        PL_PL,          //PL PIPING LOAD
        PL_TNL,         //TNL TANK LOAD
        PL_FL1,         //FL1 FLUID LOAD
        PL_FL2,         //FL2 FLUID LOAD
        PL_FL3,         //FL3 FLUID LOAD
        PL_FL4,         //FL4 FLUID LOAD
        PL_FL5,         //FL5 FLUID LOAD
        PL_FL6,         //FL6 FLUID LOAD
        PL_FL7,         //FL7 FLUID LOAD
        PL_ML,          //ML MACHINERY LOAD
        PL_RL1,         //RL1 REACTION LOAD
        PL_RL2,         //RL2 REACTION LOAD
        PL_CVA,         //CVA CONVEYOR AXIAL LOAD
        PL_CVB,         //CVB CONVEYOR VERTICAL LOAD
        PL_CHA,         //CHA CONVEYOR AXIAL LOAD(HORIZONTAL)
        PL_CHB,         //CHB CONVEYOR HORIZONTAL LOAD
        PL_CZ,          //CZ CONVEYOR LOAD REACTION FORCE
        PL_JL,          //JL JET LOAD
        PL_WX,          //WX WINDLOAD
        PL_WY,          //WY WINDLOAD
        PL_EX,          //EX SEISMIC LOAD
        PL_EY,          //EY SEISMIC LOAD
        PL_EZ,          //EZ SEISMIC LOAD

        /// <summary>
        /// m_All follows the last load case, so its value equals the count of real load cases; keep
        /// it last.
        /// </summary>
        m_All
    }
}

//지간배분비율표
namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 지간배분비율표 타입
    /// </summary>
    public enum PDMS_RatioType
    {
        e_Subentry_Basic,
        e_Subentry_Quake,
        e_Subentry_Perma,
        e_Combin,
        e_Discount_Major,
        e_Discount_Sub,
        e_Permanence,
        e_Quake,   
        /// <summary>
        /// e_All follows the last ratio table type, so its value equals their count; keep it last
        /// and add new types above it.
        /// </summary>
        e_All
    }
}
