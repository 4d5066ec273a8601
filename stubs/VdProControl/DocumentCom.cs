// Stand-in for the drawing engine's interop document and tables: a VDrawI5 view of the managed engine document
// (MiviTro), with named selections and the view settings; figures are shown through FigureCom.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using MiviTro.Geometry;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using M = MiviTro.Professional.vdFigures;
using MC = MiviTro.Professional.Constants;

namespace VdProControl
{
    internal class DocumentCom : VDrawI5.vdDocument
    {
        public readonly vdDocument M = new vdDocument();
        public readonly VdProControl Ctrl;
        private readonly Dictionary<object, object> mWrappers = new Dictionary<object, object>(new RefEq());
        private readonly SelectionsCom mSelections;
        private double mSnapX = 0.5, mSnapY = 0.5, mGridX = 10, mGridY = 10;
        public vdColor BkColor = new vdColor { RGB = 0 };
        public gPoint ViewCenter = new gPoint();

        public DocumentCom(VdProControl ctrl) { Ctrl = ctrl; mSelections = new SelectionsCom(this); Printer = new PrinterCom(); }

        private class RefEq : IEqualityComparer<object>
        {
            bool IEqualityComparer<object>.Equals(object a, object b) { return ReferenceEquals(a, b); }
            int IEqualityComparer<object>.GetHashCode(object o) { return RuntimeHelpers.GetHashCode(o); }
        }

        /// <summary>The one interop view of a managed figure.</summary>
        public FigureCom Wrap(vdFigure f) { return (FigureCom)WrapPrimary(f); }

        public object WrapPrimary(vdObject o)
        {
            if (o == null) return null;
            object w;
            if (mWrappers.TryGetValue(o, out w)) return w;
            if (o is M.vdLine) w = new LineCom(this, (M.vdLine)o);
            else if (o is M.vdPolyline) w = new PolylineCom(this, (M.vdPolyline)o);
            else if (o is M.vdArc) w = new ArcCom(this, (M.vdArc)o);
            else if (o is M.vdCircle) w = new CircleCom(this, (M.vdCircle)o);
            else if (o is M.vdEllipse) w = new EllipseCom(this, (M.vdEllipse)o);
            else if (o is M.vdRect) w = new RectCom(this, (M.vdRect)o);
            else if (o.GetType() == typeof(M.vdText)) w = new TextCom(this, (M.vdText)o);
            else if (o is M.vdDimension) w = new DimensionCom(this, (M.vdDimension)o);
            else if (o is M.vdInsert) w = new InsertCom(this, (M.vdInsert)o);
            else if (o is vdFigure) w = new FigureCom(this, (vdFigure)o);
            else if (o is vdLayer) w = new LayerCom(this, (vdLayer)o);
            else if (o is vdTextstyle) w = new TextstyleCom(this, (vdTextstyle)o);
            else if (o is vdDimstyle) w = new DimstyleCom(this, (vdDimstyle)o);
            else if (o is vdBlock) w = new BlockCom(this, (vdBlock)o);
            else if (o is vdLayout) w = new LayoutCom(this, (vdLayout)o);
            else if (o is vdHatchPattern) w = new HatchPatternCom(this, (vdHatchPattern)o);
            else w = new PrimaryCom(this, (vdPrimary)o);
            mWrappers[o] = w;
            return w;
        }

        /// <summary>Repaints the control after the drawing changed.</summary>
        public void Changed() { if (Ctrl != null) Ctrl.Invalidate(); }

        /// <summary>After the whole document was replaced: old views and selections no longer apply.</summary>
        public void Reloaded() { mWrappers.Clear(); mSelections.FreeAll(); mSelections.Clear(); Changed(); }

