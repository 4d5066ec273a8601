// Stand-in for the drawing engine's interop objects: each wraps one managed engine object (MiviTro) of the
// document and shows it through the VDrawI5 interfaces; points cross as double[3] arrays, point lists as double[n,3].
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using MiviTro.Geometry;
using MiviTro.Professional.vdPrimaries;
using M = MiviTro.Professional.vdFigures;
using MC = MiviTro.Professional.Constants;

namespace VdProControl
{
    internal static class Pt
    {
        public static gPoint From(object o) { return gPoint.FromArray(o) ?? new gPoint(); }
        public static double[] To(gPoint p) { return p == null ? null : p.ToArray(); }
        public static double[,] List(IList<gPoint> pts)
        {
            double[,] a = new double[pts.Count, 3];
            for (int i = 0; i < pts.Count; i++) { a[i, 0] = pts[i].x; a[i, 1] = pts[i].y; a[i, 2] = pts[i].z; }
            return a;
        }
        public static List<gPoint> FromList(object o)
        {
            List<gPoint> pts = new List<gPoint>();
            double[,] a = o as double[,];
            if (a != null) for (int i = 0; i < a.GetLength(0); i++) pts.Add(new gPoint(a[i, 0], a[i, 1], a.GetLength(1) > 2 ? a[i, 2] : 0));
            return pts;
        }
    }

    internal class PrimaryCom : VDrawI5.vdPrimary
    {
        public readonly DocumentCom Doc;
        public readonly vdPrimary M;
        public PrimaryCom(DocumentCom doc, vdPrimary m) { Doc = doc; M = m; }
        public string Handle { get { return M.Handle == null ? "" : M.Handle.ToStringValue(); } }
        public bool Deleted { get { return M.Deleted; } set { M.Deleted = value; } }
        public dynamic WrapperObject { get { return M; } }
    }

    internal class ColorCom : VDrawI5.vdColor
    {
        private readonly Func<MiviTro.Professional.vdObjects.vdColor> mGet;
        public ColorCom(Func<MiviTro.Professional.vdObjects.vdColor> get) { mGet = get; }
        public object WrapperObject { get { return mGet(); } }
        public short ColorIndex { get { return mGet().ColorIndex; } set { mGet().ColorIndex = value; } }
        public int RGB { get { return mGet().RGB; } set { mGet().RGB = value; } }
        public bool ByBlock { get { return mGet().ByBlock; } set { mGet().ByBlock = value; } }
        public bool ByLayer { get { return mGet().ByLayer; } set { mGet().ByLayer = value; } }
    }

    internal class XPropertyCom : VDrawI5.vdXProperty
    {
        public readonly vdXProperty M;
        public XPropertyCom(vdXProperty m) { M = m; }
        public string Name { get { return M.Name; } set { M.Name = value; } }
        public object Value { get { return M.Value; } set { M.Value = value; } }
        public VDrawI5.VdConstXPropType Type { get { return (VDrawI5.VdConstXPropType)M.Type; } set { M.Type = (int)value; } }
    }

    internal class XPropertiesCom : VDrawI5.vdXProperties
    {
        private readonly vdFigure mFig;
        private int mCursor;
        public XPropertiesCom(vdFigure fig) { mFig = fig; }
        private VDrawI5.vdXProperty At(int i) { mCursor = i; return i < mFig.XProperties.Count ? new XPropertyCom(mFig.XProperties[i]) : null; }
        public VDrawI5.vdXProperty Start { get { return At(0); } }
        public VDrawI5.vdXProperty Next { get { return At(mCursor + 1); } }
        public bool RemoveItem(VDrawI5.vdXProperty item) { XPropertyCom x = item as XPropertyCom; return x != null && mFig.XProperties.Remove(x.M); }
        public void EraseAll() { mFig.XProperties.Clear(); }
        public VDrawI5.vdXProperty AddXProperty(string name, VDrawI5.VdConstXPropType type, object value)
        {
            vdXProperty x = new vdXProperty { Name = name, Type = (int)type, Value = value };
            mFig.XProperties.Add(x);
            return new XPropertyCom(x);
        }
        public VDrawI5.vdXProperty FindName(string name)
        {
            vdXProperty x = mFig.XProperties.Find(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
            return x == null ? null : new XPropertyCom(x);
        }
        public IEnumerator GetEnumerator() { return mFig.XProperties.Select(x => new XPropertyCom(x)).GetEnumerator(); }
    }

