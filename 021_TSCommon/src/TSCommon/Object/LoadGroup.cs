/*
 * Load group data exists in two forms: AnalysisLoadGroup mirrors the analysis platform's load
 * group with compatibility flags, a direction, a group id, a name and a typed code, while
 * LoadGroup is the pool-storable wrapper with its own ID, name and type that can also hold an
 * AnalysisLoadGroup. The two type enums give each load kind the same integer code, so a value
 * converts between them by casting through int. Nothing copies fields from one form to the other.
 */
using System;
using TSCommon.TSBasePool;

namespace TSCommon.Object
{
    /// <summary>
    /// Not derived from ObjectData, so it cannot go into a TSPool directly and is reached through
    /// LoadGroup.TeklaLoadGroup.
    /// </summary>
    public class AnalysisLoadGroup
    {
        /// <summary>
        /// Compatible and Incompatible are independent flags; nothing here stops both being true or
        /// both false, so any rule between them lives with the caller.
        /// </summary>
        public bool Compatible
        {
            get;set;
        }

        public LoadGroupDirectionEnum Direction
        {
            get;set;
        }

        public bool Incompatible
        {
            get;set;
        }

        /// <summary>
        /// Separate from the owning LoadGroup.ID; the two values are not kept in step here.
        /// </summary>
        public int LoadGroupID
        {
            get;set;
        }

        public string Name
        {
            get;set;
        }

        public LoadGroupTypeEnum Type
        {
            get;set;
        }

        /// <summary>
        /// Numbered 1 to 6 with no zero member, so an unset Direction reads as 0, which matches no
        /// name.
        /// </summary>
        public enum LoadGroupDirectionEnum
        {
            DIRECTION_X = 1,
            DIRECTION_Y = 2,
            DIRECTION_Z = 3,
            DIRECTION_NEGATIVE_X = 4,
            DIRECTION_NEGATIVE_Y = 5,
            DIRECTION_NEGATIVE_Z = 6
        }

