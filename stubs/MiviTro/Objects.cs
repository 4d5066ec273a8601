// Stand-in for the drawing engine's managed objects (MiviTro.Professional.vdObjects / vdPrimaries / vdCollections):
// handles, colours, hatch properties, layers, styles, blocks, layouts, groups and entity collections.
using System;
using System.Collections.Generic;
using MiviTro.Generics;
using MiviTro.Geometry;
using MiviTro.Professional.Constants;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdPrimaries;

namespace MiviTro.Professional.vdObjects
{
    /// <summary>Document-wide object number, written as hexadecimal.</summary>
    [Serializable]
    public class vdHandle
    {
        public ulong Value;
        public vdHandle(ulong value) { Value = value; }
        public string ToStringValue() { return Value.ToString("X"); }
    }

    [Serializable]
    public abstract class vdObject
    {
        public vdHandle Handle;
    }

    public interface IvdColor
    {
        short ColorIndex { get; set; }
        byte Red { get; }
        byte Green { get; }
        byte Blue { get; }
        bool ByLayer { get; set; }
        bool ByBlock { get; set; }
        bool ByColorIndex { get; }
        byte AlphaBlending { get; set; }
        void FromRGB(byte r, byte g, byte b);
    }

    /// <summary>A colour given by layer, by block, by palette index or by red/green/blue.</summary>
    [Serializable]
    public class vdColor : IvdColor
    {
        private enum Kind { Layer, Block, Index, Rgb }
        private static readonly int[] Palette = { 0x000000, 0x0000FF, 0x00FFFF, 0x00FF00, 0xFFFF00, 0xFF0000, 0xFF00FF, 0xFFFFFF, 0x808080, 0xC0C0C0 };
        private Kind mKind = Kind.Layer;
        private short mIndex = -1;
        private int mRgb = 0xFFFFFF;     // COLORREF: red in the low byte
        private byte mAlpha = 255;

        public vdColor() { }
        public vdColor(vdColor c) { mKind = c.mKind; mIndex = c.mIndex; mRgb = c.mRgb; mAlpha = c.mAlpha; }
        public short ColorIndex
        {
            get { return mKind == Kind.Index ? mIndex : (short)-1; }
            set { mKind = Kind.Index; mIndex = value; mRgb = value >= 0 && value < Palette.Length ? Palette[value] : 0x808080; }
        }
        public byte Red { get { return (byte)(mRgb & 0xFF); } }
        public byte Green { get { return (byte)((mRgb >> 8) & 0xFF); } }
        public byte Blue { get { return (byte)((mRgb >> 16) & 0xFF); } }
        public bool ByLayer { get { return mKind == Kind.Layer; } set { mKind = value ? Kind.Layer : (mKind == Kind.Layer ? Kind.Rgb : mKind); } }
        public bool ByBlock { get { return mKind == Kind.Block; } set { mKind = value ? Kind.Block : (mKind == Kind.Block ? Kind.Rgb : mKind); } }
        public bool ByColorIndex { get { return mKind == Kind.Index; } }
        public byte AlphaBlending { get { return mAlpha; } set { mAlpha = value; } }
        public void FromRGB(byte r, byte g, byte b) { RGB = r | (g << 8) | (b << 16); }
        public int RGB { get { return mRgb; } set { mKind = Kind.Rgb; mRgb = value & 0xFFFFFF; } }
        public System.Drawing.Color SystemColor { get { return System.Drawing.Color.FromArgb(Red, Green, Blue); } }
    }

    public enum vdGradientType { vdGradientType_None = 0, vdGradientType_Linear, vdGradientType_Cylinder, vdGradientType_InvCylinder, vdGradientType_Spherical, vdGradientType_InvSpherical, vdGradientType_HemiSpherical, vdGradientType_InvHemiSpherical, vdGradientType_Curved, vdGradientType_InvCurved }

    [Serializable]
    public class vdHatchProperties
    {
        public bool DrawBoundary = true;
        public VdConstFill FillMode;
        public double gradientAngle;
        public vdGradientType gradientTypeProp;
        public double HatchAngle;
        public double HatchScale = 1.0;
        public byte Solid2dTransparency = 255;
        public vdColor FillBkColor, FillColor, gradientColor2;
        public vdHatchPattern HatchPattern;
        public vdImageDef HatchImage;
        public vdBlock HatchBlock;
        public vdHatchProperties Clone() { return (vdHatchProperties)MemberwiseClone(); }
    }

    public interface IvdHatchFigure
    {
        vdHatchProperties HatchProperties { get; set; }
    }

    public interface IvdDocument
    {
        vdGroups Groups { get; }
        vdLayout ActiveLayOut { get; set; }
        bool OsnapModePreserve { get; set; }
    }
}

namespace MiviTro.Professional.vdPrimaries
{
    using MiviTro.Professional.vdObjects;