    internal class FigureCom : PrimaryCom, VDrawI5.vdFigure
    {
        public readonly vdFigure F;
        public FigureCom(DocumentCom doc, vdFigure f) : base(doc, f) { F = f; }
        public string Type { get { return F.TypeName; } }
        public string LayerName
        {
            get { return F.Layer == null ? "" : F.Layer.Name; }
            set { vdLayer l = Doc.M.Layers.FindName(value); if (l != null) F.Layer = l; }
        }
        public VDrawI5.vdColor PenColor { get { return new ColorCom(() => F.PenColor); } }
        public VDrawI5.VdConstPen PenStyle { get { return (VDrawI5.VdConstPen)F.PenStyle; } set { F.PenStyle = (MC.VdConstPen)value; } }
        public VDrawI5.VdConstLineWeight LineWeight { get { return (VDrawI5.VdConstLineWeight)F.LineWeight; } set { F.LineWeight = (MC.VdConstLineWeight)value; } }
        public double LineTypeScale { get { return F.LineTypeScale; } set { F.LineTypeScale = value; } }
        public double PenWidth { get { return F.PenWidth; } set { F.PenWidth = value; } }
        public string ToolTip { get { return F.ToolTip; } set { F.ToolTip = value; } }
        public string Label { get { return F.Label; } set { F.Label = value; } }
        public VDrawI5.VdConstHighLight HighLight { get { return (VDrawI5.VdConstHighLight)F.HighLight; } set { F.HighLight = (MC.VdConstHighLight)value; } }
        public bool Visible { get { return F.Visible; } set { F.Visible = value; } }
        public bool ShowGrips { get { return F.ShowGrips; } set { F.ShowGrips = value; } }
        public object ExtrusionVector
        {
            get { return new[] { F.ExtrusionVector.x, F.ExtrusionVector.y, F.ExtrusionVector.z }; }
            set { gPoint p = gPoint.FromArray(value); if (p != null) F.ExtrusionVector = new Vector(p.x, p.y, p.z); }
        }
        private XPropertiesCom mXProperties;
        public VDrawI5.vdXProperties XProperties { get { return mXProperties ?? (mXProperties = new XPropertiesCom(F)); } }
        public object Grips { get { return Pt.List(F.GripPoints()); } }
        public void Invalidate() { Doc.Changed(); }
        public void Update() { Doc.Changed(); }
        public object Copy() { return Doc.Wrap(F.Clone()); }
        public VDrawI5.vdFigure[] Explode(bool keepEntity)
        {
            List<vdFigure> parts = F.Explode();
            if (parts == null) return null;
            foreach (vdFigure p in parts) Doc.M.Entities.AddItem(p);
            if (!keepEntity) Doc.M.Entities.RemoveItem(F);
            Doc.Changed();
            return parts.Select(p => Doc.Wrap(p)).ToArray();
        }
        public double[] GetBoundingBox() { return F.BoundingBox.ToArray(); }
        public void Move(object from, object to)
        {
            gPoint a = Pt.From(from), b = Pt.From(to);
            F.Transform(Matrix.Translation(b.x - a.x, b.y - a.y, b.z - a.z));
            Doc.Changed();
        }
        public void Rotate(object basePoint, double rad) { F.Transform(Matrix.RotateScale(Pt.From(basePoint), rad, 1)); Doc.Changed(); }
        public void Scale(object basePoint, double factor) { F.Transform(Matrix.RotateScale(Pt.From(basePoint), 0, factor)); Doc.Changed(); }
        public object IntersectWith(VDrawI5.vdFigure other, VDrawI5.VdConstInters option)
        {
            FigureCom o = other as FigureCom;
            return o == null ? null : Pt.List(Geometry2D.Intersections(F, o.F, (int)option));
        }
        public void MoveGripPointsAt(int[] indexes, double dx, double dy, double dz)
        {
            foreach (int i in indexes) F.MoveGripPoint(i, new Vector(dx, dy, dz));
            Doc.Changed();
        }
    }

