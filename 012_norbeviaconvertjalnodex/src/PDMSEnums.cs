// Settings enums of the PDMS data. EnumHelper turns each value into a text by using it as an
// index into its text array, so each member list follows that array's order.
namespace norbevia.convert.jalnodex
{
    /// <summary>Ground roughness: A, B, C, D.</summary>
    public enum PDMSGround_Wind { eGround_A, eGround_B, eGround_C, eGround_D }

    /// <summary>Steel, steel with infill walls, reinforced concrete.</summary>
    public enum PDMSStructMatType { eMatType_Steel, eMatType_Steel_Conc, eMatType_Conc }

    /// <summary>Frame, frame-shear wall, steel, SRC, shear wall, tube, short-leg shear wall,
    /// partly frame-supported shear wall.</summary>
    public enum PDMSStructType
    {
        eStruct_Frame, eStruct_FrameShear, eStruct_Steel, eStruct_SRC,
        eStruct_ShearWall, eStruct_Tube, eStruct_ShortLegShearWall, eStruct_FrameSupportedShearWall
    }

    public enum PDMSSaftyGrade { eSaftyGrad_1, eSaftyGrad_2, eSaftyGrad_3 }

    /// <summary>No earthquake, horizontal, horizontal and vertical.</summary>
    public enum PDMSEarthCalType { eEarth_NotCal, eEarth_CalH, eEarth_CalHV }

    public enum PDMSSteelGrade { Q235, Q345, Q390, Q420 }

    /// <summary>C15 to C75 in steps of five: the grade is 15 + 5 * value.</summary>
    public enum PDMSConcGrade { C15, C20, C25, C30, C35, C40, C45, C50, C55, C60, C65, C70, C75 }

    /// <summary>Plant unit size: up to 200MW, 200MW to 300MW, 600MW to 1000MW.</summary>
    public enum PDMSELCLevelType { eLevel12To125, eLevel200To300, eLevel600To1000 }

    /// <summary>Eccentric members get a rigid link, or an end offset.</summary>
    public enum PDMSSectOffsetType { RIGIDLINK, OFFSET }

    public enum PDMSEarthquakeGroup { eGroup_1, eGroup_2, eGroup_3 }

    /// <summary>6 (0.05g), 7 (0.10g), 7 (0.15g), 8 (0.20g), 8 (0.30g), 9 (0.40g).</summary>
    public enum PDMSEarthquakeintensity { eIntensity_1, eIntensity_2, eIntensity_3, eIntensity_4, eIntensity_5, eIntensity_6 }

    public enum PDMSEarthquakeEffect { FREQUENT, MIDDLE, SCARCE }

    /// <summary>Site classes I0, I1, II, III, IV.</summary>
    public enum PDMSSiteSort { eSort_1, eSort_2, eSort_3, eSort_4, eSort_5 }

    /// <summary>Special first, first at intensity 9, first, second, third, fourth.</summary>
    public enum PDMSConAseiGrade { eConGrade_1, eConGrade_2, eConGrade_3, eConGrade_4, eConGrade_5, eConGrade_6 }

    /// <summary>Intensity 9, 8, 7, 6.</summary>
    public enum PDMSSteAseiGrade { eSteGrade_9, eSteGrade_8, eSteGrade_7, eSteGrade_6 }

    /// <summary>Intensity 9, 8, 7, 6.</summary>
    public enum PDMSSrcAseiGrade { eSrcGrade_9, eSrcGrade_8, eSrcGrade_7, eSrcGrade_6 }

    /// <summary>The fifteen gravity loads that become mass, in EnumHelper's order.</summary>
    public enum PDMSLoadtomass
    {
        eType_1, eType_2, eType_3, eType_4, eType_5, eType_6, eType_7, eType_8,
        eType_9, eType_10, eType_11, eType_12, eType_13, eType_14, eType_15
    }

    /// <summary>Pipe stress code of PDMSGlifParam; no value is named in the code.</summary>
    public enum PDMSStress_Type { }

    /// <summary>Spring hanger type of PDMSGlifParam; no value is named in the code.</summary>
    public enum PDMSSpring_Type { }
}
