/*
 * Holds the project-wide settings for the structural conversion: structure system, safety grade,
 * seismic mode, material grades, base elevation, temperature values, a default section and plate
 * thickness, and several flags. The parameterless constructor gives every setting a default and
 * takes the default section from the first name MapParamSectionService.INST returns. The copy
 * constructor copies field by field and rebuilds the column-distance value. Properties only store
 * and return values, and a few read-only members derive text or seismic flags. Equals and
 * GetHashCode compare the stored settings, so two separately built objects with the same values
 * count as equal.
 */
using System;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// PDMS数据
    /// </summary>
    public class PDMSGlobalData
    {
        #region m_数据
        /// <summary>
        /// m_结构版本号
        /// </summary>
        private string m_StructVersion;

        /// <summary>
        /// m_结构体系类型
        /// </summary>
        private PDMSStructType m_StructType;

        /// <summary>
        /// m_安全等级
        /// </summary>
        private PDMSSaftyGrade m_SaftyGrade;

        /// <summary>
        /// m_地震计算类型
        /// </summary>
        private PDMSEarthCalType m_EarthCalType;

        /// <summary>
        /// 混凝土强度
        /// </summary>
        private PDMSConcGrade m_ConcGrade;

        /// <summary>
        /// 获得钢筋砼钢材强度
        /// </summary>
        private PDMSSteelGrade m_SteelGrade;

        /// <summary>
        /// 获得型钢混凝土钢材强度
        /// </summary>
        private PDMSSRCMatData m_SrcGrade;

        /// <summary>
        /// 基准标高
        /// </summary>
        private double m_dBaseElev;

        /// <summary>
        /// 是否计算侧向扭转
        /// </summary>
        private bool m_IsConsiderLateralBend;

        /// <summary>
        /// 调幅系数
        /// </summary>
        private double m_ModulationFactor;

        /// <summary>
        /// 电场的级别定义
        /// </summary>
        private PDMSELCLevelType m_ElecLevelType;

        /// <summary>
        /// 应考虑边柱与中柱气动力的差别，可按以下条件确定：
        /// 当轨道位于厂房纵向柱列边3m以内时，沿厂房纵距在边柱处一侧
        /// ：6.0～9.0kN/(轨道·m)；在中柱处两侧：10.5～15.0kN/（轨道·m）。
        /// </summary>
        private ColDis m_columnDist;

        /// <summary>
        /// 没有属性信息时设置的截面值
        /// </summary>
        private string m_defaultSect;

        /// <summary>
        /// 默认的钢板厚度
        /// </summary>
        private double m_defaultThick;

        /// <summary>
        /// 是否计算附加弯矩
        /// </summary>
        private bool m_ConsideGY;

        /// <summary>
        /// 是否计算风荷载
        /// </summary>
        private bool m_WindCal;

        /// <summary>
        /// 是否计算温度荷载
        /// </summary>
        private bool m_TemperatureCal;

        /// <summary>
        /// 升温
        /// </summary>
        private double m_StructIniT;

        /// <summary>
        /// 降温
        /// </summary>
        private double m_StructEndT;

        /// <summary>
        /// 偏心构件建刚性约束/偏心构件Offset
        /// </summary>
        private PDMSSectOffsetType m_SectionOffsetType;
        #endregion m_数据
        #region 构造
        /// <summary>
        /// 构造
        /// </summary>
        public PDMSGlobalData()
        {
            // Kept by the copy constructor but not checked by Equals or hashed, so two objects
            // that differ only in version compare equal.
            m_StructVersion = "PDMSStruct1.0";
            m_StructType = PDMSStructType.eStruct_Frame;
            m_SaftyGrade = PDMSSaftyGrade.eSaftyGrad_1;
            // These three flags and the two temperatures go through their properties, which only
            // store the value, so the effect is the same as direct field assignment.
            p_ConsideGY = false;
            p_WindCal = true;
            p_TemperatureCal = false;
            // Horizontal-only seismic calculation, so IsCalEarthH starts true and IsCalEarthV
            // false.
            m_EarthCalType = PDMSEarthCalType.eEarth_CalH;
            m_SteelGrade = PDMSSteelGrade.Q235;
            m_ConcGrade = PDMSConcGrade.C30;
            // Initial is called on the field itself, with no new value assigned first.
            m_SrcGrade.Initial();
            p_StructIniT = 20;
            p_StructEndT = 40;
            m_dBaseElev = 0.0;
            m_IsConsiderLateralBend = false;
            // Modulation factor starts at 0.85.
            m_ModulationFactor = 0.85;
            // Starts as RIGIDLINK, although EnumHelper.GetSectOffsetTypeEnum falls back to OFFSET
            // for unmatched text.
            m_SectionOffsetType = PDMSSectOffsetType.RIGIDLINK;
            m_ElecLevelType = PDMSELCLevelType.eLevel12To125;
            // The 6 and 9 correspond to the 6.0–9.0 kN figures in the field's note for the
            // edge-column side; the copy constructor reads them back as minDis and maxDis.
            m_columnDist = new ColDis(6, 9);
            // Asks the shared service instance for the available section names; its result decides
            // the default section.
            var collections = MapParamSectionService.INST.GetNorbeviaNameList();
            // With an empty list m_defaultSect stays null, which GetHashCode and the string.Equals
            // call in Equals both accept.
            if (collections.Count > 0)
            {
                this.m_defaultSect = collections[0];
            }
            // Default plate thickness when none is extracted.
            m_defaultThick = 100;
        }

        /// <summary>
        /// 复制
        /// </summary>
        public PDMSGlobalData(PDMSGlobalData data)
        {
            // Copies all twenty fields from data, which must not be null, and does not query
            // MapParamSectionService, so the default section comes only from the source.
            this.m_StructVersion = data.p_StructVersion;
            this.m_StructType = data.p_StructType;
            this.m_SaftyGrade = data.p_SaftyGrade;
            this.m_ConsideGY = data.p_ConsideGY;
            this.m_WindCal = data.p_WindCal;
            this.m_TemperatureCal = data.p_TemperatureCal;
            this.m_EarthCalType = data.p_EarthCalType;
            this.m_SteelGrade = data.p_SteelGrade;
            this.m_ConcGrade = data.p_ConcGrade;
            this.m_SrcGrade = data.p_SrcGrade;
            this.m_StructIniT = data.p_StructIniT;
            this.m_StructEndT = data.p_StructEndT;
            // From here on it reads the source's private fields directly rather than its
            // properties; both give the same stored values.
            this.m_SectionOffsetType = data.m_SectionOffsetType;
            this.m_dBaseElev = data.m_dBaseElev;
            this.m_IsConsiderLateralBend = data.m_IsConsiderLateralBend;
            this.m_ModulationFactor = data.m_ModulationFactor;
            this.m_ElecLevelType = data.m_ElecLevelType;
            // Constructs a new ColDis from the source's minDis and maxDis instead of assigning the
            // source's m_columnDist.
            this.m_columnDist = new ColDis(data.m_columnDist.minDis, data.m_columnDist.maxDis);
            this.m_defaultSect = data.m_defaultSect;
            this.m_defaultThick = data.m_defaultThick;
        }
        #endregion 构造
        #region 属性
        /// <summary>
        /// p_结构版本号
        /// </summary>
        public string p_StructVersion
        {
            get { return m_StructVersion; }
            set { m_StructVersion = value; }
        }

        /// <summary>
        /// p_结构体系类型
        /// </summary>
        public PDMSStructType p_StructType
        {
            get { return m_StructType; }
            set { m_StructType = value; }
        }

        /// <summary>
        /// p_安全等级
        /// </summary>
        public PDMSSaftyGrade p_SaftyGrade
        {
            get { return m_SaftyGrade; }
            set { m_SaftyGrade = value; }
        }

        /// <summary>
        /// p_地震计算类型
        /// </summary>
        public PDMSEarthCalType p_EarthCalType
        {
            get { return m_EarthCalType; }
            set { m_EarthCalType = value; }
        }

        /// <summary>
        /// p_混凝土强度
        /// </summary>
        public PDMSConcGrade p_ConcGrade
        {
            get
            {
                return m_ConcGrade;
            }
            set
            {
                m_ConcGrade = value;
            }
        }

        /// <summary>
        /// p_获得钢筋砼钢材强度
        /// </summary>
        public PDMSSteelGrade p_SteelGrade
        {
            get { return m_SteelGrade; }
            set { m_SteelGrade = value; }
        }

        /// <summary>
        /// p_获得型钢混凝土钢材强度
        /// </summary>
        public PDMSSRCMatData p_SrcGrade
        {
            get
            {
                return m_SrcGrade;
            }
            set
            {
                m_SrcGrade = value;
            }
        }

        /// <summary>
        /// p_基准标高
        /// </summary>
        public double p_dBaseElev
        {
            get
            {
                return m_dBaseElev;
            }
            set
            {
                m_dBaseElev = value;
            }
        }

        /// <summary>
        /// p_是否计算侧向扭转
        /// </summary>
        public bool p_IsConsiderLateralBend
        {
            get
            {
                return m_IsConsiderLateralBend;
            }
            set
            {
                m_IsConsiderLateralBend = value;
            }
        }

        /// <summary>
        /// p_调幅系数
        /// </summary>
        public double p_ModulationFactor
        {
            get
            {
                return m_ModulationFactor;
            }
            set
            {
                m_ModulationFactor = value;
            }
        }

        /// <summary>
        /// p_电场的级别定义
        /// </summary>
        public PDMSELCLevelType p_ElecLevelType
        {
            get
            {
                return m_ElecLevelType;
            }

            set
            {
                m_ElecLevelType = value;
            }
        }

        /// <summary>
        /// Str_电场的级别定义
        /// </summary>
        public string Str_ElecLevelType
        {
            get
            {
                // Converts the stored enum through EnumHelper on every read, returning "" if the
                // value has no entry in the electric-level table.
                return EnumHelper.GetElecLevelDes(p_ElecLevelType);
            }
        }

        /// <summary>
        /// p_应考虑边柱与中柱气动力的差别，可按以下条件确定：
        /// 当轨道位于厂房纵向柱列边3m以内时，沿厂房纵距在边柱处一侧
        /// ：6.0～9.0kN/(轨道·m)；在中柱处两侧：10.5～15.0kN/（轨道·m）。
        /// </summary>
        public ColDis p_columnDist
        {
            get
            {
                return m_columnDist;
            }
            set
            {
                m_columnDist = value;
            }
        }

        /// <summary>
        /// Read-only text form of m_columnDist, produced by ColDis.ToString; change the value
        /// through p_columnDist.
        /// </summary>
        public string str_columnDist
        {
            get
            {
                return m_columnDist.ToString();
            }
        }

        /// <summary>
        /// p_没有属性信息时设置的截面值
        /// </summary>
        public string p_defaultSect
        {
            get
            {
                return m_defaultSect;
            }
            set
            {
                m_defaultSect = value;
            }
        }

        /// <summary>
        /// p_刚板属性在没有提取相关厚度时可以设置一个默认值
        /// </summary>
        public double p_defaultThick
        {
            get
            {
                return m_defaultThick;
            }
            set
            {
                m_defaultThick = value;
            }
        }
        #endregion
        #region
        /// <summary>
        /// 获取是否计算风荷载的状态
        /// </summary>
        /// <returns></returns>
        public bool IsCalWindLoad()
        {
            // Same result as reading p_WindCal.
            return this.p_WindCal;
        }

        /// <summary>
        /// 获取是否计算地震作用
        /// </summary>
        /// <returns></returns>
        public bool IsCalEarthH()
        {
            // True for eEarth_CalH and eEarth_CalHV; any other mode, including eEarth_NotCal,
            // gives false.
            return ((m_EarthCalType == PDMSEarthCalType.eEarth_CalH) || (m_EarthCalType == PDMSEarthCalType.eEarth_CalHV));
        }

        public bool IsCalEarthV()
        {
            // True only for eEarth_CalHV, so whenever this is true IsCalEarthH is true as well.
            return (m_EarthCalType == PDMSEarthCalType.eEarth_CalHV);
        }

        /// <summary>
        /// 获取是否计算附加弯矩
        /// </summary>
        /// <returns></returns>
        public bool p_ConsideGY
        {
            get
            {
                return m_ConsideGY;
            }
            set
            {
                m_ConsideGY = value;
            }
        }

        /// <summary>
        /// 是否计算风作用
        /// </summary>
        public bool p_WindCal
        {
            get
            {
                return m_WindCal;
            }
            set
            {
                m_WindCal = value;
            }
        }

        /// <summary>
        /// 是否计算温度荷载
        /// </summary>
        public bool p_TemperatureCal
        {
            get
            {
                return m_TemperatureCal;
            }
            set
            {
                m_TemperatureCal = value;
            }
        }

        /// <summary>
        /// p_升温
        /// </summary>
        public double p_StructIniT
        {
            get
            {
                return m_StructIniT;
            }
            set
            {
                m_StructIniT = value;
            }
        }

        /// <summary>
        /// p_降温
        /// </summary>
        public double p_StructEndT
        {
            get
            {
                return m_StructEndT;
            }
            set
            {
                m_StructEndT = value;
            }
        }

        /// <summary>
        /// p_偏心构件建刚性约束/偏心构件Offset
        /// </summary>
        public PDMSSectOffsetType p_SectionOffsetType
        {
            get
            {
                return m_SectionOffsetType;
            }
            set
            {
                m_SectionOffsetType = value;
            }
        }
        #endregion

        public override int GetHashCode()
        {
            // Sums member hashes without m_SteelGrade or m_StructVersion, so objects differing
            // only in those share a hash; Equals still separates them by steel grade. Every hashed
            // field is also compared in Equals, so equal objects give equal sums.
            return m_StructType.GetHashCode() +
                m_SaftyGrade.GetHashCode() +
                m_ConsideGY.GetHashCode() +
                m_WindCal.GetHashCode() +
                m_TemperatureCal.GetHashCode() +
                m_EarthCalType.GetHashCode() +
                m_ConcGrade.GetHashCode() +
                m_SrcGrade.GetHashCode() +
                m_StructIniT.GetHashCode() +
                m_StructEndT.GetHashCode() +
                m_SectionOffsetType.GetHashCode() +
                m_dBaseElev.GetHashCode() +
                m_IsConsiderLateralBend.GetHashCode() +
                m_ModulationFactor.GetHashCode() +
                m_ElecLevelType.GetHashCode() +
                m_columnDist.GetHashCode() +
                (m_defaultSect == null ? 0 : m_defaultSect.GetHashCode()) +
                m_defaultThick.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            // A null argument or an object of another type both end up as p == null and give
            // false.
            PDMSGlobalData p = obj as PDMSGlobalData;
            if (p == null)
            {
                return false;
            }
            // Compares each setting in turn and returns false at the first difference.
            if (!m_StructType.Equals(p.p_StructType))
            {
                return false;
            }
            if (!m_SaftyGrade.Equals(p.p_SaftyGrade))
            {
                return false;
            }
            if (!m_ConsideGY.Equals(p.p_ConsideGY))
            {
                return false;
            }
            if (!m_WindCal.Equals(p.p_WindCal))
            {
                return false;
            }
            if (!m_TemperatureCal.Equals(p.p_TemperatureCal))
            {
                return false;
            }
            if (!m_EarthCalType.Equals(p.p_EarthCalType))
            {
                return false;
            }
            if (!m_SteelGrade.Equals(p.p_SteelGrade))
            {
                return false;
            }
            if (!m_ConcGrade.Equals(p.p_ConcGrade))
            {
                return false;
            }
            // Equality of the steel-concrete grade data depends on how PDMSSRCMatData defines
            // Equals.
            if (!m_SrcGrade.Equals(p.p_SrcGrade))
            {
                return false;
            }
            if (!m_StructIniT.Equals(p.p_StructIniT))
            {
                return false;
            }
            if (!m_StructEndT.Equals(p.p_StructEndT))
            {
                return false;
            }
            if (!m_SectionOffsetType.Equals(p.m_SectionOffsetType))
            {
                return false;
            }
            // double.Equals compares exact values, so elevations differing by rounding alone are
            // unequal.
            if (!m_dBaseElev.Equals(p.m_dBaseElev))
            {
                return false;
            }
            if (!m_IsConsiderLateralBend.Equals(p.m_IsConsiderLateralBend))
            {
                return false;
            }
            if (!m_ModulationFactor.Equals(p.m_ModulationFactor))
            {
                return false;
            }
            if (!m_ElecLevelType.Equals(p.m_ElecLevelType))
            {
                return false;
            }
            // Depends on ColDis.Equals, which decides whether two column-distance values with the
            // same bounds match.
            if (!m_columnDist.Equals(p.m_columnDist))
            {
                return false;
            }
            // Compared through string.Equals, so case and spacing of the section name
            // matter.
            if (!string.Equals(m_defaultSect, p.m_defaultSect))
            {
                return false;
            }
            if (!m_defaultThick.Equals(p.m_defaultThick))
            {
                return false;
            }
            // All compared settings match; m_StructVersion has not been checked.
            return true;
        }
    }
}
