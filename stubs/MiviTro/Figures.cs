// Stand-in for the drawing engine's figures (MiviTro.Professional.vdPrimaries.vdFigure and MiviTro.Professional.vdFigures):
// each figure keeps its defining data, gives a polyline outline (for extents, picking, intersections and painting),
// and can be transformed, copied and have its grip points moved.
using System;
using System.Collections.Generic;
using System.Linq;
using MiviTro.Generics;
using MiviTro.Geometry;
using MiviTro.Professional.Constants;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;

namespace MiviTro.Professional.vdPrimaries
{
    /// <summary>A named value attached to a figure.</summary>
    [Serializable]
    public class vdXProperty
    {
        public string Name;
        public int Type;
        public object Value;
    }

    [Serializable]
    public abstract class vdFigure : vdPrimary
    {
        public vdLayer Layer;
        public vdColor PenColor = new vdColor();
        public VdConstPen PenStyle = VdConstPen.VdPenByLayer;
        public VdConstLineWeight LineWeight = VdConstLineWeight.LW_BYLAYER;
        public double LineTypeScale = 1.0, PenWidth;
        public string ToolTip = "", Label = "";
        public VdConstHighLight HighLight = VdConstHighLight.VdHightLightShowNormal;
        public bool Visible = true, ShowGrips;
        public Vector ExtrusionVector = new Vector(0, 0, 1);
        public vdArray<vdXProperty> XProperties = new vdArray<vdXProperty>();

        /// <summary>The engine's type name, e.g. "VDLINE".</summary>
        public abstract string TypeName { get; }
        /// <summary>The outline as a point chain (closed figures repeat their first point).</summary>
        public abstract List<gPoint> Outline();
        public abstract void Transform(Matrix m);
        /// <summary>Points a user can drag; MoveGripPoint moves one of them.</summary>
        public abstract List<gPoint> GripPoints();
        public abstract void MoveGripPoint(int index, Vector offset);
        /// <summary>Simpler figures that draw the same, or null if it cannot be split.</summary>
        public virtual List<vdFigure> Explode() { return null; }

        public Box BoundingBox { get { return Box.Of(Outline()); } }

        /// <summary>A detached copy with its own points and no handle.</summary>
        public vdFigure Clone()
        {
            vdFigure f = (vdFigure)MemberwiseClone();
            f.Handle = null;
            f.PenColor = new vdColor(PenColor);
            f.ExtrusionVector = new Vector(ExtrusionVector);
            f.XProperties = new vdArray<vdXProperty>();
            foreach (vdXProperty x in XProperties) f.XProperties.Add(new vdXProperty { Name = x.Name, Type = x.Type, Value = x.Value });
            f.Transform(new Matrix());    // every Transform builds new point objects
            return f;
        }

        protected static gPoint Move(gPoint p, Vector v) { return new gPoint(p.x + v.x, p.y + v.y, p.z + v.z); }
        protected static gPoint Polar(gPoint c, double ang, double r) { return new gPoint(c.x + r * Math.Cos(ang), c.y + r * Math.Sin(ang), c.z); }
        protected static List<gPoint> ArcPoints(gPoint c, double r, double a0, double a1)
        {
            while (a1 <= a0) a1 += 2 * Math.PI;
            int n = Math.Max(2, (int)Math.Ceiling((a1 - a0) / (Math.PI / 64)));
            List<gPoint> pts = new List<gPoint>();
            for (int i = 0; i <= n; i++) pts.Add(Polar(c, a0 + (a1 - a0) * i / n, r));
            return pts;
        }
    }
}

namespace MiviTro.Professional.vdFigures
{
    [Serializable]
    public class vdLine : vdFigure
    {
        public gPoint StartPoint = new gPoint(), EndPoint = new gPoint();
        public override string TypeName { get { return "VDLINE"; } }
        public override List<gPoint> Outline() { return new List<gPoint> { StartPoint, EndPoint }; }
        public override void Transform(Matrix m) { StartPoint = m.Transform(StartPoint); EndPoint = m.Transform(EndPoint); }
        public override List<gPoint> GripPoints() { return Outline(); }
        public override void MoveGripPoint(int i, Vector v) { if (i == 0) StartPoint = Move(StartPoint, v); else if (i == 1) EndPoint = Move(EndPoint, v); }
    }

    /// <summary>A figure that may be filled (polyline, circle, arc, ellipse, rectangle).</summary>
    [Serializable]
    public abstract class vdCurve : vdFigure, IvdHatchFigure
    {
        public vdHatchProperties HatchProperties { get; set; }
        public override void Transform(Matrix m)
        {
            if (HatchProperties != null) HatchProperties = HatchProperties.Clone();
        }
    }