    internal class LineCom : FigureCom, VDrawI5.vdLine
    {
        private readonly M.vdLine L;
        public LineCom(DocumentCom doc, M.vdLine l) : base(doc, l) { L = l; }
        public object StartPoint { get { return Pt.To(L.StartPoint); } set { L.StartPoint = Pt.From(value); } }
        public object EndPoint { get { return Pt.To(L.EndPoint); } set { L.EndPoint = Pt.From(value); } }
    }

    internal class PolylineCom : FigureCom, VDrawI5.vdPolyline
    {
        private readonly M.vdPolyline P;
        public PolylineCom(DocumentCom doc, M.vdPolyline p) : base(doc, p) { P = p; }
        public int GetNumVerticies() { return P.VertexList.Count; }
        public object GetVertexAt(int i) { return i >= 0 && i < P.VertexList.Count ? Pt.To(P.VertexList[i]) : null; }
        public void RemoveVertex(int i)
        {
            if (i < 0 || i >= P.VertexList.Count) return;
            P.VertexList.RemoveAt(i);
            if (i < P.Bulges.Count) P.Bulges.RemoveAt(i);
        }
        public void AppendVertex(object points) { foreach (gPoint p in Pt.FromList(points)) { P.VertexList.Add(p); P.Bulges.Add(0); } }
        public double GetBulge(int i) { return P.GetBulge(i); }
        public void SetBulge(int i, double b) { P.SetBulge(i, b); }
        public VDrawI5.VdConstSplineFlag SPlineFlag { get { return (VDrawI5.VdConstSplineFlag)P.SPlineFlag; } set { P.SPlineFlag = (MC.VdConstSplineFlag)value; } }
        public VDrawI5.VdConstPlineFlag flag { get { return P.Closed ? VDrawI5.VdConstPlineFlag.PlFlagCLOSE : VDrawI5.VdConstPlineFlag.PlFlagOPEN; } set { P.Closed = value == VDrawI5.VdConstPlineFlag.PlFlagCLOSE; } }
        public VDrawI5.VdConstFill FillMode { get { return Hatch.Get(P); } set { Hatch.Set(P, value); } }
        /// <summary>Joining figures is the engine's geometry, not the stand-in's: nothing is joined.</summary>
        public bool Union(VDrawI5.vdFigure other) { return false; }
    }

    /// <summary>The fill mode the interop figures show is the mode of the managed figure's hatch properties.</summary>
    internal static class Hatch
    {
        public static VDrawI5.VdConstFill Get(M.vdCurve c) { return c.HatchProperties == null ? VDrawI5.VdConstFill.VdFillModeNone : (VDrawI5.VdConstFill)c.HatchProperties.FillMode; }
        public static void Set(M.vdCurve c, VDrawI5.VdConstFill mode)
        {
            if (c.HatchProperties == null && mode == VDrawI5.VdConstFill.VdFillModeNone) return;
            if (c.HatchProperties == null) c.HatchProperties = new MiviTro.Professional.vdObjects.vdHatchProperties();
            c.HatchProperties.FillMode = (MC.VdConstFill)mode;
        }
    }

    internal class CircleCom : FigureCom, VDrawI5.vdCircle
    {
        private readonly M.vdCircle C;
        public CircleCom(DocumentCom doc, M.vdCircle c) : base(doc, c) { C = c; }
        public object CenterPoint { get { return Pt.To(C.Center); } set { C.Center = Pt.From(value); } }
        public double Radius { get { return C.Radius; } set { C.Radius = value; } }
        public VDrawI5.VdConstFill FillMode { get { return Hatch.Get(C); } set { Hatch.Set(C, value); } }
    }