        /// <summary>
        /// Codes come in one block per family: 1000 to 1019 for names ending in _EC, 2001 to 2007
        /// for _BS, 3001 to 3008 for _AISC, 6001 to 6007 for _FR_CM66, 7001 to 7007 for _FR_BAEL91,
        /// 8001 to 8010 for _UBC, 9001 to 9011 for _IBC and 9101 to 9110 for _ACI. The family can
        /// be read from the range; for example, 9104 falls in the 9101 block and is
        /// LOADM_WIND_LOAD_ACI. New codes belong in their family's block and in
        /// LoadGroup.LoadGroupType under the same number, so the two enums stay aligned.
        /// </summary>
        public enum LoadGroupTypeEnum
        {
            /// <summary>
            /// Zero is the value of an unset Type; LoadGroup.LoadGroupType has no member for it, so
            /// casting it across gives an unnamed 0.
            /// </summary>
            NOT_DEFINED = 0,
            LOADM_DEFAULT_GROUP = 1000,
            LOADM_SELF_WEIGHT_EC = 1001,
            LOADM_PERMANENT_LOAD_EC = 1002,
            LOADM_PRE_STRESS_LOAD_EC = 1003,
            LOADM_LIVE_LOAD_HOUSING_EC = 1004,
            LOADM_LIVE_LOAD_PUBLIC_BUILDINGS_EC = 1005,
            LOADM_LIVE_LOAD_THEATRES_RESTAURANTS_EC = 1006,
            LOADM_LIVE_LOAD_WAREHOUSES_EC = 1007,
            LOADM_LIVE_LOAD_STORAGE_BUILDINGS_EC = 1008,
            LOADM_TRAFFIC_LOAD_LIGHT_VEHICLES_EC = 1009,
            LOADM_TRAFFIC_LOAD_HEAVY_VEHICLES_EC = 1010,
            LOADM_TRAFFIC_LOAD_ROOFS_EC = 1011,
            LOADM_SNOW_LOAD_EC = 1012,
            LOADM_WIND_LOAD_EC = 1013,
            LOADM_FORCES_DUE_TO_TEMPERATURE_EFFECTS_EC = 1014,
            LOADM_IMPERFECTION_LOAD_DUE_TO_DEAD_LOADS_EC = 1015,
            LOADM_IMPERFECTION_LOAD_DUE_TO_LIVE_LOADS_EC = 1016,
            LOADM_IMPERFECTION_LOAD_DUE_TO_SNOW_LOADS_EC = 1017,
            LOADM_ACCIDENTAL_LOAD_EC = 1018,
            LOADM_EARTHQUAKE_LOAD_EC = 1019,
            LOADM_DEAD_LOAD_ALONE_BS = 2001,
            LOADM_DEADLOAD_BS = 2002,
            LOADM_IMPOSED_LOAD_BS = 2003,
            LOADM_WIND_LOAD_BS = 2004,
            LOADM_TEMPERATURE_LOAD_BS = 2005,
            LOADM_VERTICAL_CRANE_LOAD_BS = 2006,
            LOADM_HORIZONTAL_CRANE_LOAD_BS = 2007,
            LOADM_DEAD_LOAD_ALONE_AISC = 3001,
            LOADM_DEAD_LOAD_AISC = 3002,
            LOADM_LIVE_LOAD_AISC = 3003,
            LOADM_ROOF_LIVE_LOAD_AISC = 3004,
            LOADM_WIND_LOAD_AISC = 3005,
            LOADM_SNOW_LOAD_AISC = 3006,
            LOADM_RAINWATER_LOAD_AISC = 3007,
            LOADM_EARTHQUAKE_LOAD_AISC = 3008,
            LOADM_PERMANENT_LOAD_FR_CM66 = 6001,
            LOADM_EXPLOITATION_LOAD_FR_CM66 = 6002,
            LOADM_TEMPERATURE_LOAD_FR_CM66 = 6003,
            LOADM_WIND_LOAD_FR_CM66 = 6004,
            LOADM_SNOW_LOAD_FR_CM66 = 6005,
            LOADM_SEISMIC_LOAD_HORIZONTAL_FR_CM66 = 6006,
            LOADM_SEISMIC_LOAD_VERTICAL_FR_CM66 = 6007,
            LOADM_PERMANENT_LOAD_FR_BAEL91 = 7001,
            LOADM_EXPLOITATION_LOAD_FR_BAEL91 = 7002,
            LOADM_TEMPERATURE_LOAD_FR_BAEL91 = 7003,
            LOADM_WIND_LOAD_FR_BAEL91 = 7004,
            LOADM_SNOW_LOAD_FR_BAEL91 = 7005,
            LOADM_SEISMIC_LOAD_FR_BAEL91 = 7006,
            LOADM_ACCIDENTAL_LOAD_FR_BAEL91 = 7007,
            LOADM_DEAD_LOAD_UBC = 8001,
            LOADM_LIVE_LOAD_UBC = 8002,
            LOADM_ROOF_LIVE_LOAD_UBC = 8003,
            LOADM_WIND_LOAD_UBC = 8004,
            LOADM_SNOW_LOAD_UBC = 8005,
            LOADM_TEMPERATURE_LOAD_UBC = 8006,
            LOADM_FLUIDS_LOAD_UBC = 8007,
            LOADM_SOIL_LOAD_UBC = 8008,
            LOADM_PONDING_LOAD_UBC = 8009,
            LOADM_SEISMIC_LOAD_UBC = 8010,
            LOADM_DEAD_LOAD_IBC = 9001,
            LOADM_LIVE_LOAD_IBC = 9002,
            LOADM_ROOF_LIVE_LOAD_IBC = 9003,
            LOADM_WIND_LOAD_IBC = 9004,
            LOADM_SNOW_LOAD_IBC = 9005,
            LOADM_TEMPERATURE_LOAD_IBC = 9006,
            LOADM_FLUIDS_LOAD_IBC = 9007,
            LOADM_SOIL_LOAD_IBC = 9008,
            LOADM_RAIN_LOAD_IBC = 9009,
            LOADM_PONDING_LOAD_IBC = 9010,
            LOADM_SEISMIC_LOAD_IBC = 9011,
            LOADM_DEAD_LOAD_ACI = 9101,
            LOADM_LIVE_LOAD_ACI = 9102,
            LOADM_ROOF_LIVE_LOAD_ACI = 9103,
            LOADM_WIND_LOAD_ACI = 9104,
            LOADM_SEISMIC_LOAD_ACI = 9105,
            LOADM_SNOW_LOAD_ACI = 9106,
            LOADM_FLUIDS_LOAD_ACI = 9107,
            LOADM_SOIL_LOAD_ACI = 9108,
            LOADM_RAIN_LOAD_ACI = 9109,
            LOADM_TEMPERATURE_LOAD_ACI = 9110
        }
    }
   
    /// <summary>
    /// Pool-storable load group that MemberLoad and NodalLoad point to; its own Type and Name are
    /// independent of TeklaLoadGroup's Type and Name, so updating one leaves the other unchanged.
    /// </summary>
    public class LoadGroup : ObjectData
    {
        public int ID
        {
            get;set;
        }

        /// <summary>
        /// Starts null because no constructor assigns it; code that reads through it has to check
        /// it or set it first.
        /// </summary>
        public AnalysisLoadGroup TeklaLoadGroup
        {
            get;set;
        }

        public LoadGroupType Type
        {
            get;set;
        }

        public string Name
        {
            get;set;
        }

