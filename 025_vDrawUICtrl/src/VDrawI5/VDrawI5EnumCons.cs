namespace VDrawI5
{
    using System;

    /// <summary>
    /// Passed to the engine's angle-unit conversion, so the values must stay as the engine defines
    /// them.
    /// </summary>
    public enum VdConstAunits
    {
        /// <summary>Decimal degrees.</summary>
        au_Decdegrees     = 0,
        /// <summary>Degrees/minutes/seconds.</summary>
        au_Degrees        = 1,
        /// <summary>Gradians.</summary>
        au_Gradians       = 2,
        /// <summary>Radians.</summary>
        au_Radians        = 3,
        /// <summary>Surveyors units.</summary>
        au_Surveyor       = 4,
    }

    /// <summary>
    /// The values are the override ids the engine reads; changing any of them points the override
    /// at a different property.
    /// </summary>
    public enum VdConstDimOverWrite
    {
        /// <summary>
        /// Dimension style scale
        /// </summary>
        VD_DIMOPROP_scale            = 1,
        /// <summary>
        /// Dimension style arrow size
        /// </summary>
        VD_DIMOPROP_arrowSize        = 2,
        /// <summary>
        /// Dimension style text height
        /// </summary>
        VD_DIMOPROP_textHeight       = 3,
        /// <summary>
        /// Dimension style text vertical distance from dimension line
        /// </summary>
        VD_DIMOPROP_textDist         = 4,
        /// <summary>
        /// Dimension style horizontal text justification
        /// </summary>
        VD_DIMOPROP_textHorJust      = 5,
        /// <summary>
        /// Dimension style vertical text justification
        /// </summary>
        VD_DIMOPROP_textVerJust      = 6,
        /// <summary>
        /// Dimension style text to be horizontal
        /// </summary>
        VD_DIMOPROP_textIsHorizontal = 7,
        /// <summary>
        /// Dimension style text color
        /// </summary>
        VD_DIMOPROP_textColor        = 8,
        /// <summary>
        /// Dimension style extension line color
        /// </summary>
        VD_DIMOPROP_extlineColor      = 9,
        /// <summary>
        /// Dimension style extension line distance from entity
        /// </summary>
        VD_DIMOPROP_extlinedist1      = 10,
        /// <summary>
        /// Dimension style extension line distance from dimension line
        /// </summary>
        VD_DIMOPROP_extlinedist2      = 11,
        /// <summary>
        /// Dimension style extension line to be visible
        /// </summary>
        VD_DIMOPROP_extlineIsvisible  = 12,
        /// <summary>
        /// Dimension style decimal places for both linear and angular values
        /// </summary>
        VD_DIMOPROP_dimdec            = 13,
        /// <summary>
        /// Dimension style linear measurements scale factor
        /// </summary>
        VD_DIMOPROP_dimlfac           = 14,
        /// <summary>
        /// Dimension style dimension line to be invisible
        /// </summary>
        VD_DIMOPROP_lineIsInvisible   = 15,
        /// <summary>
        /// Dimension style linear measurements units format
        /// </summary>
        VD_DIMOPROP_dimlunit          = 16,
        /// <summary>
        /// Dimension style angular linear units format
        /// </summary>
        VD_DIMOPROP_dimaunit          = 17,
        /// <summary>
        /// Dimension style number of decimal digits in both angular and linear
        /// </summary>
        VD_DIMOPROP_dimadec           = 18,
        /// <summary>
        /// Dimension style tolerance generation
        /// </summary>
        VD_DIMOPROP_dimtol            = 19,
        /// <summary>
        /// Dimension style tolerance for minus and plus tolerances
        /// </summary>
        VD_DIMOPROP_dimtp             = 20,
        /// <summary>
        /// Dimension style overriting Arrows names, arrows come from linetypes
        /// </summary>
        VD_DIMOPROP_ArrowName         = 21,
        /// <summary>
        /// Dimension style overriting dimzin
        /// </summary>
        VD_DIMOPROP_dimzin            = 22,
        /// <summary>
        /// Dimension style overriting dimazin
        /// </summary>
        VD_DIMOPROP_dimazin           = 23,
        /// <summary>
        /// Dimension style minus tolerance value
        /// </summary>
        VD_DIMOPROP_dimtm             = 24,
        /// <summary>
        /// Dimension style dimension line color
        /// </summary>
        VD_DIMOPROP_dimclrd           = 25,
        /// <summary>
        /// Dimension style measurement value's prefix sufix
        /// </summary>
        VD_DIMOPROP_dimpost           = 26,
    }

    public enum VdConstDimTextVerJust
    {
        /// <summary>
        /// Center the dimension line with the text.
        /// </summary>
        DIMTEXT_CENTER = 0,
        /// <summary>
        /// Dimension text is placed above the dimension line.
        /// </summary>
        DIMTEXT_ABOVE = 1,
    }

    /// <summary>
    /// Each _Tp value is its base plus 128, e.g. dim_Diameter_Tp = 3 + 128 = 131, so masking with
    /// 127 gives the base type.
    /// </summary>
    public enum VdConstDimType
    {
        /// <summary>Linear dimension (horizontal, vertical or rotated).</summary>
        dim_Rotated          = 0,
        /// <summary>Aligned linear dimension</summary>
        dim_Aligned          = 1,
        dim_Diameter         = 3,
        dim_Radial           = 4,
        dim_Angular          = 5,
        dim_Rotated_Tp       = 128,
        dim_Aligned_Tp       = 129,
        dim_Diameter_Tp      = 131,
        dim_Radial_Tp        = 132,
        dim_Angular_Tp       = 133,
    }

    /// <summary>
    /// Most values are single bits, but vdc_SHADE_ON is decimal 40 (0x28), which sets bit 0x08
    /// (vdc_3D) and bit 0x20 (vdc_SHADE).
    /// </summary>
    public enum VdConstDrawMode
    {
        vdc_3D_NODEPTH = 2,
        vdc_PLANW      = 4,
        vdc_3D         = 8,
        vdc_HIDE       = 0x10,
        vdc_SHADE      = 0x20,
        vdc_SHADE_ON   = 40,
        vdc_RENDER     = 0x40,
    }

    /// <summary>
    /// Kept as plain values, not flags; a fill style takes exactly one of them.
    /// </summary>
    public enum VdConstFill
    {
        VdFillModeNone           = 0,
        VdFillModeSolid          = 1,
        VdFillModeHatchBDiagonal = 2,
        VdFillModeHatchCross     = 3,
        VdFillModeHatchDiagCross = 4,
        VdFillModeHatchFDiagonal = 5,
        VdFillModeHatchHorizontal= 6,
        VdFillModeHatchVertical  = 7,
        VdFillModeImage          = 8,
        VdFillModeSingleHatch    = 9,
        VdFillModeDoubleHatch    = 10,
        VdFillModeHatchBlock     = 11,
        VdFillModeUnknown        = 12,
    }

    public enum VdConstHighLight
    {
        VdHightLightShowNormal = 0,
        VdHightLightDot = 1,
        VdHightLightInvisible = 2,
    }

    /// <summary>
    /// The values are not in sequence (0, 2, 6, 0x67, 0x69); keep them as they are, since the
    /// engine reads these codes.
    /// </summary>
    public enum VdConstHorJust
    {
        VdTextHorLeft             = 0,
        VdTextHorRight            = 2,
        VdTextHorCenter           = 6,
        VdTextHorAligned          = 0x67,
        VdTextHorFit              = 0x69,
    }

    /// <summary>
    /// Values 1 and 2 combine into 3, VdIntExtendBoth.
    /// </summary>
    public enum VdConstInters
    {
        VdIntOnBothOperands = 0,
        VdIntExtendThis     = 1,
        VdIntExtendArg      = 2,
        VdIntExtendBoth     = 3,
    }
}
