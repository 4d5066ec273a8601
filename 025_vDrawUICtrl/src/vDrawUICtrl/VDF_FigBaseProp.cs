/*
 * Holds text, layer and dimension style settings as plain public fields, one class per kind of
 * style, with no behaviour beyond setup and copying. Each class has a parameterless constructor, a
 * copy constructor that takes its values from another instance, and Initial, which writes default
 * values. The text and dimension classes call Initial from their parameterless constructors. The
 * layer class does not, so its fields keep the language defaults until Initial is called.
 */
using System;
using MiviTro.Render;
using MiviTro.Professional.Constants;
using MiviTro.Professional.ICollections;
using MiviTro.Professional.ArgumentClasses;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional;
using System.Windows.Forms;
using Microsoft.Win32;

namespace vDrawUICtrl
{
    public class VDF_FigTextStyle
    {
        public string m_strName;

        public string m_strTTF;

        public string m_strBigFontL;

        public double m_height;

        public bool m_bold;

        public bool m_italic;

        public bool m_underline;

        public bool m_srike;

        public bool m_outline;

        public double m_dWidthFactor;

        public VdConstTextstyleFlag m_nFlag;

        public VDF_FigTextStyle() 
        {
            Initial();
        }

        /// <summary>
        /// Initial runs first, and then every field is overwritten from src, so the result matches
        /// src exactly. A null src throws NullReferenceException at the first field read.
        /// </summary>
        public VDF_FigTextStyle(VDF_FigTextStyle src)
        {
            Initial();
            m_strName = src.m_strName;                        
            m_strTTF = src.m_strTTF;
            m_strBigFontL = src.m_strBigFontL;
            m_height = src.m_height;
            m_bold = src.m_bold;
            m_italic = src.m_italic;
            m_underline = src.m_underline;
            m_srike = src.m_srike;
            m_outline = src.m_outline;
            m_dWidthFactor = src.m_dWidthFactor;
            m_nFlag = src.m_nFlag;
        }

        /// <summary>
        /// Turns all font flags off and sets height 0.25, width factor 0.8 and the left-to-right
        /// flag. m_strTTF and m_strBigFontL are not assigned here, so they stay null on a fresh
        /// object and keep their earlier values when Initial is called on a reused one.
        /// </summary>
        public void Initial()
        {
            m_strName = "";
            m_bold = false;
            m_italic = false;
            m_underline = false;
            m_srike = false;
            m_outline = false;
            m_height = 0.25;
            m_dWidthFactor = 0.8;
            m_nFlag = VdConstTextstyleFlag.LEFTTORIGHT;
        }
    }

    public class VDF_FigLayerStyle
    {
        public string m_strName;

        public Int32 m_Color;

        public VdConstLineWeight m_nLineWeight;

        public VdConstPen m_PenStyle;

        public bool m_bLock;

        public  bool m_bFreez;

        /// <summary>
        /// Unlike the other two classes, this constructor makes no Initial call. m_strName starts
        /// null, m_Color starts at 0, the booleans start false, and each enum field holds whichever
        /// member has the value zero.
        /// </summary>
        public VDF_FigLayerStyle()
        {
        }

        /// <summary>
        /// Copies all six fields directly without resetting anything first. Sharing the name string
        /// is harmless because strings are immutable.
        /// </summary>
        public VDF_FigLayerStyle(VDF_FigLayerStyle src)
        {
            m_strName = src.m_strName;
            m_Color = src.m_Color;
            m_nLineWeight = src.m_nLineWeight;
            m_PenStyle = src.m_PenStyle;
            m_bLock = src.m_bLock;
            m_bFreez = src.m_bFreez;
        }

        /// <summary>
        /// Defaults: unlocked, not frozen, color 0, line weight LW_0 and pen VdPenByLayer.
        /// </summary>
        public void Initial()
        {
            m_strName = "";
            m_Color = 0;
            m_nLineWeight = VdConstLineWeight.LW_0;
            m_PenStyle = VdConstPen.VdPenByLayer;
            m_bLock = false;
            m_bFreez = false;
        }

    }

    public class VDF_FigDimStyle
    {
        public string m_strName;

        public double m_dTextHeight;

        public bool m_bDimTol;

        public double m_dDimTm;

        public double m_dDimTp;

        public double m_dArrowSize;

        public VDF_FigColor m_nLineColor;

        public VDF_FigColor m_nExtLineColor;

        public VDF_FigColor m_ntextColor;

        public double m_dExtLineDist1;

        public double m_dExtLineDist2;

        public Int16 m_nDecPoint;

        public bool m_bExtLineVisible;

        public bool m_bLineVisible;

        public string m_TextStyle;

        public Int16 m_HJust;

        public VdConstDimTextVerJust m_VJust;

        public double m_dTextDist;

        public Int16 m_nDimAdec;

        public VdConstAunits m_DimAunit;

        public VdConstLunits m_DimLunit;

        public VDF_FigDimStyle()
        {
            Initial();
        }
        /// <summary>
        /// Each color field gets a new VDF_FigColor built from the matching color of src, so the
        /// two styles do not share color objects. The other fields are values or strings and are
        /// assigned directly.
        /// </summary>
        public VDF_FigDimStyle(VDF_FigDimStyle src)
        {
            m_strName = src.m_strName;
            m_dTextHeight = src.m_dTextHeight;
            m_bDimTol = src.m_bDimTol;
            m_dDimTm = src.m_dDimTm;
            m_dDimTp = src.m_dDimTp;
            m_dArrowSize = src.m_dArrowSize;
            m_nLineColor = new VDF_FigColor(src.m_nLineColor);
            m_nExtLineColor = new VDF_FigColor(src.m_nExtLineColor);
            m_ntextColor = new VDF_FigColor(src.m_ntextColor);
            m_dExtLineDist1 = src.m_dExtLineDist1;
            m_dExtLineDist2 = src.m_dExtLineDist2;
            m_nDecPoint = src.m_nDecPoint;
            m_bExtLineVisible = src.m_bExtLineVisible;            
            m_bLineVisible = src.m_bLineVisible;            
            m_TextStyle = src.m_TextStyle;
            m_HJust = src.m_HJust;
            m_VJust = src.m_VJust;
            m_dTextDist = src.m_dTextDist;
            m_nDimAdec = src.m_nDimAdec;
            m_DimAunit = src.m_DimAunit;
            m_DimLunit = src.m_DimLunit;
        }

        /// <summary>
        /// Replaces the three color fields with new default VDF_FigColor instances rather than
        /// changing the existing ones, so other references to the old color objects are unaffected.
        /// </summary>
        public void Initial() 
        {
            m_strName = "";
            m_dTextHeight = 0.3;
            m_bDimTol = false;
            m_dDimTm = 0.1;
            m_dDimTp = 0.2;
            m_dArrowSize = 1;
            m_nLineColor = new VDF_FigColor();
            m_nExtLineColor = new VDF_FigColor();
            m_ntextColor = new VDF_FigColor();
            m_dExtLineDist1 = 1;
            m_dExtLineDist2 = 0.1;
            m_nDecPoint = 0;
            m_bExtLineVisible = true;
            m_bLineVisible = false;
            m_TextStyle = "";
            // By default the text sits above the dimension line, with lengths in decimal units and
            // angles in decimal degrees.
            m_VJust = VdConstDimTextVerJust.DIMTEXT_ABOVE;
            m_HJust = 0;
            m_dTextDist = 1.5;
            m_nDimAdec = 0;
            m_DimAunit = VdConstAunits.au_Decdegrees;
            m_DimLunit = VdConstLunits.lu_Decimal;       
        }
    }
}