        public dynamic WrapperObject { get { return M; } }
        public string FileName { get { return M.FileName; } }
        public bool Save() { return M.FileName.Length > 0 && M.SaveAs(M.FileName); }
        /// <summary>Every version is written in this stand-in's own file format.</summary>
        public bool SaveAs(string fileName, VDrawI5.VdConstFileVer version) { return M.SaveAs(fileName); }
        public int SaveToCompressMemory(out object buffer) { byte[] b = M.SaveToMemory(); buffer = b; return b.Length; }
        public bool CreateFromCompressMemory(byte[] buffer, int size)
        {
            if (buffer == null || size < 1 || size > buffer.Length) return false;
            byte[] data = new byte[size];
            Array.Copy(buffer, data, size);
            if (!M.LoadFromMemory(data)) return false;
            Reloaded();
            return true;
        }
        public void Purge(string className) { M.Purge(); }
        public void GarbageCollector() { M.Purge(); }
        public void ClearUndoMem() { }
        public VDrawI5.vdPrinter Printer { get; private set; }
        public VDrawI5.vdModel Model { get { return new ModelCom(this); } }
        // One object per collection: each keeps the place of its Start/Next walk.
        public VDrawI5.vdEntities Entities { get { return mEntities ?? (mEntities = new EntitiesCom(this, () => M.Entities)); } }
        public VDrawI5.vdLayers Layers { get { return mLayers ?? (mLayers = new LayersCom(this)); } }
        public dynamic TextStyles { get { return mTextStyles ?? (mTextStyles = new TextstylesCom(this)); } }
        public VDrawI5.vdDimstyles DimStyles { get { return mDimStyles ?? (mDimStyles = new DimstylesCom(this)); } }
        public VDrawI5.vdBlocks Blocks { get { return mBlocks ?? (mBlocks = new BlocksCom(this)); } }
        public VDrawI5.vdLayouts LayOuts { get { return mLayouts ?? (mLayouts = new LayoutsCom(this)); } }
        public VDrawI5.vdSelections Selections { get { return mSelections; } }
        public VDrawI5.vdHatchPatterns HatchPatterns { get { return mPatterns ?? (mPatterns = new HatchPatternsCom(this)); } }
        public VDrawI5.vdImages Images { get { return mImages ?? (mImages = new ImagesCom(this)); } }
        private EntitiesCom mEntities;
        private LayersCom mLayers;
        private TextstylesCom mTextStyles;
        private DimstylesCom mDimStyles;
        private BlocksCom mBlocks;
        private LayoutsCom mLayouts;
        private HatchPatternsCom mPatterns;
        private ImagesCom mImages;
        public string ActiveLayer
        {
            get { return M.ActiveLayer == null ? "" : M.ActiveLayer.Name; }
            set { vdLayer l = M.Layers.FindName(value); if (l != null) M.ActiveLayer = l; }
        }
        public string ActiveTextStyle
        {
            get { return M.ActiveTextStyle == null ? "" : M.ActiveTextStyle.Name; }
            set { vdTextstyle s = M.TextStyles.FindName(value); if (s != null) M.ActiveTextStyle = s; }
        }
        public string ActiveDimStyle
        {
            get { return M.ActiveDimStyle == null ? "" : M.ActiveDimStyle.Name; }
            set { vdDimstyle s = M.DimStyles.FindName(value); if (s != null) M.ActiveDimStyle = s; }
        }
        public vdColor ActiveColorM = new vdColor();
        public VDrawI5.vdColor ActiveColor { get { return new ColorCom(() => ActiveColorM); } }
        public VDrawI5.vdLayout ActiveLayOut
        {
            get { return (VDrawI5.vdLayout)WrapPrimary(M.ActiveLayOut); }
            set { LayoutCom l = value as LayoutCom; if (l != null) M.ActiveLayOut = (vdLayout)l.M; }
        }
        public object Limits { get; set; } = new double[] { 0, 0, 12, 9 };
        public double ViewSize { get; set; } = 10;
        public VDrawI5.VdConstDrawMode View3DMode { get; set; }
        public VDrawI5.VdConstLunits Lunits { get; set; } = VDrawI5.VdConstLunits.lu_Decimal;
        public VDrawI5.VdConstAunits Aunits { get; set; }
        public short Luprec { get; set; } = 4;
        public short Auprec { get; set; }
        public void SetSnapSpace(double dx, double dy) { mSnapX = dx; mSnapY = dy; }
        public void GetSnapSpace(ref double dx, ref double dy) { dx = mSnapX; dy = mSnapY; }
        public void SetGridSpace(double dx, double dy) { mGridX = dx; mGridY = dy; }
        public void GetGridSpace(ref double dx, ref double dy) { dx = mGridX; dy = mGridY; }
        public VDrawI5.VdConstLWDisplay LineWeightDisplay { get; set; }
        public string SupportPath { get; set; } = "";
        public int OsnapMode { get; set; }
        public bool SnapMode { get; set; }
        public bool GridMode { get; set; }
        public bool OrthoMode { get; set; }
        public bool PolarTrack { get; set; }
        public double PolarTrackAngle { get; set; }
        public double OriginX { get; set; }
        public double OriginY { get; set; }
        public bool MirrorText { get; set; }
        public double Angbase { get; set; }
        public VDrawI5.VdConstAngDir Angdir { get; set; }

        public VDrawI5.vdPrimary GetFromHandle(string handle) { return WrapPrimary(M.FindFromHandle(handle)) as VDrawI5.vdPrimary; }