    [Serializable]
    public class vdPolyline : vdCurve
    {
        public vdArray<gPoint> VertexList = new vdArray<gPoint>();
        public vdArray<double> Bulges = new vdArray<double>();
        public bool Closed;
        public VdConstSplineFlag SPlineFlag;
        public override string TypeName { get { return "VDPOLYLINE"; } }
        public double GetBulge(int i) { return i >= 0 && i < Bulges.Count ? Bulges[i] : 0; }
        public void SetBulge(int i, double b)
        {
            while (Bulges.Count < VertexList.Count) Bulges.Add(0);
            if (i >= 0 && i < Bulges.Count) Bulges[i] = b;
        }
        public override List<gPoint> Outline()
        {
            List<gPoint> pts = new List<gPoint>();
            int n = VertexList.Count, segs = Closed ? n : n - 1;
            if (n > 0) pts.Add(VertexList[0]);
            for (int i = 0; i < segs; i++)
            {
                gPoint a = VertexList[i], b = VertexList[(i + 1) % n];
                double bulge = GetBulge(i);
                if (Math.Abs(bulge) < 1e-12) { pts.Add(b); continue; }
                // a bulge is tan(sweep/4); the arc runs from a to b on the left (bulge > 0) or right
                double sweep = 4 * Math.Atan(bulge), chord = a.Distance3D(b), r = chord / (2 * Math.Sin(Math.Abs(sweep) / 2));
                gPoint c = Polar(a, Math.Atan2(b.y - a.y, b.x - a.x) + Math.Sign(bulge) * (Math.PI / 2 - Math.Abs(sweep) / 2), r);
                double a0 = Math.Atan2(a.y - c.y, a.x - c.x);
                int k = Math.Max(2, (int)Math.Ceiling(Math.Abs(sweep) / (Math.PI / 64)));
                for (int j = 1; j <= k; j++) pts.Add(Polar(c, a0 + sweep * j / k, r));
            }
            return pts;
        }
        public override void Transform(Matrix m) { base.Transform(m); VertexList = ToArray(VertexList.Select(m.Transform)); Bulges = ToArray(Bulges); }
        public override List<gPoint> GripPoints() { return new List<gPoint>(VertexList); }
        public override void MoveGripPoint(int i, Vector v) { if (i >= 0 && i < VertexList.Count) VertexList[i] = Move(VertexList[i], v); }
        public override List<vdFigure> Explode()
        {
            List<vdFigure> figs = new List<vdFigure>();
            List<gPoint> pts = Outline();
            for (int i = 0; i + 1 < pts.Count; i++) figs.Add(new vdLine { StartPoint = pts[i], EndPoint = pts[i + 1], Layer = Layer, PenColor = new vdColor(PenColor) });
            return figs;
        }
        private static vdArray<T> ToArray<T>(IEnumerable<T> items) { vdArray<T> a = new vdArray<T>(); a.AddRange(items); return a; }
    }

    [Serializable]
    public class vdCircle : vdCurve
    {
        public gPoint Center = new gPoint();
        public double Radius;
        public override string TypeName { get { return "VDCIRCLE"; } }
        public override List<gPoint> Outline() { return ArcPoints(Center, Radius, 0, 2 * Math.PI); }
        public override void Transform(Matrix m) { base.Transform(m); Center = m.Transform(Center); Radius *= m.Scale; }
        public override List<gPoint> GripPoints() { return new List<gPoint> { Center, Polar(Center, 0, Radius), Polar(Center, Math.PI / 2, Radius), Polar(Center, Math.PI, Radius), Polar(Center, 1.5 * Math.PI, Radius) }; }
        public override void MoveGripPoint(int i, Vector v)
        {
            if (i == 0) Center = Move(Center, v);
            else if (i > 0 && i < 5) Radius = Move(GripPoints()[i], v).Distance3D(Center);
        }
    }

    [Serializable]
    public class vdArc : vdCircle
    {
        public double StartAngle, EndAngle;
        public override string TypeName { get { return "VDARC"; } }
        public override List<gPoint> Outline() { return ArcPoints(Center, Radius, StartAngle, EndAngle); }
        public override void Transform(Matrix m) { base.Transform(m); StartAngle += m.Angle; EndAngle += m.Angle; }
        public override List<gPoint> GripPoints() { return new List<gPoint> { Center, Polar(Center, StartAngle, Radius), Polar(Center, EndAngle, Radius) }; }
        public override void MoveGripPoint(int i, Vector v)
        {
            if (i == 0) { Center = Move(Center, v); return; }
            if (i < 1 || i > 2) return;
            gPoint p = Move(GripPoints()[i], v);
            double ang = Math.Atan2(p.y - Center.y, p.x - Center.x);
            if (i == 1) StartAngle = ang; else EndAngle = ang;
        }
    }

