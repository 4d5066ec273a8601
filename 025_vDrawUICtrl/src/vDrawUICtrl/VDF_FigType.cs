/*
 * Defines the drawing entity types as a class tree rooted at VDF_FigBase, plus fill helper types
 * and a named store of hatch patterns. Every entity follows one pattern: the default constructor
 * calls the virtual Initial, and the copy constructor calls Initial and then CopyData. CopyData
 * copies the base attributes first and then its own fields, but only when the source has a
 * matching runtime type. Clone constructs the same runtime type. Points, colors, lists and hatches
 * are rebuilt on copy, so a copy shares no mutable object with its source, and VDF_FigHatchMgr
 * stores and hands out pattern copies keyed by name.
 */
using System.Collections.Generic;
using MiviTro.Geometry;
using MiviTro.Render;
using MiviTro.Professional.Constants;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;

namespace vDrawUICtrl
{
    /// <summary>
    /// 图形实体基类
    /// </summary>
    public class VDF_FigBase
    {
        /// <summary>
        /// Leaves every field at its default, null for the references; only the subclasses'
        /// constructors call Initial. A bare VDF_FigBase built this way therefore needs Initial
        /// before CopyData reads it as a source, since CopyData dereferences m_Color, m_mapXData
        /// and m_ExtrusionVector.
        /// </summary>
        public VDF_FigBase()
        {
        }

        /// <summary>
        /// Only the base Clone reaches this constructor, because subclass constructors chain to the
        /// parameterless one; Initial sets defaults first and CopyData then overwrites them.
        /// </summary>
        public VDF_FigBase(VDF_FigBase data)
        {
            Initial();
            CopyData(data);
        }

        public string m_strLayerName; //名称

        public VdConstPen m_PenStyle; //线型

        public string m_strToolTip; //提示信息

        public string m_strLable; //唯一标示

        public VDF_FigColor m_Color; //颜色

        public VdConstLineWeight m_LineWeight; //线宽

        public double m_LineTypeScale; //线型比例

        public double m_dPenWidth; //面板线宽

        /// <summary>
        /// CopyData carries this flag over, so a clone of a tagged entity is tagged too.
        /// </summary>
        public bool m_bDelete; //删除TAG标记

        public VdConstHighLight m_HighLight; //选中方式

        /// <summary>
        /// Initial makes it (0, 0, 1), the positive Z axis.
        /// </summary>
        public CVDFPoint m_ExtrusionVector; //拉伸方向

        /// <summary>
        /// Starts at 0 and is copied unchanged, so a clone has the same ID as its source.
        /// </summary>
        public int m_nID;

        /// <summary>
        /// Free string-to-string extra data; each copy gets its own dictionary, so adding keys to a
        /// clone leaves the source unchanged.
        /// </summary>
        public Dictionary<string, string> m_mapXData;

        // 虚函数
        public virtual void Initial()
        {
            // Resets every base field and builds fresh reference members, including a by-layer
            // color. Being virtual, an Initial call in any constructor runs the most-derived
            // override, and each override calls base.Initial before setting its own fields, so the
            // base defaults are in place first.
            m_strLayerName = "";
            m_PenStyle = VdConstPen.VdPenByLayer;
            m_Color = new VDF_FigColor();
            m_LineWeight = VdConstLineWeight.LW_BYLAYER;
            m_LineTypeScale = 1.0;
            m_strToolTip = "";
            m_mapXData = new Dictionary<string, string>();
            m_dPenWidth = 0.0;
            m_nID = 0;
            m_strLable = "";
            m_bDelete = false;
            m_HighLight = VdConstHighLight.VdHightLightShowNormal;
            m_ExtrusionVector = new CVDFPoint();
            m_ExtrusionVector.Set(0.0, 0.0, 1.0);
        }

        /// <summary>
        /// The base version copies only base attributes and yields a FIG_NULL entity. Every
        /// subclass overrides it to construct its own type, and VDF_FigSet relies on that to keep
        /// entity types through its copies. A new subclass that skipped this override would clone
        /// as its parent type.
        /// </summary>
        public virtual VDF_FigBase Clone()
        {
            return new VDF_FigBase(this);
        }


        public virtual VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_NULL;
        }