        /// <summary>Visible model figures whose outline passes within the pick box of the point, nearest first.</summary>
        public IEnumerable<vdFigure> Picked(gPoint p)
        {
            double tol = Ctrl == null ? 1e-6 : Ctrl.PickSize * Ctrl.PixelSizeValue;
            return M.Entities.Where(f => IsShown(f) && Geometry2D.Distance(f, p) <= tol).OrderBy(f => Geometry2D.Distance(f, p));
        }
        public static bool IsShown(vdFigure f)
        {
            return !f.Deleted && f.Visible && f.HighLight != MC.VdConstHighLight.VdHightLightInvisible && (f.Layer == null || !f.Layer.Frozen);
        }
        public VDrawI5.vdFigure GetEntityFromPOINT(object point) { return Wrap(Picked(Pt.From(point)).FirstOrDefault()); }
        public bool GetGripFromPOINT(object point, out VDrawI5.vdFigure figure, out short gripIndex)
        {
            gPoint p = Pt.From(point);
            double tol = Ctrl == null ? 1e-6 : Ctrl.PickSize * Ctrl.PixelSizeValue;
            foreach (vdFigure f in M.Entities.Where(x => IsShown(x) && x.ShowGrips))
            {
                List<gPoint> grips = f.GripPoints();
                for (short i = 0; i < grips.Count; i++)
                    if (Math.Abs(grips[i].x - p.x) <= tol && Math.Abs(grips[i].y - p.y) <= tol) { figure = Wrap(f); gripIndex = i; return true; }
            }
            figure = null;
            gripIndex = -1;
            return false;
        }
        public void GetMouseOverEntity(object point, ref VDrawI5.vdFigure figure, ref VDrawI5.vdFigure subFigure, ref VDrawI5.vdmatrix matrix) { figure = GetEntityFromPOINT(point); }
        public double[] GetBoundExtends() { return Extents(M.Entities.Where(IsShown)).ToArray(); }
        public static Box Extents(IEnumerable<vdFigure> figs) { Box b = new Box(); foreach (vdFigure f in figs) b.AddBox(f.BoundingBox); return b; }
    }

    internal class ModelCom : VDrawI5.vdModel
    {
        private readonly DocumentCom mDoc;
        public ModelCom(DocumentCom doc) { mDoc = doc; }
        public VDrawI5.vdColor BkColorEx { get { return new ColorCom(() => mDoc.BkColor); } }
    }

    /// <summary>Start/Next/Last/Previous walk and name lookup over one of the document's tables.</summary>
    internal abstract class TableCom<T> : IEnumerable where T : vdNamedPrimary
    {
        protected readonly DocumentCom Doc;
        private int mCursor;
        protected TableCom(DocumentCom doc) { Doc = doc; }
        protected abstract vdTable<T> Table { get; }
        protected object At(int i) { mCursor = i; return i >= 0 && i < Table.Count ? Doc.WrapPrimary(Table[i]) : null; }
        protected object StartItem { get { return At(0); } }
        protected object NextItem { get { return At(mCursor + 1); } }
        protected object LastItem { get { return At(Table.Count - 1); } }
        protected object PreviousItem { get { return At(mCursor - 1); } }
        public int Count { get { return Table.Count; } }
        protected object Find(string name) { return Doc.WrapPrimary(Table.FindName(name)); }
        /// <summary>Adds an entry of that name, or gives the one that exists; null for an empty name.</summary>
        protected object AddNamed(string name, Func<T> create)
        {
            if (string.IsNullOrEmpty(name)) return null;
            T t = Table.FindName(name);
            if (t == null) { t = create(); t.Name = name; Doc.M.AddTableItem(Table, t); }
            return Doc.WrapPrimary(t);
        }
        protected bool Remove(object com) { PrimaryCom p = com as PrimaryCom; return p != null && Table.RemoveItem(p.M as T); }
        public IEnumerator GetEnumerator() { return Table.Select(t => Doc.WrapPrimary(t)).ToList().GetEnumerator(); }
    }

    internal class LayerCom : PrimaryCom, VDrawI5.vdLayer
    {
        private readonly vdLayer L;
        public LayerCom(DocumentCom doc, vdLayer l) : base(doc, l) { L = l; }
        public string LayerName { get { return L.Name; } set { L.Name = value; } }
        public VDrawI5.vdColor PenColor { get { return new ColorCom(() => L.PenColor); } }
        public VDrawI5.VdConstPen PenStyle { get { return (VDrawI5.VdConstPen)L.PenStyle; } set { L.PenStyle = (MC.VdConstPen)value; } }
        public VDrawI5.VdConstLineWeight LineWeight { get { return (VDrawI5.VdConstLineWeight)L.LineWeight; } set { L.LineWeight = (MC.VdConstLineWeight)value; } }
        public bool Lock { get { return L.Lock; } set { L.Lock = value; } }
        public bool Frozen { get { return L.Frozen; } set { L.Frozen = value; Doc.Changed(); } }
    }

