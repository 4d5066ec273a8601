/*
 * Holds one material record as a protobuf-net message: a mark, a name, a unit weight and a
 * thickness, each under a fixed tag from 1 to 4. PDMSGlifParam carries one of these as its
 * heatMatl member.
 */
namespace norbevia.convert.jalnodex
{
    [ProtoBuf.ProtoContract()]
    public class MaskHeatMatData
    {
        private string _mark;
        [ProtoBuf.ProtoMember(1)]
        public string Mark
        {
            get { return _mark; }
            set { _mark = value; }
        }

        private string _matlName;
        [ProtoBuf.ProtoMember(2)]
        public string MatName
        {
            get { return _matlName; }
            set { _matlName = value; }
        }

        private double _uWeight;
        [ProtoBuf.ProtoMember(3)]
        public double UWeight
        {
            get { return _uWeight; }
            set { _uWeight = value; }
        }

        private double _InThick;
        [ProtoBuf.ProtoMember(4)]
        public double InThick
        {
            get { return _InThick; }
            set { _InThick = value; }
        }

        public MaskHeatMatData()
        {
            InThick = 0.0;
        }

        /// <summary>
        /// The text form of the object is the material name, so it is null while MatName is unset.
        /// </summary>
        public override string ToString()
        {
            return MatName;
        }
    }
}
