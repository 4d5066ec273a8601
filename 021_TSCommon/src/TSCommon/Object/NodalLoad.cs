/*
 * Holds a load at the node NodeId, made of a force vector and a moment vector in a LoadGroup; no
 * constructor assigns Force, Moment or LoadGroup, so they keep their defaults until set.
 */
using System;
using TSCommon.TSBasePool;
using TSCommon.Geometry3d;

namespace TSCommon.Object
{
    public class NodalLoad : ObjectData
    {
        public int ID
        {
            get; set;
        }

        public int NodeId
        {
            get; set;
        }

        public Vector Force
        {
            get; set;
        }

        public Vector Moment
        {
            get; set;
        }

        public LoadGroup LoadGroup
        {
            get;
            set;
        }
    }
}