    [Serializable]
    public class vdEllipse : vdCurve
    {
        public gPoint Center = new gPoint();
        public double MajorLength, MinorLength, MajorAngle, StartAngle, EndAngle;
        public override string TypeName { get { return "VDELLIPSE"; } }
        public override List<gPoint> Outline()
        {
            double a1 = EndAngle;
            if (Math.Abs(EndAngle - StartAngle) < 1e-12) a1 = StartAngle + 2 * Math.PI;
            return ArcPoints(new gPoint(), 1, StartAngle, a1).Select(p => new gPoint(
                Center.x + MajorLength / 2 * p.x * Math.Cos(MajorAngle) - MinorLength / 2 * p.y * Math.Sin(MajorAngle),
                Center.y + MajorLength / 2 * p.x * Math.Sin(MajorAngle) + MinorLength / 2 * p.y * Math.Cos(MajorAngle), Center.z)).ToList();
        }
        public override void Transform(Matrix m) { base.Transform(m); Center = m.Transform(Center); MajorLength *= m.Scale; MinorLength *= m.Scale; MajorAngle += m.Angle; }
        public override List<gPoint> GripPoints() { return new List<gPoint> { Center }; }
        public override void MoveGripPoint(int i, Vector v) { if (i == 0) Center = Move(Center, v); }
    }

    [Serializable]
    public class vdRect : vdCurve
    {
        public gPoint InsertionPoint = new gPoint();
        public double Width, Height, Rotation;
        public override string TypeName { get { return "VDRECT"; } }
        public override List<gPoint> Outline()
        {
            Matrix m = Matrix.RotateScale(InsertionPoint, Rotation, 1);
            gPoint o = InsertionPoint;
            return new List<gPoint> { o, new gPoint(o.x + Width, o.y, o.z), new gPoint(o.x + Width, o.y + Height, o.z), new gPoint(o.x, o.y + Height, o.z), o }.Select(m.Transform).ToList();
        }
        public override void Transform(Matrix m) { base.Transform(m); InsertionPoint = m.Transform(InsertionPoint); Width *= m.Scale; Height *= m.Scale; Rotation += m.Angle; }
        public override List<gPoint> GripPoints() { return Outline().Take(4).ToList(); }
        public override void MoveGripPoint(int i, Vector v) { if (i == 0) InsertionPoint = Move(InsertionPoint, v); }
        public override List<vdFigure> Explode() { return new vdPolyline { VertexList = ToList(Outline()), Layer = Layer, PenColor = new vdColor(PenColor) }.Explode(); }
        private static vdArray<gPoint> ToList(List<gPoint> pts) { vdArray<gPoint> a = new vdArray<gPoint>(); a.AddRange(pts); return a; }
    }

    public interface IvdText
    {
        gPoint InsertionPoint { get; set; }
        string TextString { get; set; }
        double Height { get; set; }
        double Rotation { get; set; }
        VdConstHorJust HorJustify { get; set; }
        VdConstVerJust VerJustify { get; set; }
        vdTextstyle Style { get; set; }
    }

    public interface IvdMText : IvdText
    {
        double BoxWidth { get; set; }
        double LineSpacingFactor { get; set; }
        Box TextBox { get; }
    }

    public interface IvdAttribDef : IvdText { }

    [Serializable]
    public class vdText : vdFigure, IvdText
    {
        public gPoint InsertionPoint { get; set; } = new gPoint();
        public string TextString { get; set; } = "";
        public double Height { get; set; } = 1.0;
        public double Rotation { get; set; }
        public double WidthFactor = 1.0;
        public VdConstHorJust HorJustify { get; set; } = VdConstHorJust.VdTextHorLeft;
        public VdConstVerJust VerJustify { get; set; } = VdConstVerJust.VdTextVerBaseLine;
        public vdTextstyle Style { get; set; }
        public override string TypeName { get { return "VDTEXT"; } }