        /// <summary>
        /// Each member has the same integer as the LoadGroupTypeEnum member for the same load kind;
        /// for example, EUROCODE_SELF_WEIGHT and LOADM_SELF_WEIGHT_EC are both 1001, so
        /// (LoadGroupType)(int)t maps one to the other. There is no NOT_DEFINED member here, so an
        /// unset Type reads as 0.
        /// </summary>
        public enum LoadGroupType
        {
            EUROCODE_DEFAULT_GROUP = 1000,
            EUROCODE_SELF_WEIGHT = 1001,
            EUROCODE_PERMANENT_LOAD = 1002,
            EUROCODE_PRE_STRESS_LOAD = 1003,
            EUROCODE_LIVE_LOAD_HOUSING = 1004,
            EUROCODE_LIVE_LOAD_PUBLIC_BUILDINGS = 1005,
            EUROCODE_LIVE_LOAD_THEATRES_RESTAURANTS = 1006,
            EUROCODE_LIVE_LOAD_WAREHOUSES = 1007,
            EUROCODE_LIVE_LOAD_STORAGE_BUILDINGS = 1008,
            EUROCODE_TRAFFIC_LOAD_LIGHT_VEHICLES = 1009,
            EUROCODE_TRAFFIC_LOAD_HEAVY_VEHICLES = 1010,
            EUROCODE_TRAFFIC_LOAD_ROOFS = 1011,
            EUROCODE_SNOW_LOAD = 1012,
            EUROCODE_WIND_LOAD = 1013,
            EUROCODE_FORCES_DUE_TO_TEMPERATURE_EFFECTS = 1014,
            EUROCODE_IMPERFECTION_LOAD_DUE_TO_DEAD_LOADS = 1015,
            EUROCODE_IMPERFECTION_LOAD_DUE_TO_LIVE_LOADS = 1016,
            EUROCODE_IMPERFECTION_LOAD_DUE_TO_SNOW_LOADS = 1017,
            EUROCODE_ACCIDENTAL_LOAD = 1018,
            EUROCODE_EARTHQUAKE_LOAD = 1019,
            BRITISH_CODE_DEAD_LOAD_ALONE = 2001,
            BRITISH_CODE_DEADLOAD = 2002,
            BRITISH_CODE_IMPOSED_LOAD = 2003,
            BRITISH_CODE_WIND_LOAD = 2004,
            BRITISH_CODE_TEMPERATURE_LOAD = 2005,
            BRITISH_CODE_VERTICAL_CRANE_LOAD = 2006,
            BRITISH_CODE_HORIZONTAL_CRANE_LOAD = 2007,
            AISC_DEAD_LOAD_ALONE = 3001,
            AISC_DEAD_LOAD = 3002,
            AISC_LIVE_LOAD = 3003,
            AISC_ROOF_LIVE_LOAD = 3004,
            AISC_WIND_LOAD = 3005,
            AISC_SNOW_LOAD = 3006,
            AISC_RAINWATER_LOAD = 3007,
            AISC_EARTHQUAKE_LOAD = 3008,
            CM66_PERMANENT_LOAD_FR = 6001,
            CM66_EXPLOITATION_LOAD_FR = 6002,
            CM66_TEMPERATURE_LOAD_FR = 6003,
            CM66_WIND_LOAD_FR = 6004,
            CM66_SNOW_LOAD_FR = 6005,
            CM66_SEISMIC_LOAD_HORIZONTAL_FR = 6006,
            CM66_SEISMIC_LOAD_VERTICAL_FR = 6007,
            BAEL91_PERMANENT_LOAD_FR = 7001,
            BAEL91_EXPLOITATION_LOAD_FR = 7002,
            BAEL91_TEMPERATURE_LOAD_FR = 7003,
            BAEL91_WIND_LOAD_FR = 7004,
            BAEL91_SNOW_LOAD_FR = 7005,
            BAEL91_SEISMIC_LOAD_FR = 7006,
            BAEL91_ACCIDENTAL_LOAD_FR = 7007,
            UBC_DEAD_LOAD = 8001,
            UBC_LIVE_LOAD = 8002,
            UBC_ROOF_LIVE_LOAD = 8003,
            UBC_WIND_LOAD = 8004,
            UBC_SNOW_LOAD = 8005,
            UBC_TEMPERATURE_LOAD = 8006,
            UBC_FLUIDS_LOAD = 8007,
            UBC_SOIL_LOAD = 8008,
            UBC_PONDING_LOAD = 8009,
            UBC_SEISMIC_LOAD = 8010,
            IBC_DEAD_LOAD = 9001,
            IBC_LIVE_LOAD = 9002,
            IBC_ROOF_LIVE_LOAD = 9003,
            IBC_WIND_LOAD = 9004,
            IBC_SNOW_LOAD = 9005,
            IBC_TEMPERATURE_LOAD = 9006,
            IBC_FLUIDS_LOAD = 9007,
            IBC_SOIL_LOAD = 9008,
            IBC_RAIN_LOAD = 9009,
            IBC_PONDING_LOAD = 9010,
            IBC_SEISMIC_LOAD = 9011,
            ACI_DEAD_LOAD = 9101,
            ACI_LIVE_LOAD = 9102,
            ACI_ROOF_LIVE_LOAD = 9103,
            ACI_WIND_LOAD = 9104,
            ACI_SEISMIC_LOAD = 9105,
            ACI_SNOW_LOAD = 9106,
            ACI_FLUIDS_LOAD = 9107,
            ACI_SOIL_LOAD = 9108,
            ACI_RAIN_LOAD = 9109,
            ACI_TEMPERATURE_LOAD = 9110
        }
    }
}
