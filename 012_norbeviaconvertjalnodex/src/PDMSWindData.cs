/*
 * Holds the wind-load parameters: ground roughness class, basic wind pressure, windward and
 * leeward shape coefficients with a flag for computing them automatically, structure material
 * type, friction coefficient, ground correction factor, and along-wind and cross-wind periods and
 * vibration factors. The parameterless constructor sets every field to a default. The copy
 * constructor copies all twelve through the source's properties. Properties store values without
 * checks, and EnumHelper converts the roughness and material enums to text and back.
 */
namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// PDMS风荷载参数数据结构类
    /// </summary>
    public class PDMSWindData
    {
        #region 构造
        /// <summary>
        /// 构造
        /// </summary>
        public PDMSWindData()
        {
            // Starts at roughness B, whereas EnumHelper.GetGroudTypeEnum falls back to A for
            // unmatched text.
            m_GroundType = PDMSGround_Wind.eGround_B;
            // 0.3 in kPa, the unit given in the field's note.
            m_BasicWindPress = 0.3;
            // Automatic shape-coefficient calculation is on by default, alongside the explicit 0.8
            // and -0.5 set below.
            m_ImpactRatio = true;
            // Leeward coefficient is negative and windward positive; their magnitudes add up to
            // 0.5 + 0.8 = 1.3.
            m_Wind_Back = -0.5;
            m_Wind_Front = 0.8;
            // Starts as eMatType_Steel_Conc, while EnumHelper.GetStructMatTypeEnum falls back to
            // eMatType_Steel.
            m_StructMatType = PDMSStructMatType.eMatType_Steel_Conc;
            m_Fric_Ratio = 0.02;
            m_GroundModify = 1.0;
            // Along-wind and cross-wind periods both start at 0.5, and both vibration factors at
            // 1.0.
            m_T_X = 0.5;
            m_T_Y = 0.5;
            m_Impact_X = 1.0;
            m_Impact_Y = 1.0;
        }

        /// <summary>
        /// 复制
        /// </summary>
        public PDMSWindData(PDMSWindData data)
        {
            // data must not be null; each value is read through the source's property, which
            // returns its field unchanged.
            this.m_GroundType = data.p_GroundType;
            this.m_BasicWindPress = data.p_BasicWindPress;
            this.m_ImpactRatio = data.p_ImpactRatio;
            this.m_Wind_Back = data.p_Wind_Back;
            this.m_Wind_Front = data.p_Wind_Front;
            this.m_StructMatType = data.p_StructMatType;
            this.m_Fric_Ratio = data.p_Fric_Ratio;
            this.m_GroundModify = data.p_GroundModify;
            this.m_T_X = data.p_T_X;
            this.m_T_Y = data.p_T_Y;
            this.m_Impact_X = data.p_Impact_X;
            this.m_Impact_Y = data.p_Impact_Y;
        }
        #endregion
        #region 属性
        /// <summary>
        /// p_建筑物（结构）所在地区的地面粗糙度，A、B、C、D四类
        /// </summary>
        public PDMSGround_Wind p_GroundType
        {
            // No validation, so any PDMSGround_Wind value is stored, including ones with no entry
            // in EnumHelper's four-letter table.
            set { m_GroundType = value; }
            get { return m_GroundType; }
        }

        /// <summary>
        /// p_基本风压值，单位为 KPa
        /// </summary>
        public double p_BasicWindPress
        {
            set { m_BasicWindPress = value; }
            get { return m_BasicWindPress; }
        }

        /// <summary>
        /// p_地面修正系数
        /// </summary>
        public double p_GroundModify
        {
            set { m_GroundModify = value; }
            get { return m_GroundModify; }
        }

        /// <summary>
        /// p_迎风面体型系数
        /// </summary>
        public double p_Wind_Front
        {
            set { m_Wind_Front = value; }
            get { return m_Wind_Front; }
        }

        /// <summary>
        /// p_背风面体型系数
        /// </summary>
        public double p_Wind_Back
        {
            set { m_Wind_Back = value; }
            get { return m_Wind_Back; }
        }

        /// <summary>
        /// p_自动计算迎风面和背风面的体型系数
        /// </summary>
        public bool p_ImpactRatio
        {
            set { m_ImpactRatio = value; }
            get { return m_ImpactRatio; }
        }

        /// <summary>
        /// p_结构钢而结构材料类型
        /// </summary>
        public PDMSStructMatType p_StructMatType
        {
            set { m_StructMatType = value; }
            get { return m_StructMatType; }
        }

        /// <summary>
        /// p_摩擦力系数
        /// </summary>
        public double p_Fric_Ratio
        {
            set { m_Fric_Ratio = value; }
            get { return m_Fric_Ratio; }
        }

        /// <summary>
        /// p_风荷载作用下顺风向结构基本周期
        /// </summary>
        public double p_T_X
        {
            set { m_T_X = value; }
            get { return m_T_X; }
        }

        /// <summary>
        /// p_风荷载作用下横风向结构基本周期
        /// </summary>
        public double p_T_Y
        {
            set { m_T_Y = value; }
            get { return m_T_Y; }
        }

        /// <summary>
        /// p_沿顺风向按高度变化的风振系数
        /// </summary>
        public double p_Impact_X
        {
            set { m_Impact_X = value; }
            get { return m_Impact_X; }
        }

        /// <summary>
        /// p_沿横风向按高度变化的风振系数
        /// </summary>
        public double p_Impact_Y
        {
            set { m_Impact_Y = value; }
            get { return m_Impact_Y; }
        }
        #endregion
        #region m_数据
        /// <summary>
        /// m_建筑物（结构）所在地区的地面粗糙度，A、B、C、D四类
        /// </summary>
        PDMSGround_Wind m_GroundType;

        /// <summary>
        /// m_基本风压值，单位为 KPa
        /// </summary>
        double m_BasicWindPress;

        /// <summary>
        /// m_地面修正系数
        /// </summary>
        double m_GroundModify;

        /// <summary>
        /// m_迎风面体型系数
        /// </summary>
        double m_Wind_Front;

        /// <summary>
        /// m_背风面体型系数
        /// </summary>
        double m_Wind_Back;

        /// <summary>
        /// m_自动计算迎风面和背风面的体型系数
        /// </summary>
        bool m_ImpactRatio;

        /// <summary>
        /// m_结构钢而结构材料类型
        /// </summary>
        PDMSStructMatType m_StructMatType;

        /// <summary>
        /// m_摩擦力系数
        /// </summary>
        double m_Fric_Ratio;

        /// <summary>
        /// m_风荷载作用下顺风向结构基本周期
        /// </summary>
        double m_T_X;

        /// <summary>
        /// m_风荷载作用下横风向结构基本周期
        /// </summary>
        double m_T_Y;


        /// <summary>
        /// m_沿顺风向按高度变化的风振系数
        /// </summary>
        double m_Impact_X;

        /// <summary>
        /// m_沿横风向按高度变化的风振系数
        /// </summary>
        double m_Impact_Y;
        #endregion
    }
}