        protected virtual string[] Lines() { return new[] { TextString ?? "" }; }
        protected virtual double LineStep() { return Height; }
        /// <summary>The text's box corners, estimating a character as 0.6 of the height wide.</summary>
        public override List<gPoint> Outline()
        {
            string[] lines = Lines();
            // The width does not use the font of Style, unlike the library, which measures the
            // glyphs of the text style's font. For example, a 10-character string at height 2 with
            // WidthFactor 1 gives 10 × 2 × 0.6 = 12 units wide.
            double w = Math.Max(lines.Max(l => l.Length) * Height * 0.6 * WidthFactor, Height * 0.1), h = Height + LineStep() * (lines.Length - 1);
            double dx = HorJustify == VdConstHorJust.VdTextHorCenter ? -w / 2 : HorJustify == VdConstHorJust.VdTextHorRight ? -w : 0;
            double dy = VerJustify == VdConstVerJust.VdTextVerTop ? -h : VerJustify == VdConstVerJust.VdTextVerCen ? -h / 2 : 0;
            gPoint o = InsertionPoint;
            Matrix m = Matrix.RotateScale(o, Rotation, 1);
            return new List<gPoint> { new gPoint(o.x + dx, o.y + dy, o.z), new gPoint(o.x + dx + w, o.y + dy, o.z), new gPoint(o.x + dx + w, o.y + dy + h, o.z), new gPoint(o.x + dx, o.y + dy + h, o.z), new gPoint(o.x + dx, o.y + dy, o.z) }.Select(m.Transform).ToList();
        }
        public Box TextBox { get { return BoundingBox; } }
        public override void Transform(Matrix m) { InsertionPoint = m.Transform(InsertionPoint); Height *= m.Scale; Rotation += m.Angle; }
        public override List<gPoint> GripPoints() { return new List<gPoint> { InsertionPoint }; }
        public override void MoveGripPoint(int i, Vector v) { if (i == 0) InsertionPoint = Move(InsertionPoint, v); }
    }

    [Serializable]
    public class vdMText : vdText, IvdMText
    {
        public double BoxWidth { get; set; }
        public double LineSpacingFactor { get; set; } = 1.0;
        public override string TypeName { get { return "VDMTEXT"; } }
        /// <summary>
        /// Only the paragraph code \P becomes a line break here. Other MText format codes stay in
        /// the string and count as characters, unlike the library, which interprets them.
        /// </summary>
        protected override string[] Lines() { return (TextString ?? "").Replace("\\P", "\n").Split('\n'); }
        protected override double LineStep() { return Height * 5 / 3 * LineSpacingFactor; }
    }

    [Serializable]
    public class vdAttribDef : vdText, IvdAttribDef
    {
        public override string TypeName { get { return "VDATTRIBDEF"; } }
    }

    [Serializable]
    public class vdAttrib
    {
        public string TagString, ValueString;
    }

    [Serializable]
    public class vdAttributes : vdArray<vdAttrib>
    {
        public void RemoveAll() { Clear(); }
    }

    public interface IvdInsert
    {
        vdAttributes Attributes { get; }
    }

    [Serializable]
    public class vdInsert : vdFigure, IvdInsert
    {
        public vdBlock Block;
        public gPoint InsertionPoint = new gPoint();
        public double Xscale = 1, Yscale = 1, Zscale = 1, Rotation;
        public vdAttributes Attributes { get; private set; } = new vdAttributes();
        public override string TypeName { get { return "VDINSERT"; } }
        /// <summary>Maps block coordinates to the drawing: origin to insertion point, scaled, then rotated.</summary>
        public Matrix BlockToWorld()
        {
            Matrix s = new Matrix();
            s.A[0, 0] = Xscale; s.A[1, 1] = Yscale; s.A[2, 2] = Zscale;
            gPoint o = Block == null ? new gPoint() : Block.Origin;
            return Matrix.RotateScale(InsertionPoint, Rotation, 1).After(Matrix.Translation(InsertionPoint.x, InsertionPoint.y, InsertionPoint.z)).After(s).After(Matrix.Translation(-o.x, -o.y, -o.z));
        }
        public override List<vdFigure> Explode()
        {
            List<vdFigure> figs = new List<vdFigure>();
            if (Block == null) return figs;
            Matrix m = BlockToWorld();
            foreach (vdFigure f in Block.Entities) { vdFigure c = f.Clone(); c.Transform(m); figs.Add(c); }
            return figs;
        }
        public override List<gPoint> Outline()
        {
            List<vdFigure> parts = Explode();
            if (parts.Count == 0) return new List<gPoint> { InsertionPoint };
            Box b = new Box();
            foreach (vdFigure f in parts) b.AddBox(f.BoundingBox);
            return new List<gPoint> { b.Min, new gPoint(b.Max.x, b.Min.y, b.Min.z), b.Max, new gPoint(b.Min.x, b.Max.y, b.Max.z), b.Min };
        }
        public override void Transform(Matrix m)
        {
            InsertionPoint = m.Transform(InsertionPoint); Xscale *= m.Scale; Yscale *= m.Scale; Zscale *= m.Scale; Rotation += m.Angle;
            vdAttributes a = new vdAttributes();
            foreach (vdAttrib x in Attributes) a.Add(new vdAttrib { TagString = x.TagString, ValueString = x.ValueString });
            Attributes = a;
        }
        public override List<gPoint> GripPoints() { return new List<gPoint> { InsertionPoint }; }
        public override void MoveGripPoint(int i, Vector v) { if (i == 0) InsertionPoint = Move(InsertionPoint, v); }
    }

