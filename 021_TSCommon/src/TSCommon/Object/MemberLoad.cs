/*
 * A member load keeps start and end distances and values along a beam, plus a coordinate code.
 * AnalysisDecomposedMemberLoad holds that set with the code as an enum. MemberLoad repeats the
 * same fields with an int code, adds a beam id, a load type and a load group, and can carry an
 * AnalysisDecomposedMemberLoad alongside.
 */
using System;
using TSCommon.TSBasePool;

namespace TSCommon.Object
{
    public class AnalysisDecomposedMemberLoad
    {
        public LoadCoordinateEnum CSCode
        {
            get;set;
        }

        public double EndDistance
        {
            get;set;
        }

        public double EndValue
        {
            get;set;
        }

        public double StartDistance
        {
            get;set;
        }

        public double StartValue
        {
            get;set;
        }

        /// <summary>
        /// Local is 0, so a new load's CSCode defaults to local coordinates.
        /// </summary>
        public enum LoadCoordinateEnum
        {
            USE_LOCAL_COORDINATES = 0,
            USE_GLOBAL_COORDINATES = 1
        }
    }
    
    public class MemberLoad : ObjectData
    {
        public int ID
        {
            get; set;
        }

        public int BeamId
        {
            get; set;
        }

        public double StartDistance
        {
            get; set;
        }

        public double EndDistance
        {
            get; set;
        }

        public double StartValue
        {
            get; set;
        }

        public double EndValue
        {
            get; set;
        }

        /// <summary>
        /// An int rather than LoadCoordinateEnum; 0 and 1 match that enum's members, and nothing
        /// checks the value.
        /// </summary>
        public int CSCode
        {
            get; set;
        }

        public int LoadType
        {
            get; set;
        }
        public LoadGroup LoadGroup
        {
            get;
            set;
        }

        /// <summary>
        /// A separate copy of the load values; nothing keeps its fields equal to this object's own
        /// StartDistance, EndValue and the rest.
        /// </summary>
        public AnalysisDecomposedMemberLoad TeklaMemberLoad
        {
            get;set;
        }
        
    }
}