        /// <summary>
        /// Copies every base attribute; points, colors and the extra-data map are rebuilt rather
        /// than shared, while strings and enums are assigned directly. Subclass overrides call this
        /// first and copy their own fields only when the source passes an is check, so copying
        /// between different entity types transfers just these common attributes.
        /// </summary>
        public virtual void CopyData(VDF_FigBase data)
        {
            m_strLayerName = data.m_strLayerName;
            m_PenStyle = data.m_PenStyle;
            m_strToolTip = data.m_strToolTip;
            m_Color = new VDF_FigColor(data.m_Color);
            m_LineWeight = data.m_LineWeight;
            m_LineTypeScale = data.m_LineTypeScale;
            m_dPenWidth = data.m_dPenWidth;
            m_nID = data.m_nID;
            m_strLable = data.m_strLable;
            m_HighLight = data.m_HighLight;
            m_bDelete = data.m_bDelete;
            m_mapXData = new Dictionary<string, string>(data.m_mapXData);
            m_ExtrusionVector = new CVDFPoint(data.m_ExtrusionVector);
        }
    }

    /// <summary>点</summary>
    public class VDF_FigPoint : VDF_FigBase
    {
        public CVDFPoint m_Point; //点

        /// <summary>
        /// The base parameterless constructor does nothing, so this Initial call is what gives the
        /// entity its defaults.
        /// </summary>
        public VDF_FigPoint()
        {
            Initial();
        }

        /// <summary>
        /// Calling Initial before CopyData gives the fields defaults and fresh objects, which
        /// CopyData then replaces; every entity type's copy constructor follows this order.
        /// </summary>
        public VDF_FigPoint(VDF_FigPoint data)
        {
            Initial();
            CopyData(data);
        }


        public override void Initial()
        {
            base.Initial();
            m_Point = new CVDFPoint();
        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // With a source of another entity type, only the common attributes are copied and
            // m_Point stays at the origin set by Initial.
            if (data is VDF_FigPoint)
            {
                m_Point = new CVDFPoint((data as VDF_FigPoint).m_Point);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_POINT;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigPoint(this);
        }
    }
    /// <summary>
    /// 线条
    /// </summary>
    public class VDF_FigLine : VDF_FigBase
    {
        public CVDFPoint m_PointI; //起点

        public CVDFPoint m_PointJ; //终点

        public VDF_FigLine()
        {
            Initial();
        }

        public VDF_FigLine(VDF_FigLine data)
        {
            Initial();
            CopyData(data);
        }


        public override void Initial()
        {
            base.Initial();
            m_PointI = new CVDFPoint();
            m_PointJ = new CVDFPoint();
        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // Both end points are rebuilt, so moving the clone's ends does not move the source's.
            if (data is VDF_FigLine)
            {
                VDF_FigLine VDF_FigLine = (data as VDF_FigLine);
                m_PointI = new CVDFPoint(VDF_FigLine.m_PointI);
                m_PointJ = new CVDFPoint(VDF_FigLine.m_PointJ);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_LINE;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigLine(this);
        }
    }
    /// <summary>
    /// 折线
    /// </summary>
    public class VDF_FigPolyLine : VDF_FigBase
    {
        /// <summary>
        /// Vertices in order; CopyData copies them point by point and copies m_arrBulge as a
        /// separate list, without comparing the two lengths.
        /// </summary>
        public List<CVDFPoint> m_arrPoint; //点列表

        public List<double> m_arrBulge; //凸度

        /// <summary>
        /// Initial sets SFlagSTANDARD, and CopyData copies it only from a polyline source.
        /// </summary>
        public VdConstSplineFlag m_Type; //多段线类型（曲线）

        public VDF_FigHatch m_Hatch; //填充色
        public bool m_bClose; //是否闭合

        public VDF_FigPolyLine()
        {
            Initial();
        }

        public VDF_FigPolyLine(VDF_FigPolyLine data)
        {
            Initial();
            CopyData(data);
        }


        public override void Initial()
        {
            base.Initial();
            m_arrPoint = new List<CVDFPoint>();
            m_arrBulge = new List<double>();
            m_Type = VdConstSplineFlag.SFlagSTANDARD;
            m_Hatch = new VDF_FigHatch();
            // A new polyline is open and has no vertices, no bulges and a default hatch.
            m_bClose = false;
        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            if (data is VDF_FigPolyLine)
            {
                VDF_FigPolyLine VDF_FigPolyLine = (data as VDF_FigPolyLine);
                // Builds a new list of new points, so the copy's vertices can be edited without
                // touching the source's.
                m_arrPoint = new List<CVDFPoint>();
                for (int i = 0; i < VDF_FigPolyLine.m_arrPoint.Count; i++)
                {
                    m_arrPoint.Add(new CVDFPoint(VDF_FigPolyLine.m_arrPoint[i]));
                }
                // Bulge values are doubles, so copying the list gives independent values.
                m_arrBulge = new List<double>(VDF_FigPolyLine.m_arrBulge);
                m_Type = VDF_FigPolyLine.m_Type;
                m_Hatch = new VDF_FigHatch(VDF_FigPolyLine.m_Hatch);
                m_bClose = VDF_FigPolyLine.m_bClose;
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_POLY;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigPolyLine(this);
        }
    }

    /// <summary>
    /// 矩形
    /// </summary>
    public class VDF_FigRect : VDF_FigBase
    {
        public CVDFPoint m_InSertPt; // 插入点

        public double m_dLength; // 长度

        public double m_dWidth; // 宽度

        public double m_dRotate; // 旋转角度

        public VDF_FigHatch m_Hatch; // 填充
        public VDF_FigRect()
        {
            Initial();
        }

        public VDF_FigRect(VDF_FigRect data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Zeroes the size and places the insertion point at the origin; the hatch starts with
        /// default settings, with fill mode none.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_InSertPt = new CVDFPoint();
            m_dLength = 0.0;
            m_dWidth = 0.0;
            m_Hatch = new VDF_FigHatch();
        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // A source of another type leaves the insertion point, size, angle and hatch
            // unchanged.
            if (data is VDF_FigRect)
            {
                VDF_FigRect VDF_FigRect = (data as VDF_FigRect);
                m_InSertPt = new CVDFPoint(VDF_FigRect.m_InSertPt);
                m_dLength = VDF_FigRect.m_dLength;
                m_dWidth = VDF_FigRect.m_dWidth;
                m_dRotate = VDF_FigRect.m_dRotate;
                m_Hatch = new VDF_FigHatch(VDF_FigRect.m_Hatch);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_RECT;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigRect(this);
        }

    }
    /// <summary>椭圆</summary>
    public class VDF_FigEllipse : VDF_FigBase
    {
        public CVDFPoint m_ptCent; //圆心

        public double m_dLength; //长

        public double m_dWidth; //宽

        public double m_dAngleS; //起始角度

        public double m_dAngleE; //终止角度

        public double m_dRotate; //旋转角度

        public VDF_FigHatch m_Hatch; //填充色
        public VDF_FigEllipse()
        {
            Initial();
        }

        public VDF_FigEllipse(VDF_FigEllipse data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Zeroes every size and angle field and puts the center at the origin.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_ptCent = new CVDFPoint();
            m_dLength = 0.0;
            m_dWidth = 0.0;
            m_dAngleE = 0.0;
            m_dAngleS = 0.0;
            m_dRotate = 0.0;
            m_Hatch = new VDF_FigHatch();

        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // All seven ellipse fields, hatch included, are copied only for an ellipse source.
            if (data is VDF_FigEllipse)
            {
                VDF_FigEllipse VDF_FigEllipse = (data as VDF_FigEllipse);
                m_dLength = VDF_FigEllipse.m_dLength;
                m_dWidth = VDF_FigEllipse.m_dWidth;
                m_ptCent = new CVDFPoint(VDF_FigEllipse.m_ptCent);
                m_dRotate = VDF_FigEllipse.m_dRotate;
                m_dAngleS = VDF_FigEllipse.m_dAngleS;
                m_dAngleE = VDF_FigEllipse.m_dAngleE;
                m_Hatch = new VDF_FigHatch(VDF_FigEllipse.m_Hatch);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_ELLIPS;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigEllipse(this);
        }


    }
    /// <summary>弧线</summary>
    public class VDF_FigArc : VDF_FigBase
    {
        public CVDFPoint m_ptCent; // 圆心

        public double m_startAngle; // 起始

        public double m_SweepAngle; // 终止

        public double m_dRadius; // 半径

        public VDF_FigHatch m_Hatch;  // 填充
        public VDF_FigArc()
        {
            Initial();
        }

        public VDF_FigArc(VDF_FigArc data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Sets the center at the origin, zero radius and angles, and a default hatch.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_ptCent = new CVDFPoint();
            m_Hatch = new VDF_FigHatch();
            m_startAngle = 0.0;
            m_SweepAngle = 0.0;
            m_dRadius = 0.0;

        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // Center and hatch are rebuilt, and the three doubles are copied as values.
            if (data is VDF_FigArc)
            {
                VDF_FigArc VDF_FigArc = (data as VDF_FigArc);
                m_ptCent = new CVDFPoint(VDF_FigArc.m_ptCent);
                m_startAngle = VDF_FigArc.m_startAngle;
                m_SweepAngle = VDF_FigArc.m_SweepAngle;
                m_dRadius = VDF_FigArc.m_dRadius;
                m_Hatch = new VDF_FigHatch(VDF_FigArc.m_Hatch);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_ARC;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigArc(this);
        }


    }
    /// <summary>圆</summary>
    public class VDF_FigCircle : VDF_FigBase
    {
        public CVDFPoint m_ptCent; // 圆心

        public double m_dRadius; // 半径

        public VDF_FigHatch m_Hatch; // 填充
        public VDF_FigCircle()
        {
            Initial();
        }

        public VDF_FigCircle(VDF_FigCircle data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// A new circle has radius 0 at the origin with a default hatch.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_ptCent = new CVDFPoint();
            m_Hatch = new VDF_FigHatch();
            m_dRadius = 0.0;

        }


        public override void CopyData(VDF_FigBase data)
        {
            base.CopyData(data);
            // The center and hatch are rebuilt so the copy owns them.
            if (data is VDF_FigCircle)
            {
                VDF_FigCircle VDF_FigCircle = (data as VDF_FigCircle);
                m_ptCent = new CVDFPoint(VDF_FigCircle.m_ptCent);
                m_dRadius = VDF_FigCircle.m_dRadius;
                m_Hatch = new VDF_FigHatch(VDF_FigCircle.m_Hatch);
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_CICLE;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigCircle(this);
        }


    }
    /// <summary>
    /// 文字
    /// </summary>
    public class VDF_FigText : VDF_FigBase
    {
        public CVDFPoint m_Point; // 插入点[左下角]

        public string m_strText; // 文本内容

        public string m_strStyle; // 文字样式（英文字母）

        public double m_dWidthFactor; // 宽度因子

        public VdConstHorJust m_HJust;

        public VdConstVerJust m_VJust;

        public double m_dRotAngle; // 文本方向

        public double m_dHeight; // 字高
        public VDF_FigText()
        {
            Initial();
        }

        public VDF_FigText(VDF_FigText data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Text starts empty with zero height, width factor and rotation, and is centered both
        /// horizontally and vertically.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_Point = new CVDFPoint();
            m_strText = "";
            m_strStyle = "";
            m_dWidthFactor = 0.0;
            m_HJust = VdConstHorJust.VdTextHorCenter;
            m_VJust = VdConstVerJust.VdTextVerCen;
            m_dRotAngle = 0.0;
            m_dHeight = 0.0;

        }


        public override void CopyData(VDF_FigBase BaseD)
        {
            base.CopyData(BaseD);
            // A VDF_FigMText or VDF_FigAttriDef source passes this check because both derive from
            // VDF_FigText, so their text fields are copied even into a plain text.
            if (BaseD is VDF_FigText)
            {
                VDF_FigText VDF_FigText = (BaseD as VDF_FigText);
                m_Point = new CVDFPoint(VDF_FigText.m_Point);
                m_strText = VDF_FigText.m_strText;
                m_strStyle = VDF_FigText.m_strStyle;
                m_dWidthFactor = VDF_FigText.m_dWidthFactor;
                m_HJust = VDF_FigText.m_HJust;
                m_VJust = VDF_FigText.m_VJust;
                m_dRotAngle = VDF_FigText.m_dRotAngle;
                m_dHeight = VDF_FigText.m_dHeight;
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_TEXT;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigText(this);
        }

    }
    /// <summary>带格式</summary>
    public class VDF_FigMText : VDF_FigText
    {
        public double m_dBoxWidth; // 文本宽度

        public double m_dLineSpaceFactor; // 行间距因子
    
        /// <summary>
        /// Initial runs twice here: the implicit VDF_FigText constructor calls the virtual Initial,
        /// which dispatches to this override, and then this constructor calls it again; the second
        /// run assigns the same defaults.
        /// </summary>
        public VDF_FigMText()
        {
            Initial();
        }

        public VDF_FigMText(VDF_FigMText data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// base.Initial sets all the text defaults first, so the two box fields are the only
        /// additions made here.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_dBoxWidth = 0.0;
            m_dLineSpaceFactor = 0.8;
        }


        public override void CopyData(VDF_FigBase BaseD)
        {
            base.CopyData(BaseD);
            // base.CopyData has already copied the text fields; only the two box fields depend on
            // this check, so a plain VDF_FigText source fills the text and leaves these two as
            // they were.
            if (BaseD is VDF_FigMText)
            {
                VDF_FigMText VDF_FigMText = (BaseD as VDF_FigMText);
                m_dLineSpaceFactor = VDF_FigMText.m_dLineSpaceFactor;
                m_dBoxWidth = VDF_FigMText.m_dBoxWidth;
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_MTEXT;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigMText(this);
        }

    }
    /// <summary>标注</summary>
    public class VDF_FigDim : VDF_FigBase
    {
        /// <summary>
        /// The four definition points and the two position points are separate objects; Initial
        /// creates each one and CopyData rebuilds each from the source.
        /// </summary>
        public CVDFPoint m_DefPoint1; // 起点

        public CVDFPoint m_DefPoint2; // 终点

        public CVDFPoint m_DefPoint3; // 第三点

        public CVDFPoint m_DefPoint4; // 辅助点（生成自动填充的）

        public string m_strDimText; // 文本内容

        public string m_strDimStyle; // 标注样式

        public CVDFPoint m_TextPosition; // 位置

        public CVDFPoint m_LinePosition; // 位置

        public double m_dRotation; // 旋转

        public VDF_DIMTYPE m_nType; // 类型
        public VDF_FigDim()
        {
            Initial();
        }

        public VDF_FigDim(VDF_FigDim data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Every point starts at the origin, both strings are empty, rotation is 0 and m_nType is
        /// DIM_ALIGNED.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
            m_DefPoint1 = new CVDFPoint();
            m_DefPoint2 = new CVDFPoint();
            m_DefPoint3 = new CVDFPoint();
            m_DefPoint4 = new CVDFPoint();
            m_LinePosition = new CVDFPoint();
            m_TextPosition = new CVDFPoint();
            m_strDimText = "";
            m_strDimStyle = "";
            m_nType = VDF_DIMTYPE.DIM_ALIGNED;
            m_dRotation = 0.0;
        }


        public override void CopyData(VDF_FigBase BaseD)
        {
            base.CopyData(BaseD);
            // The six points are each rebuilt, so the copy's definition and position points are
            // independent of the source's.
            if (BaseD is VDF_FigDim)
            {
                VDF_FigDim VDF_FigDim = (BaseD as VDF_FigDim);
                m_DefPoint1 = new CVDFPoint(VDF_FigDim.m_DefPoint1);
                m_DefPoint2 = new CVDFPoint(VDF_FigDim.m_DefPoint2);
                m_DefPoint3 = new CVDFPoint(VDF_FigDim.m_DefPoint3);
                m_DefPoint4 = new CVDFPoint(VDF_FigDim.m_DefPoint4);
                m_LinePosition = new CVDFPoint(VDF_FigDim.m_LinePosition);
                m_TextPosition = new CVDFPoint(VDF_FigDim.m_TextPosition);
                m_strDimText = VDF_FigDim.m_strDimText;
                m_strDimStyle = VDF_FigDim.m_strDimStyle;
                m_nType = VDF_FigDim.m_nType;
                m_dRotation = VDF_FigDim.m_dRotation;
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_DIM;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigDim(this);
        }

    }
    /// <summary>属性类</summary>
    public class VDF_FigAttribut
    {
        /// <summary>
        /// A tag and value pair held by VDF_FigInsert; it does not derive from VDF_FigBase, so it
        /// cannot go into a VDF_FigSet.
        /// </summary>
        public string m_strTag; // 标签名

        public string m_strVal; // 属性值
        public VDF_FigAttribut()
        {
            m_strTag = "";
            m_strVal = "";
        }

        /// <summary>
        /// Copies both strings; VDF_FigInsert.CopyData calls this for each attribute.
        /// </summary>
        public VDF_FigAttribut(VDF_FigAttribut data)
        {
            m_strTag = data.m_strTag;
            m_strVal = data.m_strVal;
        }

    }
    /// <summary>属性定义类</summary>
    public class VDF_FigAttriDef : VDF_FigText
    {
        public VDF_FigAttriDef()
        {
            Initial();
        }

        public VDF_FigAttriDef(VDF_FigAttriDef data)
        {
            Initial();
            CopyData(data);
        }


        /// <summary>
        /// Adds no fields, since Initial and CopyData only delegate to VDF_FigText; an attribute
        /// definition differs from plain text only in GetFigType and Clone. As with VDF_FigMText,
        /// Initial runs twice per construction.
        /// </summary>
        public override void Initial()
        {
            base.Initial();
        }


        public override void CopyData(VDF_FigBase BaseD)
        {
            base.CopyData(BaseD);
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_ATTRIDEF;
        }


        /// <summary>
        /// Without this override the inherited VDF_FigText.Clone would turn a copied attribute
        /// definition into plain text.
        /// </summary>
        public override VDF_FigBase Clone()
        {
            return new VDF_FigAttriDef(this);
        }
    }
    /// <summary>
    /// 块
    /// </summary>
    public class VDF_FigInsert : VDF_FigBase
    {
        public string m_strBlockName; // 块名称

        public double m_dScaleX; // 缩放 ， X

        public double m_dScaleY; // 缩放， Y

        public double m_dScaleZ; // Z

        public CVDFPoint m_InSertPt; // 插入点

        /// <summary>
        /// Order is kept on copy, and duplicate tags are not checked.
        /// </summary>
        public List<VDF_FigAttribut> m_Attib; //属性对象列表，Tag  + Value

        public double m_dRotate; // 旋转
        public VDF_FigInsert()
        {
            Initial();
        }

        public VDF_FigInsert(VDF_FigInsert data)
        {
            Initial();
            CopyData(data);
        }


        public override void Initial()
        {
            base.Initial();
            // Scales start at 1.0 on all three axes, with the insertion point at the origin,
            // rotation 0 and no attributes.
            m_strBlockName = "";
            m_InSertPt = new CVDFPoint();
            m_dRotate = 0.0;
            m_dScaleX = 1.0;
            m_dScaleY = 1.0;
            m_dScaleZ = 1.0;
            m_Attib = new List<VDF_FigAttribut>();
        }


        public override void CopyData(VDF_FigBase BaseD)
        {
            base.CopyData(BaseD);
            if (BaseD is VDF_FigInsert)
            {
                VDF_FigInsert VDF_FigInsert = (BaseD as VDF_FigInsert);
                m_strBlockName = VDF_FigInsert.m_strBlockName;
                m_InSertPt = new CVDFPoint(VDF_FigInsert.m_InSertPt);
                m_dRotate = VDF_FigInsert.m_dRotate;
                m_dScaleX = VDF_FigInsert.m_dScaleX;
                m_dScaleY = VDF_FigInsert.m_dScaleY;
                m_dScaleZ = VDF_FigInsert.m_dScaleZ;
                // Builds a new list of new attribute objects, so renaming a tag in the copy leaves
                // the source's attribute untouched.
                m_Attib = new List<VDF_FigAttribut>();
                for (int i = 0; i < VDF_FigInsert.m_Attib.Count; i++)
                {
                    m_Attib.Add(new VDF_FigAttribut(VDF_FigInsert.m_Attib[i]));
                }
            }
        }


        public override VDF_FigType GetFigType()
        {
            return VDF_FigType.FIG_INSERT;
        }


        public override VDF_FigBase Clone()
        {
            return new VDF_FigInsert(this);
        }

    }
    /// <summary>
    /// 填充
    /// </summary>
    public class VDF_FigHatch
    {
        /// <summary>
        /// These are the fill settings held by polylines, rectangles, ellipses, arcs and circles;
        /// this type is not an entity itself.
        /// </summary>
        public bool m_bDrawBound; // 显示修边

        public VDF_FigColor m_BackColor; // 背景颜色

        public VDF_FigColor m_FillColor; // 填充颜色

        public VDF_FigColor m_FillColor2; // 填充颜色2

        public VdConstFill m_FillMode; // 填充模式

        public double m_dGradienAngle; // 填充角度（渐变填充）

        public vdGradientType m_GradienType; // 渐变类型

        public double m_dHatchAngle; // 填充角度（阴影填充）

        public string m_strHatchBlock; // 阴影块（阴影填充）

        public string m_strHatchImage; // 阴影图形（阴影填充）

        public string m_strHatchPatten; // 阴影线型（阴影填充）

        public double m_dHatchScale; // 阴影比例（阴影填充）

        public int m_Soild2dTransparence; // 实体透明度（实体填充）
        public VDF_FigHatch()
        {
            Initial();
        }

        /// <summary>
        /// Assigns every field directly without Initial, including three rebuilt colors, so a field
        /// added to the class must be added here as well as in Initial.
        /// </summary>
        public VDF_FigHatch(VDF_FigHatch src)
        {
            m_bDrawBound = src.m_bDrawBound;
            m_BackColor = new VDF_FigColor(src.m_BackColor);
            m_FillColor = new VDF_FigColor(src.m_FillColor);
            m_FillColor2 = new VDF_FigColor(src.m_FillColor2);
            m_FillMode = src.m_FillMode;
            m_dGradienAngle = src.m_dGradienAngle;
            m_GradienType = src.m_GradienType;
            m_dHatchAngle = src.m_dHatchAngle;
            m_strHatchBlock = src.m_strHatchBlock;
            m_strHatchImage = src.m_strHatchImage;
            m_strHatchPatten = src.m_strHatchPatten;
            m_dHatchScale = src.m_dHatchScale;
            m_Soild2dTransparence = src.m_Soild2dTransparence;
        }


        public void Initial()
        {
            // Defaults are boundary drawn, fill mode none, no gradient, hatch scale 1.0,
            // transparency 255 and empty pattern, block and image names; the three colors are new
            // by-layer colors.
            m_BackColor = new VDF_FigColor();
            m_FillColor = new VDF_FigColor();
            m_FillColor2 = new VDF_FigColor();
            m_bDrawBound = true;
            m_dGradienAngle = 0.0;
            m_dHatchScale = 1.0;
            m_GradienType = vdGradientType.vdGradientType_None;
            m_Soild2dTransparence = 255;
            m_strHatchBlock = "";
            m_strHatchImage = "";
            m_strHatchPatten = "";
            m_FillMode = VdConstFill.VdFillModeNone;
            m_dHatchAngle = 0.0;

        }
	}
	#region
	/// <summary>
	/// 填充的线定义的类
	/// </summary>
	/// <remarks>
	/// 由于设置的线型是原点开始，需要根据填充在裁剪边界轮廓外增加的空隙部分偏移一下来计算其应该出现的开始位置
	/// </remarks>
	public class VDF_FigHatchLine
	{
		/// <summary>线的起点坐标</summary>
		public CVDFPoint m_BasePt;
		/// <summary>填充线的偏移</summary>
		/// <remarks>由于设置的线型是原点开始，需要根据填充在裁剪边界轮廓外增加的空隙部分偏移一下来计算其应该出现的开始位置</remarks>
		public CVDFPoint m_OfftPt;
		/// <summary>画线的角度</summary>
		public double m_dAngle;
		/// <summary>线的LineType定义点</summary>
		public List<double> m_lstDosh;

		/// <summary>构造</summary>
		public VDF_FigHatchLine()
        {
			Initial();
		}

        /// <summary>拷贝构造函数</summary>
        /// <param name="src">被复制对象</param>
        public VDF_FigHatchLine(VDF_FigHatchLine src)
        {
            // Both points and the dash list are rebuilt, so the copy can be offset or edited on
            // its own.
            m_BasePt = new CVDFPoint(src.m_BasePt);
            m_dAngle = src.m_dAngle;
            m_OfftPt = new CVDFPoint(src.m_OfftPt);
            m_lstDosh = new List<double>(src.m_lstDosh);
        }

		/// <summary>初始化</summary>
		public void Initial()
        {
            // A new line starts at the origin with angle 0, zero offset and an empty dash list.
            m_BasePt = new CVDFPoint();
            m_dAngle = 0.0;
            m_lstDosh = new List<double>();
            m_OfftPt = new CVDFPoint();
        }
	}
	#endregion
	#region 阴影线定义类
	/// <summary>
	/// 阴影线定义类
	/// </summary>
	/// <remarks>
	/// 通过将不同角度的线组合创建样式
	/// </remarks>
	public class VDF_FigHatchPatten
    {
		/// <summary>名称</summary>
		public string m_strName;
		/// <summary>有多根不同的线组合构成</summary>
		public List<VDF_FigHatchLine> m_HatchLine;

		/// <summary>构造函数</summary>
		public VDF_FigHatchPatten()
		{
			Initial();
		}

		/// <summary>拷贝构造函数</summary>
		/// <param name="src">被拷贝对象</param>
		public VDF_FigHatchPatten(VDF_FigHatchPatten src)
		{
            m_strName = src.m_strName;
            // Each line is deep-copied through the VDF_FigHatchLine copy constructor, keeping
            // their order.
            m_HatchLine = new List<VDF_FigHatchLine>();
            for (int i = 0; i < src.m_HatchLine.Count; i++)
            {
                m_HatchLine.Add(new VDF_FigHatchLine(src.m_HatchLine[i]));
            }
			
		}

		/// <summary>初始化</summary>
		public void Initial()
        {
            m_strName = "";
            m_HatchLine = new List<VDF_FigHatchLine>();
        }
	}
	#endregion
	#region 管理类
	/// <summary>
	/// 阴影线样式管理类
	/// </summary>
	public class VDF_FigHatchMgr
	{

        /// <summary>
        /// Keyed by pattern name with the default ordinal, case-sensitive string comparer; the
        /// values are private copies that callers never receive directly.
        /// </summary>
        Dictionary<string, VDF_FigHatchPatten> m_mapPatten;
		/// <summary>
		/// 增加新的样式定义
		/// </summary>
		/// <param name="Patten">样式定义</param>
		public void AddPatten(VDF_FigHatchPatten Patten)
		{
			// Removing first turns Add into a replace, because Dictionary.Add alone would throw on
			// a name that already exists; a null name throws ArgumentNullException from Remove.
			RemovePatten(Patten.m_strName);
			// A copy is stored, so later edits to the caller's pattern do not reach the manager.
			m_mapPatten.Add(Patten.m_strName, new VDF_FigHatchPatten(Patten));
		}
		/// <summary>
		/// 移除定义名称的样式
		/// </summary>
		/// <param name="strName">名称</param>
		public void RemovePatten(string strName)
		{
            // Removing an absent name does nothing.
            m_mapPatten.Remove(strName);
		}

		/// <summary>
		/// 判断定义名称的样式是否存在
		/// </summary>
		/// <param name="strName">名称</param>
		public bool ExistPatten(string strName)
		{
			return m_mapPatten.ContainsKey(strName);
		}
		/// <summary>
		/// 清除所有的样式
		/// </summary>
		public void RemoveAll()
		{
			// Replaces the dictionary with a new empty one rather than clearing it.
			m_mapPatten = new Dictionary<string, VDF_FigHatchPatten>();
		}

		/// <summary>
		/// 获取定义
		/// </summary>
		/// <param name="strName">名称</param>
		/// <param name="Patten">返回的定义</param>
		/// <returns>true/false-获取成功/失败</returns>
		public bool GetPatten(string strName, out VDF_FigHatchPatten Patten)
		{
			// Patten is null whenever false is returned.
			Patten = null;
			if (!ExistPatten(strName))
			{
				return false;
			}
			// Returns a copy, so changing it does not alter the stored definition; call AddPatten
			// to store changes.
			Patten = new VDF_FigHatchPatten(m_mapPatten[strName]);
			return true;
		}
		/// <summary>
		/// 获取所有样式名称
		/// </summary>
		/// <param name="arrName">名称列表</param>
		/// <returns>数量</returns>
		public int GetAllPatten(out List<string> arrName)
		{
			// Names come in the dictionary's enumeration order, and the list is a snapshot
			// unaffected by later adds or removes.
			arrName = new List<string>();
			foreach (string item in m_mapPatten.Keys)
			{
				arrName.Add(item);
			}
			return arrName.Count;
		}

		/// <summary>构造函数</summary>
		public VDF_FigHatchMgr()
		{
			// Every other member uses this dictionary, so it is created here.
			m_mapPatten = new Dictionary<string, VDF_FigHatchPatten>();
        }
	}
	#endregion
}