    internal class LayersCom : TableCom<vdLayer>, VDrawI5.vdLayers
    {
        public LayersCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdLayer> Table { get { return Doc.M.Layers; } }
        public VDrawI5.vdLayer Start { get { return (VDrawI5.vdLayer)StartItem; } }
        public VDrawI5.vdLayer Next { get { return (VDrawI5.vdLayer)NextItem; } }
        public VDrawI5.vdLayer Add(string name) { return (VDrawI5.vdLayer)AddNamed(name, () => new vdLayer()); }
        public VDrawI5.vdLayer FindName(string name) { return (VDrawI5.vdLayer)Find(name); }
        public bool RemoveItem(VDrawI5.vdLayer layer) { return Remove(layer); }
    }

    internal class TextstyleCom : PrimaryCom, VDrawI5.vdTextstyle
    {
        private readonly vdTextstyle S;
        public TextstyleCom(DocumentCom doc, vdTextstyle s) : base(doc, s) { S = s; }
        public new object WrapperObject { get { return S; } }
        public string FontFile { get { return S.FontFile; } set { S.FontFile = value; } }
        public string StyleName { get { return S.Name; } set { S.Name = value; } }
        public double Height { get { return S.Height; } set { S.Height = value; } }
        public short Extra { get { return S.Extra; } set { S.Extra = value; } }
        public string BigFontFile { get { return S.BigFontFile; } set { S.BigFontFile = value; } }
        public VDrawI5.VdConstTextstyleFlag flag { get { return (VDrawI5.VdConstTextstyleFlag)S.Flag; } set { S.Flag = (MC.VdConstTextstyleFlag)value; } }
        public double WidthFactor { get { return S.WidthFactor; } set { S.WidthFactor = value; } }
    }

    internal class TextstylesCom : TableCom<vdTextstyle>, VDrawI5.vdTextstyles
    {
        public TextstylesCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdTextstyle> Table { get { return Doc.M.TextStyles; } }
        public VDrawI5.vdTextstyle Start { get { return (VDrawI5.vdTextstyle)StartItem; } }
        public VDrawI5.vdTextstyle Next { get { return (VDrawI5.vdTextstyle)NextItem; } }
        public VDrawI5.vdTextstyle Add(string name) { return (VDrawI5.vdTextstyle)AddNamed(name, () => new vdTextstyle()); }
        public VDrawI5.vdTextstyle FindName(string name) { return (VDrawI5.vdTextstyle)Find(name); }
        public bool RemoveItem(VDrawI5.vdTextstyle style) { return Remove(style); }
    }

    internal class DimstyleCom : PrimaryCom, VDrawI5.vdDimstyle
    {
        private readonly vdDimstyle S;
        public DimstyleCom(DocumentCom doc, vdDimstyle s) : base(doc, s) { S = s; }
        public void Update() { Doc.Changed(); }
        public string StyleName { get { return S.Name; } set { S.Name = value; } }
        public double ArrowSize { get { return S.ArrowSize; } set { S.ArrowSize = value; } }
        public string TextStyle { get { return S.TextStyle; } set { S.TextStyle = value; } }
        public double TextHeight { get { return S.TextHeight; } set { S.TextHeight = value; } }
        public double TextDist { get { return S.TextDist; } set { S.TextDist = value; } }
        public short TextHorJust { get { return S.TextHorJust; } set { S.TextHorJust = value; } }
        public VDrawI5.VdConstDimTextVerJust TextVerJust { get { return (VDrawI5.VdConstDimTextVerJust)S.TextVerJust; } set { S.TextVerJust = (MC.VdConstDimTextVerJust)value; } }
        public VDrawI5.vdColor TextColor { get { return new ColorCom(() => S.TextColor); } }
        public VDrawI5.vdColor ExtLineColor { get { return new ColorCom(() => S.ExtLineColor); } }
        public VDrawI5.vdColor DimLineColor { get { return new ColorCom(() => S.DimLineColor); } }
        public double ExtLineDist1 { get { return S.ExtLineDist1; } set { S.ExtLineDist1 = value; } }
        public double ExtLineDist2 { get { return S.ExtLineDist2; } set { S.ExtLineDist2 = value; } }
        public bool ExtLineVisible { get { return S.ExtLineVisible; } set { S.ExtLineVisible = value; } }
        public short DecimalPrecision { get { return S.DecimalPrecision; } set { S.DecimalPrecision = value; } }
        public double LinearScaleFactor { get { return S.LinearScaleFactor; } set { S.LinearScaleFactor = value; } }
        public bool LineIsInvisible { get { return S.LineIsInvisible; } set { S.LineIsInvisible = value; } }
        public VDrawI5.VdConstAunits DimAunit { get { return (VDrawI5.VdConstAunits)S.DimAunit; } set { S.DimAunit = (MC.VdConstAunits)value; } }
        public short DimAdec { get { return S.DimAdec; } set { S.DimAdec = value; } }
        public VDrawI5.VdConstLunits DimLunit { get { return (VDrawI5.VdConstLunits)S.DimLunit; } set { S.DimLunit = (MC.VdConstLunits)value; } }
        public bool DimTol { get { return S.DimTol; } set { S.DimTol = value; } }
        public double DimTp { get { return S.DimTp; } set { S.DimTp = value; } }
        public double DimTm { get { return S.DimTm; } set { S.DimTm = value; } }
    }

