using System;

namespace TSCommon.Geometry3d
{
    /// <summary>
    /// Coordinates copied out of the model, so the pools hold no model objects.
    /// </summary>
    public class Point
    {
        public double X
        {
            get; set;
        }

        public double Y
        {
            get; set;
        }

        public double Z
        {
            get; set;
        }
    }

    /// <summary>
    /// Force or moment components of a nodal load.
    /// </summary>
    public class Vector : Point
    {
    }

    /// <summary>
    /// Node position or end offset of a member.
    /// </summary>
    public class TSPoint : Point
    {
    }
}
