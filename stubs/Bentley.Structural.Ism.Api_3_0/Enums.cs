// Stand-in for the Bentley ISM API (Bentley.Structural.Ism.Api_3_0): the enums that
// Norbevia.Convert.ISM uses. IsmSectionPlacementPoint takes the numbers that IsmDataCreator casts
// from (GetOffsetType) and reads back (CreateOffset).
namespace Bentley.Structural.Ism.Api_3_0
{
    public enum IsmLengthUnit { IsmLUnit_Meter }
    public enum IsmForceUnit { IsmFUnit_Newton }
    public enum IsmMassUnit { IsmMUnit_Kilogram }
    public enum IsmAngleUnit { IsmAUnit_Radians }
    public enum IsmTemperatureUnit { IsmTUnit_Kelvin }
    public enum IsmUserUnits { IsmUserUnits_Cm_N }
    public enum IsmAnalysisKind { Static }
    public enum IsmCurve3DType { POLYLINE, TRANSITION }
    public enum IsmCurveMemberUse { Beam, Column }
    public enum IsmSurfaceMemberUse { Wall, Deck }
    public enum IsmPlacementSurface { Top, Center, Bottom }
    public enum IsmLoadCause { Other }
    public enum IsmParametricShapeKind { Angle, Channel, DoubleAngle, Pipe, RectangularBar, RoundBar, Tee, Tube, WideFlange }

    public enum IsmSectionPlacementPoint
    {
        BottomLeft = 1, BottomCenter = 2, BottomRight = 3, TopLeft = 7, TopRight = 9,
        Centroid = 10, CentroidBottom = 11, MiddleLeft = 12, MiddleRight = 13, CentroidTop = 14
    }
}