    internal class DimstylesCom : TableCom<vdDimstyle>, VDrawI5.vdDimstyles
    {
        public DimstylesCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdDimstyle> Table { get { return Doc.M.DimStyles; } }
        public VDrawI5.vdDimstyle Start { get { return (VDrawI5.vdDimstyle)StartItem; } }
        public VDrawI5.vdDimstyle Last { get { return (VDrawI5.vdDimstyle)LastItem; } }
        public VDrawI5.vdDimstyle Next { get { return (VDrawI5.vdDimstyle)NextItem; } }
        public VDrawI5.vdDimstyle Previous { get { return (VDrawI5.vdDimstyle)PreviousItem; } }
        public VDrawI5.vdDimstyle Add(string name) { return (VDrawI5.vdDimstyle)AddNamed(name, () => new vdDimstyle()); }
        public VDrawI5.vdDimstyle FindName(string name) { return (VDrawI5.vdDimstyle)Find(name); }
        public bool RemoveItem(VDrawI5.vdDimstyle style) { return Remove(style); }
    }

    internal class BlockCom : PrimaryCom, VDrawI5.vdBlock
    {
        private readonly vdBlock B;
        private int mCursor;
        public BlockCom(DocumentCom doc, vdBlock b) : base(doc, b) { B = b; }
        public new object WrapperObject { get { return B; } }
        private VDrawI5.vdFigure At(int i) { mCursor = i; return i >= 0 && i < B.Entities.Count ? Doc.Wrap(B.Entities[i]) : null; }
        public VDrawI5.vdFigure Start { get { return At(0); } }
        public VDrawI5.vdFigure Next { get { return At(mCursor + 1); } }
        public VDrawI5.vdFigure this[int index] { get { return index >= 0 && index < B.Entities.Count ? Doc.Wrap(B.Entities[index]) : null; } }
        public string Name { get { return B.Name; } set { B.Name = value; } }
        public object origin { get { return Pt.To(B.Origin); } set { B.Origin = Pt.From(value); } }
        public int Count { get { return B.Entities.Count; } }
        public bool AddItem(VDrawI5.vdFigure fig) { FigureCom f = fig as FigureCom; return f != null && B.Entities.AddItem(f.F); }
        public bool RemoveItem(VDrawI5.vdFigure fig) { FigureCom f = fig as FigureCom; return f != null && B.Entities.RemoveItem(f.F); }
        public IEnumerator GetEnumerator() { return B.Entities.Select(f => Doc.Wrap(f)).ToList().GetEnumerator(); }
    }

    internal class BlocksCom : TableCom<vdBlock>, VDrawI5.vdBlocks
    {
        public BlocksCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdBlock> Table { get { return Doc.M.Blocks; } }
        public VDrawI5.vdBlock this[int index] { get { return (VDrawI5.vdBlock)(index >= 0 && index < Table.Count ? Doc.WrapPrimary(Table[index]) : null); } }
        public VDrawI5.vdBlock FindName(string name) { return (VDrawI5.vdBlock)Find(name); }
        public bool RemoveItem(VDrawI5.vdBlock block) { return Remove(block); }
        public VDrawI5.vdBlock Add(string name, object basePoint) { return (VDrawI5.vdBlock)AddNamed(name, () => new vdBlock { Origin = Pt.From(basePoint) }); }
    }

    internal class LayoutCom : PrimaryCom, VDrawI5.vdLayout
    {
        private readonly vdLayout L;
        public LayoutCom(DocumentCom doc, vdLayout l) : base(doc, l) { L = l; }
        public string Name { get { return L.Name; } }
        private EntitiesCom mEntities;
        public VDrawI5.vdEntities Entities { get { return mEntities ?? (mEntities = new EntitiesCom(Doc, () => L.Entities)); } }
        /// <summary>The stand-in has one coordinate system, so points keep their values.</summary>
        public void TransPoint(ref object point, int from, int to) { }
    }