    [Serializable]
    public abstract class vdPrimary : vdObject
    {
        public bool Deleted;
    }

    /// <summary>A document table entry found by name (layer, style, block, layout, group, pattern, image).</summary>
    [Serializable]
    public abstract class vdNamedPrimary : vdPrimary
    {
        public string Name { get; set; }
    }

    [Serializable]
    public class vdLayer : vdNamedPrimary
    {
        public vdColor PenColor = new vdColor { RGB = 0xFFFFFF };
        public VdConstPen PenStyle = VdConstPen.VdPenSolid;
        public VdConstLineWeight LineWeight = VdConstLineWeight.LW_BYLAYER;
        public bool Lock, Frozen;
    }

    [Serializable]
    public class vdTextstyle : vdNamedPrimary
    {
        public string FontFile = "Arial", BigFontFile = "";
        public double Height, WidthFactor = 1.0;
        public short Extra;
        public VdConstTextstyleFlag Flag;
    }

    [Serializable]
    public class vdDimstyle : vdNamedPrimary
    {
        public double ArrowSize = 0.18, TextHeight = 0.18, TextDist = 0.09, ExtLineDist1 = 0.0625, ExtLineDist2 = 0.18, LinearScaleFactor = 1.0, DimTp, DimTm;
        public string TextStyle = "Standard";
        public short TextHorJust, DecimalPrecision = 4, DimAdec;
        public VdConstDimTextVerJust TextVerJust = VdConstDimTextVerJust.DIMTEXT_ABOVE;
        public vdColor TextColor = new vdColor(), ExtLineColor = new vdColor(), DimLineColor = new vdColor();
        public bool ExtLineVisible = true, LineIsInvisible, DimTol;
        public VdConstAunits DimAunit;
        public VdConstLunits DimLunit = VdConstLunits.lu_Decimal;
    }

    [Serializable]
    public class vdBlock : vdNamedPrimary
    {
        public gPoint Origin = new gPoint();
        public vdEntities Entities = new vdEntities();
    }

    [Serializable]
    public class vdLayout : vdNamedPrimary
    {
        public vdEntities Entities = new vdEntities();
        /// <summary>The stand-in has one coordinate system: choosing another changes nothing.</summary>
        public void UCS(string type) { }
    }

    /// <summary>One line family of a hatch pattern: angle, origin, offset and dash lengths.</summary>
    [Serializable]
    public class vdHatchPatternLine
    {
        public double Angle, OriginX, OriginY, OffsetX, OffsetY;
        public double[] Dashes;
    }

    [Serializable]
    public class vdHatchPattern : vdNamedPrimary
    {
        public vdArray<vdHatchPatternLine> PatternLines = new vdArray<vdHatchPatternLine>();
    }

    [Serializable]
    public class vdImageDef : vdNamedPrimary
    {
        public string FileName;
    }

    [Serializable]
    public class vdGroup : vdNamedPrimary
    {
        private readonly vdArray<vdFigure> mItems = new vdArray<vdFigure>();
        public string Description = "";
        public bool Selectable = true;
        public int Count { get { return mItems.Count; } }
        public vdFigure this[int index] { get { return mItems[index]; } }
        public bool AddItem(vdFigure fig) { if (fig == null || mItems.Contains(fig)) return false; mItems.Add(fig); return true; }
    }
}

namespace MiviTro.Professional.vdCollections
{
    using MiviTro.Professional.vdObjects;

    /// <summary>Table entries kept in insertion order and found by name, case-insensitively.</summary>
    [Serializable]
    public class vdTable<T> : vdArray<T> where T : vdNamedPrimary
    {
        public T FindName(string name)
        {
            return Find(x => !x.Deleted && string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
        }
        public bool RemoveItem(T item) { if (item == null || !Remove(item)) return false; item.Deleted = true; return true; }
    }

    [Serializable]
    public class vdGroups : vdTable<vdGroup>
    {
        public vdGroup Add(string name)
        {
            if (string.IsNullOrEmpty(name) || FindName(name) != null) return null;
            vdGroup g = new vdGroup { Name = name };
            base.Add(g);
            return g;
        }
    }

    public interface IvdEntities
    {
        bool AddItem(vdFigure fig);
    }

    /// <summary>Figures of the model, a layout or a block; adding one gives it a handle in the owning document.</summary>
    [Serializable]
    public class vdEntities : vdArray<vdFigure>, IvdEntities
    {
        public vdDocument Owner;
        public bool AddItem(vdFigure fig)
        {
            if (fig == null || Contains(fig)) return false;
            if (Owner != null) Owner.Register(fig);
            fig.Deleted = false;
            Add(fig);
            return true;
        }
        public bool RemoveItem(vdFigure fig) { if (fig == null || !Remove(fig)) return false; fig.Deleted = true; return true; }
    }
}
