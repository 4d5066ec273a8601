/*
 * Enumerations for dimension, figure, highlight and snap modes. VDF_DIMTYPE repeats the values of
 * VdConstDimType's members without the _Tp suffix (0, 1, 3, 4, 5), and VDF_HLightLn repeats those
 * of VdConstHighLight, so an integer cast between either pair maps each member to its same-named
 * counterpart.
 */
namespace vDrawUICtrl
{
    using VDrawI5;

    public enum VDF_DIMTYPE
    {
        DIM_Rotated  = 0,
        DIM_ALIGNED  = 1,
        DIM_DiaMeter = 3,
        DIM_Radial   = 4,
        DIM_Angular  = 5,
    }

    public enum VDF_FigType
    {
        FIG_NULL    = 0,
        FIG_POINT   = 1,
        FIG_LINE    = 2,
        FIG_TEXT    = 3,
        FIG_ARC     = 4,
        FIG_MTEXT   = 5,
        FIG_POLY    = 6,
        FIG_INSERT  = 7,
        FIG_DIM     = 8,
        FIG_RECT    = 9,
        FIG_ELLIPS  = 10,
        FIG_CICLE   = 11,
        FIG_ATTRIDEF = 12,
    }

    public enum VDF_HLightLn
    {
        VdHightLightDot          = 1,
        VdHightLightInvisible    = 2,
        VdHightLightShowNormal   = 0,
    }

    /// <summary>
    /// Every non-zero member is a distinct bit, so modes combine with |. For example, VdOsnapEnd |
    /// VdOsnapCenter gives 5, while VdOsnapNone stays 0.
    /// </summary>
    public enum VDSnapMode
    {
        VdOsnapNone            = 0,
        VdOsnapEnd             = 1,
        VdOsnapMidle           = 2,
        VdOsnapCenter          = 4,
        VdOsnapInsert          = 8,
        VdOsnapPerpendicular   = 0x10,
        VdOsnapNearest         = 0x20,
        VdOsnapIntersection    = 0x40,
        VdOsnapNode            = 0x80,
        VdOsnapQuadrant        = 0x100,
        VdOsnapTangent         = 0x200,
    }
}