    internal class LayoutsCom : TableCom<vdLayout>, VDrawI5.vdLayouts
    {
        public LayoutsCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdLayout> Table { get { return Doc.M.LayOuts; } }
        public VDrawI5.vdLayout Start { get { return (VDrawI5.vdLayout)StartItem; } }
        public VDrawI5.vdLayout Next { get { return (VDrawI5.vdLayout)NextItem; } }
        public VDrawI5.vdLayout Add(string name) { return (VDrawI5.vdLayout)AddNamed(name, () => new vdLayout()); }
        public VDrawI5.vdLayout FindName(string name) { return (VDrawI5.vdLayout)Find(name); }
        public bool RemoveItem(VDrawI5.vdLayout layout) { return Remove(layout); }
    }

    internal class HatchPatternCom : PrimaryCom, VDrawI5.vdHatchPattern
    {
        private readonly vdHatchPattern P;
        public HatchPatternCom(DocumentCom doc, vdHatchPattern p) : base(doc, p) { P = p; }
        public void RemoveAllLines() { P.PatternLines.Clear(); }
        public void AddLineDefinition(double angle, double originX, double originY, double offsetX, double offsetY, double[] dashes)
        {
            P.PatternLines.Add(new vdHatchPatternLine { Angle = angle, OriginX = originX, OriginY = originY, OffsetX = offsetX, OffsetY = offsetY, Dashes = dashes });
        }
    }

    internal class HatchPatternsCom : TableCom<vdHatchPattern>, VDrawI5.vdHatchPatterns
    {
        public HatchPatternsCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdHatchPattern> Table { get { return Doc.M.HatchPatterns; } }
        public VDrawI5.vdHatchPattern Add(string name) { return (VDrawI5.vdHatchPattern)AddNamed(name, () => new vdHatchPattern()); }
        public VDrawI5.vdHatchPattern FindName(string name) { return (VDrawI5.vdHatchPattern)Find(name); }
    }

    internal class ImagesCom : TableCom<vdImageDef>, VDrawI5.vdImages
    {
        public ImagesCom(DocumentCom doc) : base(doc) { }
        protected override vdTable<vdImageDef> Table { get { return Doc.M.Images; } }
        public VDrawI5.vdImageDef FindName(string name) { return Find(name) as VDrawI5.vdImageDef; }
    }