    internal class ArcCom : FigureCom, VDrawI5.vdArc
    {
        private readonly M.vdArc A;
        public ArcCom(DocumentCom doc, M.vdArc a) : base(doc, a) { A = a; }
        public object CenterPoint { get { return Pt.To(A.Center); } set { A.Center = Pt.From(value); } }
        public double Radius { get { return A.Radius; } set { A.Radius = value; } }
        public double StartAngle { get { return A.StartAngle; } set { A.StartAngle = value; } }
        public double EndAngle { get { return A.EndAngle; } set { A.EndAngle = value; } }
        public VDrawI5.VdConstFill FillMode { get { return Hatch.Get(A); } set { Hatch.Set(A, value); } }
    }

    internal class EllipseCom : FigureCom, VDrawI5.vdEllipse
    {
        private readonly M.vdEllipse E;
        public EllipseCom(DocumentCom doc, M.vdEllipse e) : base(doc, e) { E = e; }
        public object CenterPoint { get { return Pt.To(E.Center); } set { E.Center = Pt.From(value); } }
        public double MajorLength { get { return E.MajorLength; } set { E.MajorLength = value; } }
        public double MinorLength { get { return E.MinorLength; } set { E.MinorLength = value; } }
        public double MajorAngle { get { return E.MajorAngle; } set { E.MajorAngle = value; } }
        public double StartAngle { get { return E.StartAngle; } set { E.StartAngle = value; } }
        public double EndAngle { get { return E.EndAngle; } set { E.EndAngle = value; } }
        public VDrawI5.VdConstFill FillMode { get { return Hatch.Get(E); } set { Hatch.Set(E, value); } }
    }

    internal class RectCom : FigureCom, VDrawI5.vdRect
    {
        private readonly M.vdRect R;
        public RectCom(DocumentCom doc, M.vdRect r) : base(doc, r) { R = r; }
        public object InsertionPoint { get { return Pt.To(R.InsertionPoint); } set { R.InsertionPoint = Pt.From(value); } }
        public double Width { get { return R.Width; } set { R.Width = value; } }
        public double Height { get { return R.Height; } set { R.Height = value; } }
        public double Rotation { get { return R.Rotation; } set { R.Rotation = value; } }
        public VDrawI5.VdConstFill FillMode { get { return Hatch.Get(R); } set { Hatch.Set(R, value); } }
    }

    internal class TextCom : FigureCom, VDrawI5.vdText
    {
        private readonly M.vdText T;
        public TextCom(DocumentCom doc, M.vdText t) : base(doc, t) { T = t; }
        public object InsertionPoint { get { return Pt.To(T.InsertionPoint); } set { T.InsertionPoint = Pt.From(value); } }
        public double Height { get { return T.Height; } set { T.Height = value; } }
        public double Rotation { get { return T.Rotation; } set { T.Rotation = value; } }
        public string StyleName
        {
            get { return T.Style == null ? "" : T.Style.Name; }
            set { vdTextstyle s = Doc.M.TextStyles.FindName(value); if (s != null) T.Style = s; }
        }
        public string TextString { get { return T.TextString; } set { T.TextString = value; } }
        public VDrawI5.VdConstVerJust VerJustify { get { return (VDrawI5.VdConstVerJust)T.VerJustify; } set { T.VerJustify = (MC.VdConstVerJust)value; } }
        public VDrawI5.VdConstHorJust HorJustify { get { return (VDrawI5.VdConstHorJust)T.HorJustify; } set { T.HorJustify = (MC.VdConstHorJust)value; } }
        public object GetTextBox() { return T.TextBox.ToArray(); }
        public double WidthFactor { get { return T.WidthFactor; } set { T.WidthFactor = value; } }
    }

