/*
 * Holds connection data for analysis elements. Connect pairs an int type with a double value for
 * each of the six components Ux, Uy, Uz, Mx, My and Mz. FrameRls and RigidLink each hold a Connect
 * for the start and one for the end, and RigidLink also stores two Tekla node ids. BeamOff holds
 * start and end offset points.
 */
using System;
using TSCommon.TSBasePool;
using TSCommon.Geometry3d;

namespace TSCommon.Object
{
    public class Connect
    {
        public int TypeUx { get; set; }
        public int TypeUy { get; set; }
        public int TypeUz { get; set; }
        public int TypeMx { get; set; }
        public int TypeMy { get; set; }
        public int TypeMz { get; set; }
        public double ValueUx { get; set; }
        public double ValueUy { get; set; }
        public double ValueUz { get; set; }
        public double ValueMx { get; set; }
        public double ValueMy { get; set; }
        public double ValueMz { get; set; }
    }

	public class FrameRls : ObjectData
    {
        public int ID { get; set; }
        public Connect StartConnect { get; set; }
        public Connect EndConnect { get; set; }

        /// <summary>
        /// StartConnect and EndConnect stay null after construction; Connect objects have to be
        /// assigned before their fields are read.
        /// </summary>
        public FrameRls()
        {
           
        }
	}

    public class RigidLink : ObjectData
    {
        public int ID { get; set; }
        public int TeklaStartNodeID { get; set; }       
        public int TeklaEndNodeID { get; set; }
        public Connect StartConnect { get; set; }
        public Connect EndConnect { get; set; }

        /// <summary>
        /// As with FrameRls, both Connect properties start null.
        /// </summary>
        public RigidLink()
        {
        }
	}

	public class BeamOff : ObjectData
	{
        /// <summary>
        /// Both offsets are created here, unlike the Connect properties of FrameRls and RigidLink.
        /// </summary>
        public BeamOff()
        {
            StartPointOffset = new TSPoint();
            EndPointOffset = new TSPoint();
        }
        public int ID { get; set; }
        public TSPoint StartPointOffset { get; set; }
        public TSPoint EndPointOffset { get; set; }
	}
}