    internal class EntitiesCom : VDrawI5.vdEntities
    {
        private readonly DocumentCom Doc;
        private readonly Func<vdEntities> mList;
        private int mCursor;
        public EntitiesCom(DocumentCom doc, Func<vdEntities> list) { Doc = doc; mList = list; }
        private vdEntities E { get { return mList(); } }
        private VDrawI5.vdFigure At(int i) { mCursor = i; return i >= 0 && i < E.Count ? Doc.Wrap(E[i]) : null; }
        public dynamic WrapperObject { get { return E; } }
        public VDrawI5.vdFigure Start { get { return At(0); } }
        public VDrawI5.vdFigure Next { get { return At(mCursor + 1); } }
        public VDrawI5.vdFigure Last { get { return At(E.Count - 1); } }
        public VDrawI5.vdFigure Previous { get { return At(mCursor - 1); } }
        private static vdFigure F(VDrawI5.vdFigure fig) { FigureCom f = fig as FigureCom; return f == null ? null : f.F; }
        public bool AddItem(VDrawI5.vdFigure fig) { bool ok = E.AddItem(F(fig)); Doc.Changed(); return ok; }
        public bool RemoveItem(VDrawI5.vdFigure fig) { bool ok = E.RemoveItem(F(fig)); Doc.Changed(); return ok; }
        public void EraseAll() { foreach (vdFigure f in E) f.Deleted = true; E.Clear(); Doc.Changed(); }
        public bool MoveAfter(VDrawI5.vdFigure fig, VDrawI5.vdFigure after) { return Reorder(F(fig), F(after), 1); }
        public bool MoveBefore(VDrawI5.vdFigure fig, VDrawI5.vdFigure before) { return Reorder(F(fig), F(before), 0); }
        private bool Reorder(vdFigure f, vdFigure other, int offset)
        {
            if (f == null || other == null || !E.Contains(f) || !E.Contains(other)) return false;
            E.Remove(f);
            E.Insert(E.IndexOf(other) + offset, f);
            Doc.Changed();
            return true;
        }
        private T Add<T>(T f) where T : vdFigure { E.AddItem(f); Doc.Changed(); return f; }
        public VDrawI5.vdLine AddLine(object p1, object p2) { return (VDrawI5.vdLine)Doc.Wrap(Add(new M.vdLine { StartPoint = Pt.From(p1), EndPoint = Pt.From(p2) })); }
        public VDrawI5.vdArc AddArc(object c, double r, double a0, double a1) { return (VDrawI5.vdArc)Doc.Wrap(Add(new M.vdArc { Center = Pt.From(c), Radius = r, StartAngle = a0, EndAngle = a1 })); }
        public VDrawI5.vdCircle AddCircle(object c, double r) { return (VDrawI5.vdCircle)Doc.Wrap(Add(new M.vdCircle { Center = Pt.From(c), Radius = r })); }
        public VDrawI5.vdRect AddRect(object p, double w, double h) { return (VDrawI5.vdRect)Doc.Wrap(Add(new M.vdRect { InsertionPoint = Pt.From(p), Width = w, Height = h })); }
        public VDrawI5.vdEllipse AddEllipse(object c, double major, double minor) { return (VDrawI5.vdEllipse)Doc.Wrap(Add(new M.vdEllipse { Center = Pt.From(c), MajorLength = major, MinorLength = minor })); }
        public VDrawI5.vdPolyline AddPolyLine(object points)
        {
            M.vdPolyline p = new M.vdPolyline();
            foreach (gPoint v in Pt.FromList(points)) { p.VertexList.Add(v); p.Bulges.Add(0); }
            return (VDrawI5.vdPolyline)Doc.Wrap(Add(p));
        }
        public VDrawI5.vdText AddText(string text, object p, double h) { return (VDrawI5.vdText)Doc.Wrap(Add(new M.vdText { TextString = text, InsertionPoint = Pt.From(p), Height = h })); }
        private VDrawI5.vdDimension Dim(MC.VdConstDimType t, object p1, object p2, object p4, object line, double rot)
        {
            M.vdDimension d = new M.vdDimension { DimType = t, DefPoint1 = Pt.From(p1), DefPoint2 = Pt.From(p2), Rotation = rot };
            if (p4 != null) d.DefPoint4 = Pt.From(p4);
            d.LinePosition = line == null ? new gPoint(d.DefPoint2) : Pt.From(line);
            return (VDrawI5.vdDimension)Doc.Wrap(Add(d));
        }
        public VDrawI5.vdDimension AddDimAligned(object p1, object p2, object line) { return Dim(MC.VdConstDimType.dim_Aligned, p1, p2, null, line, 0); }
        public VDrawI5.vdDimension AddDimAngular(object c, object p1, object p2, object line) { return Dim(MC.VdConstDimType.dim_Angular, c, p1, p2, line, 0); }
        public VDrawI5.vdDimension AddDimDiameter(object p1, object p2) { return Dim(MC.VdConstDimType.dim_Diameter, p1, p2, null, null, 0); }
        public VDrawI5.vdDimension AddDimRadial(object c, object p) { return Dim(MC.VdConstDimType.dim_Radial, c, p, null, null, 0); }
        public VDrawI5.vdDimension AddDimRotated(object p1, object p2, object line, double rot) { return Dim(MC.VdConstDimType.dim_Rotated, p1, p2, null, line, rot); }
        public VDrawI5.vdInsert InsertBlock(object p, string blockName, double sx, double sy, double rot)
        {
            vdBlock b = Doc.M.Blocks.FindName(blockName);
            if (b == null) return null;
            return (VDrawI5.vdInsert)Doc.Wrap(Add(new M.vdInsert { Block = b, InsertionPoint = Pt.From(p), Xscale = sx, Yscale = sy, Rotation = rot }));
        }
        public IEnumerator GetEnumerator() { return E.Select(f => Doc.Wrap(f)).ToList().GetEnumerator(); }
    }

    internal class FilterCom : VDrawI5.vdFilterObject
    {
        public string[] Types, Layers;
        public bool Takes(vdFigure f)
        {
            return (Types == null || Types.Any(t => string.Equals(t, f.TypeName, StringComparison.OrdinalIgnoreCase)))
                && (Layers == null || (f.Layer != null && Layers.Any(l => string.Equals(l, f.Layer.Name, StringComparison.OrdinalIgnoreCase))));
        }
    }

