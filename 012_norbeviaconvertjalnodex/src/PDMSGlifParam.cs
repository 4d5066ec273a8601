/*
 * Carries the pipe stress conversion parameters as a protobuf-net message: element segment counts,
 * check and combination ratios, spring and hanger options, support case switches, simplification
 * switches, extra load flags and an optional insulation material record. Each member is an
 * automatic property under its own tag number, from 1 to 30.
 */
namespace norbevia.convert.jalnodex
{
    [ProtoBuf.ProtoContract()]
    public class PDMSGlifParam
    {
        /// <summary>
        /// The tag numbers identify members in serialized data, so changing or reusing a tag stops
        /// saved data from mapping onto the same property; new members need new numbers.
        /// </summary>
        [ProtoBuf.ProtoMember(1)]   public PDMSStress_Type     StressCode          { get; set;}
        [ProtoBuf.ProtoMember(2)]   public int		           StraPipeNodeCount   { get; set;}  //直段管单元分段数
        [ProtoBuf.ProtoMember(3)]   public int		           ArcPipeNodeCount    { get; set;}  //弯段管单元分段数
        [ProtoBuf.ProtoMember(4)]   public double		       StressDesRatio      { get; set;}  //应力校核系数
        [ProtoBuf.ProtoMember(5)]   public double		       Case5Ratio          { get; set;}  //持续载荷和地震载荷组合系数(5)  SUS = 0.75*i*Sh < PL + Ph >
        [ProtoBuf.ProtoMember(6)]   public double		       Case6Ratio          { get; set;}  //持续载荷和一次附加载荷组合系数(6)  SUS = Sh < PL + PD >
        [ProtoBuf.ProtoMember(7)]   public double		       HFRatio             { get; set;}  //热胀应力增加系数
        [ProtoBuf.ProtoMember(8)]   public PDMSSpring_Type     THType              { get; set;}  //插垫片类型
        [ProtoBuf.ProtoMember(9)]   public double		       THLoadRatio         { get; set;}  //插垫片载荷系数
        [ProtoBuf.ProtoMember(10)]  public int		           THConnCount         { get; set;}  //插垫片吊点数
        [ProtoBuf.ProtoMember(11)]  public bool 		       LegalUnits          { get; set;}  //公制单位标志
        [ProtoBuf.ProtoMember(12)]  public bool 		       MaxStress           { get; set;}  //最大应力输出选项
        [ProtoBuf.ProtoMember(13)]  public int 		           HangStyle           { get; set;}  //吊架自动布吊方式
        [ProtoBuf.ProtoMember(14)]  public int 		           RigidMultiple       { get; set;}  //设备刚度增加倍数
        [ProtoBuf.ProtoMember(15)]  public bool 		       SupportsCase5       { get; set;}  //支承计算用力和力矩工况5
        [ProtoBuf.ProtoMember(16)]  public bool 		       SupportsCase6       { get; set;}  //支承计算用力和力矩工况6
        [ProtoBuf.ProtoMember(17)]  public bool 		       SupportsCase7       { get; set;}  //支承计算用力和力矩工况7
        [ProtoBuf.ProtoMember(18)]  public bool 		       SupportsCase8       { get; set;}  //支承计算用力和力矩工况8
        [ProtoBuf.ProtoMember(19)]  public bool 		       SupportsCase9       { get; set;}  //支承计算用力和力矩工况9
        [ProtoBuf.ProtoMember(20)]  public bool 		       SupportsCase10      { get; set;}  //支承计算用力和力矩工况10

        [ProtoBuf.ProtoMember(21)]  public double		       EarthRatio          { get; set;}  //地震载荷系数      
        [ProtoBuf.ProtoMember(22)]  public double		       CoordAccuracy       { get; set;}  //节点坐标精度   

        [ProtoBuf.ProtoMember(23)]  public bool                StraPipeHasRadiu    { get; set; } //直管是否含有转弯半径
        [ProtoBuf.ProtoMember(24)]  public bool                SimplifyTee         { get; set; } //是否启动三通简化
        [ProtoBuf.ProtoMember(25)]  public bool                SimplifyReducer     { get; set; } //是否启动异径管简化

        /*
	     * 是否计入“H”方向管道敷设载荷,默认不计入,
	     * 管道含水或蒸汽作载荷时最大值要减去管中水的重量或蒸汽密度乘管体积,
	     * “L”方向介质载荷方向为-GZ,水的密度设为1.0Kg/L
	     * 加上水压试验和保温材料重量时最大值要分别加上持续载荷P05和P06
        */
        [ProtoBuf.ProtoMember(26)]  public bool                bHorLoad            { get; set; }   //是否计入"H"方向管道敷设载荷
        [ProtoBuf.ProtoMember(27)]  public bool                bOverTemPress       { get; set; }   //是否计入持续载荷heatMatl->UWeight
        [ProtoBuf.ProtoMember(28)]  public bool                bWaterPress         { get; set; }   //是否计入加上水压试验 P05
        /// <summary>
        /// The constructor does not create this object, so it stays null unless a caller sets it or
        /// deserialization fills it in; code that reads its UWeight must allow for that.
        /// </summary>
        [ProtoBuf.ProtoMember(29)]  public MaskHeatMatData     heatMatl            { get; set; }   //保温材料 P06

        /// <summary>
        /// Integer values other than 0 and 1 are stored as given, because nothing in this class
        /// checks the range.
        /// </summary>
        [ProtoBuf.ProtoMember(30)]  public int                 iValvSimplifyType   { get; set; }   // reducer 简化方式 0 旧方式 1 最小界面方式

        /// <summary>
        /// Only the tee and reducer simplification switches start true; every other member keeps
        /// the language default of zero, false or null.
        /// </summary>
        public PDMSGlifParam()
        {
            SimplifyReducer = true;
            SimplifyTee     = true;
        }
    }
}
