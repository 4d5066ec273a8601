namespace BELSAZO.Common.Geometry3D
{
    /// <summary>
    /// Named x, y, z accessors for types that expose 3D coordinates.
    /// </summary>
    internal interface I3DCoordinates
    {
        double x { get; set; }
        double y { get; set; }
        double z { get; set; }
    }

    public enum PlaneAndLine
    {
        Contain,
        /// <summary>
        /// Parallel and Perpendicular share a line but are separate values in declaration order.
        /// </summary>
        Parallel, Perpendicular,
        NoRelation
    }

    public enum PlaneAndSegment
    {
        /// <summary>
        /// 완전히 평면에 포함됨
        /// </summary>
        Contain,
        /// <summary>
        /// 끝점이 평면과 접촉
        /// </summary>
        Contact,
        InterSect,
        NoRelation
    }

    public enum SideOfLine
    {
        /// <summary>
        /// InValidZAxis is a fourth result besides the three geometric sides.
        /// </summary>
        Left, Right, OnTheLine, InValidZAxis
    }

    public enum Sign
    {
        /// <summary>
        /// Declaration order gives Positive the value 0, Zero 1 and Negative 2.
        /// </summary>
        Positive, Zero, Negative
    }

    public enum ViewDirection
    {
        /// <summary>X축 양의 방향을 바라본다, plane {X=0}, 시차 방향 = X RayOrigin => INF</summary>
        PositiveX,
        /// <summary>Y축 양의 방향을 바라본다, plane {Y=0}, 시차 방향 = Y, RayOrigin => INF</summary>
        PositiveY,
        /// <summary>Z축 양의 방향을 바라본다, plane {Z=0}, 시차 방향 = Z, RayOrigin => INF</summary>
        PositiveZ,
        /// <summary>X축 음의 방향을 바라본다, plane {X=0}, 시차 방향 = X, RayOrigin => -INF</summary>
        NegativeX,
        /// <summary>Y축 음의 방향을 바라본다, plane {Y=0}, 시차 방향 = Y, RayOrigin => -INF</summary>
        NegativeY,
        /// <summary>Z축 음의 방향을 바라본다, plane {Z=0}, 시차 방향 = Z, RayOrigin => -INF</summary>
        NegativeZ
    }

    public enum XYDirection
    {
        /// <summary>
        /// Despite the name, this enum also includes Z directions.
        /// </summary>
        XDirection, YDirection, ZDirection,
        XReverseDirection, YReverseDirection, ZReverseDirection
    }

    public enum FlipTransformType
    {
        FlipHorizontal, FlipVertical
    }
}