    internal class DimensionCom : FigureCom, VDrawI5.vdDimension
    {
        private readonly M.vdDimension D;
        public DimensionCom(DocumentCom doc, M.vdDimension d) : base(doc, d) { D = d; }
        public object DefPoint1 { get { return Pt.To(D.DefPoint1); } set { D.DefPoint1 = Pt.From(value); } }
        public object DefPoint2 { get { return Pt.To(D.DefPoint2); } set { D.DefPoint2 = Pt.From(value); } }
        public object DefPoint3 { get { return Pt.To(D.DefPoint3); } set { D.DefPoint3 = Pt.From(value); } }
        public object DefPoint4 { get { return Pt.To(D.DefPoint4); } set { D.DefPoint4 = Pt.From(value); } }
        public object TextPosition { get { return Pt.To(D.TextPosition); } set { D.TextPosition = gPoint.FromArray(value); } }
        public object LinePosition { get { return Pt.To(D.LinePosition); } set { D.LinePosition = Pt.From(value); } }
        public string StyleName
        {
            get { return D.Style == null ? "" : D.Style.Name; }
            set { vdDimstyle s = Doc.M.DimStyles.FindName(value); if (s != null) D.Style = s; }
        }
        public VDrawI5.vdDimstyle Style { get { return D.Style == null ? null : new DimstyleCom(Doc, D.Style); } }
        public string dimText { get { return D.DimText; } set { D.DimText = value; } }
        public VDrawI5.VdConstDimType dimType { get { return (VDrawI5.VdConstDimType)D.DimType; } set { D.DimType = (MC.VdConstDimType)value; } }
        public double Rotation { get { return D.Rotation; } set { D.Rotation = value; } }
        public double DimLength { get { return D.Measurement; } }
        /// <summary>The value set for this dimension, else the style's value for the style-backed properties, else 0 ("" for texts).</summary>
        public object GetDimOverWriteValue(VDrawI5.VdConstDimOverWrite id)
        {
            object v;
            if (D.OverWrites.TryGetValue((int)id, out v)) return v;
            vdDimstyle s = D.Style ?? new vdDimstyle();
            switch (id)
            {
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_arrowSize: return s.ArrowSize;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_textHeight: return s.TextHeight;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_textDist: return s.TextDist;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_dimlfac: return s.LinearScaleFactor;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_dimdec: return (double)s.DecimalPrecision;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_scale: return 1.0;
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_dimpost:
                case VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_ArrowName: return "";
                default: return 0.0;
            }
        }
        public void SetDimOverWriteValue(VDrawI5.VdConstDimOverWrite id, object value) { D.OverWrites[(int)id] = value; }
    }

    internal class InsertCom : FigureCom, VDrawI5.vdInsert
    {
        private readonly M.vdInsert I;
        public InsertCom(DocumentCom doc, M.vdInsert i) : base(doc, i) { I = i; }
        public string BlockName
        {
            get { return I.Block == null ? "" : I.Block.Name; }
            set { vdBlock b = Doc.M.Blocks.FindName(value); if (b != null) I.Block = b; }
        }
        public object InsertionPoint { get { return Pt.To(I.InsertionPoint); } set { I.InsertionPoint = Pt.From(value); } }
        public double Rotation { get { return I.Rotation; } set { I.Rotation = value; } }
        public double Xscale { get { return I.Xscale; } set { I.Xscale = value; } }
        public double Yscale { get { return I.Yscale; } set { I.Yscale = value; } }
        public double Zscale { get { return I.Zscale; } set { I.Zscale = value; } }
        public int GetNumOfAttributes() { return I.Attributes.Count; }
        public string GetAttribTagItem(short i) { return i >= 0 && i < I.Attributes.Count ? I.Attributes[i].TagString : ""; }
        public string GetAttribValue(string tag)
        {
            M.vdAttrib a = I.Attributes.Find(x => x.TagString == tag);
            return a == null ? "" : a.ValueString;
        }
        /// <summary>Sets the attribute of that tag, adding it when the insert has none.</summary>
        public bool SetAttribValue(string tag, string value)
        {
            M.vdAttrib a = I.Attributes.Find(x => x.TagString == tag);
            if (a == null) I.Attributes.Add(a = new M.vdAttrib { TagString = tag });
            a.ValueString = value;
            return true;
        }
    }
}