    [Serializable]
    public class vdDimension : vdFigure
    {
        public VdConstDimType DimType;
        public gPoint DefPoint1 = new gPoint(), DefPoint2 = new gPoint(), DefPoint3 = new gPoint(), DefPoint4 = new gPoint(), TextPosition, LinePosition = new gPoint();
        public double Rotation;
        public vdDimstyle Style;
        public string DimText = "";
        public Dictionary<int, object> OverWrites = new Dictionary<int, object>();
        public override string TypeName { get { return "VDDIMENSION"; } }

        /// <summary>The measured value: a distance, or an angle in radians for angular dimensions.</summary>
        public double Measurement
        {
            get
            {
                switch ((VdConstDimType)((int)DimType & 0x7F))
                {
                    case VdConstDimType.dim_Rotated:
                        return Math.Abs((DefPoint2.x - DefPoint1.x) * Math.Cos(Rotation) + (DefPoint2.y - DefPoint1.y) * Math.Sin(Rotation));
                    case VdConstDimType.dim_Angular:
                        double a = Math.Atan2(DefPoint4.y - DefPoint1.y, DefPoint4.x - DefPoint1.x) - Math.Atan2(DefPoint2.y - DefPoint1.y, DefPoint2.x - DefPoint1.x);
                        while (a < 0) a += 2 * Math.PI;
                        return a;
                    default:
                        return DefPoint1.Distance3D(DefPoint2);
                }
            }
        }
        /// <summary>
        /// Linear dimensions: extension line, dimension line through LinePosition, extension line. Angular: the
        /// two legs from the centre. Radial and diameter: the measured line.
        /// </summary>
        public override List<gPoint> Outline()
        {
            VdConstDimType type = (VdConstDimType)((int)DimType & 0x7F);
            if (type == VdConstDimType.dim_Angular) return new List<gPoint> { DefPoint2, DefPoint1, DefPoint4 };
            if (type != VdConstDimType.dim_Aligned && type != VdConstDimType.dim_Rotated) return new List<gPoint> { DefPoint1, DefPoint2 };
            double ang = type == VdConstDimType.dim_Rotated ? Rotation : Math.Atan2(DefPoint2.y - DefPoint1.y, DefPoint2.x - DefPoint1.x);
            double nx = -Math.Sin(ang), ny = Math.Cos(ang);
            Func<gPoint, gPoint> toLine = p =>
            {
                double d = (LinePosition.x - p.x) * nx + (LinePosition.y - p.y) * ny;
                return new gPoint(p.x + nx * d, p.y + ny * d, p.z);
            };
            return new List<gPoint> { DefPoint1, toLine(DefPoint1), toLine(DefPoint2), DefPoint2 };
        }
        public override void Transform(Matrix m)
        {
            DefPoint1 = m.Transform(DefPoint1); DefPoint2 = m.Transform(DefPoint2); DefPoint3 = m.Transform(DefPoint3); DefPoint4 = m.Transform(DefPoint4);
            LinePosition = m.Transform(LinePosition); if (TextPosition != null) TextPosition = m.Transform(TextPosition);
            Rotation += m.Angle;
            OverWrites = new Dictionary<int, object>(OverWrites);
        }
        public override List<gPoint> GripPoints() { return new List<gPoint> { DefPoint1, DefPoint2, LinePosition }; }
        public override void MoveGripPoint(int i, Vector v)
        {
            if (i == 0) DefPoint1 = Move(DefPoint1, v); else if (i == 1) DefPoint2 = Move(DefPoint2, v); else if (i == 2) LinePosition = Move(LinePosition, v);
        }
    }
}