    internal class SelectionCom : VDrawI5.vdSelection
    {
        private readonly DocumentCom Doc;
        public readonly List<vdFigure> Items = new List<vdFigure>();
        private int mCursor;
        public SelectionCom(DocumentCom doc, string name) { Doc = doc; Name = name; }
        public string Name { get; set; }
        private VDrawI5.vdFigure At(int i) { mCursor = i; return i >= 0 && i < Items.Count ? Doc.Wrap(Items[i]) : null; }
        public VDrawI5.vdFigure Start { get { return At(0); } }
        public VDrawI5.vdFigure Next { get { return At(mCursor + 1); } }
        public bool AddItem(VDrawI5.vdFigure fig)
        {
            FigureCom f = fig as FigureCom;
            if (f == null || Items.Contains(f.F)) return false;
            Items.Add(f.F);
            return true;
        }
        public bool RemoveItem(VDrawI5.vdFigure fig) { FigureCom f = fig as FigureCom; return f != null && Items.Remove(f.F); }
        public void RemoveAll() { Items.Clear(); }
        /// <summary>
        /// Adds the shown model figures: "W" those inside the window of the two corners, "C" those inside or
        /// crossing it, "ALL" every one. Other modes ask the user, which this stand-in cannot do.
        /// </summary>
        public void Select(object mode, object firstCorner, object otherCorner)
        {
            string m = (mode as string ?? "").ToUpperInvariant();
            gPoint a = gPoint.FromArray(firstCorner), b = gPoint.FromArray(otherCorner);
            foreach (vdFigure f in Doc.M.Entities.Where(DocumentCom.IsShown))
            {
                bool take = m == "ALL" || m == "A";
                if ((m == "W" || m == "C") && a != null && b != null)
                {
                    double x0 = Math.Min(a.x, b.x), x1 = Math.Max(a.x, b.x), y0 = Math.Min(a.y, b.y), y1 = Math.Max(a.y, b.y);
                    Func<gPoint, bool> inside = p => p.x >= x0 && p.x <= x1 && p.y >= y0 && p.y <= y1;
                    List<gPoint> outline = f.Outline();
                    take = m == "W" ? outline.All(inside) : outline.Any(inside) || CrossesWindow(f, x0, y0, x1, y1);
                }
                if (take && !Items.Contains(f)) Items.Add(f);
            }
        }
        private static bool CrossesWindow(vdFigure f, double x0, double y0, double x1, double y1)
        {
            M.vdPolyline border = new M.vdPolyline();
            foreach (gPoint p in new[] { new gPoint(x0, y0, 0), new gPoint(x1, y0, 0), new gPoint(x1, y1, 0), new gPoint(x0, y1, 0), new gPoint(x0, y0, 0) }) border.VertexList.Add(p);
            return Geometry2D.Intersections(f, border, 0).Count > 0;
        }
        public object GetBoundExtends() { return DocumentCom.Extents(Items.Where(f => !f.Deleted)).ToArray(); }
        public IEnumerator GetEnumerator() { return Items.Select(f => Doc.Wrap(f)).ToList().GetEnumerator(); }
    }

    internal class SelectionsCom : List<SelectionCom>, VDrawI5.vdSelections
    {
        private readonly DocumentCom Doc;
        public SelectionsCom(DocumentCom doc) { Doc = doc; }
        public new VDrawI5.vdSelection this[int index] { get { return index >= 0 && index < base.Count ? base[index] : null; } }
        /// <summary>The selection of that name, made when there is none.</summary>
        public VDrawI5.vdSelection Add(string name)
        {
            SelectionCom s = (SelectionCom)FindName(name);
            if (s == null) base.Add(s = new SelectionCom(Doc, name));
            return s;
        }
        public VDrawI5.vdSelection FindName(string name) { return Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); }
        public bool RemoveItem(VDrawI5.vdSelection sel) { return Remove(sel as SelectionCom); }
        public void FreeAll() { foreach (SelectionCom s in this) s.RemoveAll(); }
        public VDrawI5.vdSelection FilterSelect(string name, VDrawI5.vdFilterObject filter)
        {
            SelectionCom s = (SelectionCom)Add(name);
            FilterCom f = filter as FilterCom ?? new FilterCom();
            s.RemoveAll();
            s.Items.AddRange(Doc.M.Entities.Where(x => !x.Deleted && f.Takes(x)));
            return s;
        }
        public VDrawI5.vdFilterObject CreateFilter(object types, object layers) { return new FilterCom { Types = types as string[], Layers = layers as string[] }; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The printer settings; the stand-in does not print.</summary>
    internal class PrinterCom : VDrawI5.vdPrinter
    {
        public string PrinterName { get; set; } = "";
        public int Resolution { get; set; } = 300;
        public int ActivePaperHeight { get; set; } = 1169;
        public int ActivePaperWidth { get; set; } = 827;
        public void PrintExtends() { }
        public void PrintScaleToFit() { }
        public void PrintOut() { }
        public void Preview() { }
    }
}
