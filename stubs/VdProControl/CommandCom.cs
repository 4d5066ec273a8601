// Stand-in for the drawing engine's command and utility objects: commands run with the points they are given,
// or ask the user to pick them on the control ("USER"); undo restores snapshots taken between Undo("BEGIN") and
// Undo("END"); unit strings convert decimal, scientific and feet-inch lengths and degree/grad/radian angles.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using MiviTro.Geometry;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using M = MiviTro.Professional.vdFigures;
using MC = MiviTro.Professional.Constants;

namespace VdProControl
{
    internal class CommandCom : VDrawI5.vdCommand
    {
        private readonly DocumentCom Doc;
        private readonly Stack<byte[]> mUndo = new Stack<byte[]>(), mRedo = new Stack<byte[]>();
        private bool mGroupOpen;
        public CommandCom(DocumentCom doc) { Doc = doc; }

        private VdProControl Ctrl { get { return Doc.Ctrl; } }
        private EntitiesCom Model { get { return (EntitiesCom)Doc.Entities; } }
        /// <summary>A given point, or one the user picks when the argument is "USER" (or missing).</summary>
        private gPoint Arg(object o) { return gPoint.FromArray(o) ?? (o == null || o is string ? Ctrl.WaitPoint() : null); }
        private static double? Number(object o)
        {
            double d;
            if (o is double || o is int || o is float) return Convert.ToDouble(o, CultureInfo.InvariantCulture);
            return o is string && double.TryParse((string)o, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : (double?)null;
        }
        private IEnumerable<vdFigure> Figures(VDrawI5.vdSelection sel) { SelectionCom s = sel as SelectionCom; return s == null ? new vdFigure[0] : s.Items.Where(f => !f.Deleted).ToList(); }

        public int OpenLoops { get { return Ctrl.Loops; } }
        public void RegenAll() { Doc.Changed(); }
        public void Cancel() { Ctrl.CancelWait(); }
        public bool UCSWorld() { Doc.M.ActiveLayOut.UCS("WORLD"); return true; }
        public void View3D(string view) { Doc.Changed(); }

        /// <summary>"E"/"A" extents, "S" scale factor, "W" window of two corners; other kinds leave the view.</summary>
        public void Zoom(string type, object para1, object para2)
        {
            switch ((type ?? "").ToUpperInvariant())
            {
                case "E": case "A": Ctrl.ZoomTo(DocumentCom.Extents(Doc.M.Entities.Where(DocumentCom.IsShown))); break;
                case "S": double? s = Number(para1); if (s > 0) { Doc.ViewSize /= s.Value; Doc.Changed(); } break;
                case "W":
                    gPoint a = Arg(para1), b = a == null ? null : Arg(para2);
                    if (b != null) Ctrl.ZoomTo(Box.Of(new[] { a, b }));
                    break;
            }
        }

        public bool CmdWriteBlock(string blockName, object basePoint, string fileName)
        {
            vdBlock b = Doc.M.Blocks.FindName(blockName);
            if (b == null) return false;
            gPoint o = gPoint.FromArray(basePoint) ?? b.Origin;
            vdDocument d = new vdDocument();
            foreach (vdFigure f in b.Entities) { vdFigure c = f.Clone(); c.Layer = null; c.Transform(Matrix.Translation(-o.x, -o.y, -o.z)); d.Entities.AddItem(c); }
            return d.SaveAs(fileName);
        }

        public void ClearUndo() { mUndo.Clear(); mRedo.Clear(); }
        /// <summary>"BEGIN" remembers the drawing, "END" closes the group, "" goes back to the last remembered drawing.</summary>
        public bool Undo(string mode)
        {
            bool disabled = Ctrl.Actions.DisableUndoWrite;
            switch ((mode ?? "").ToUpperInvariant())
            {
                case "BEGIN": if (disabled) return false; mUndo.Push(Doc.M.SaveToMemory()); mRedo.Clear(); mGroupOpen = true; return true;
                case "END": bool open = mGroupOpen; mGroupOpen = false; return open;
                case "": if (mUndo.Count == 0) return false; mRedo.Push(Doc.M.SaveToMemory()); return Restore(mUndo.Pop());
                default: return false;
            }
        }
        public bool Redo() { if (mRedo.Count == 0) return false; mUndo.Push(Doc.M.SaveToMemory()); return Restore(mRedo.Pop()); }
        private bool Restore(byte[] snapshot) { bool ok = Doc.M.LoadFromMemory(snapshot); Doc.Reloaded(); return ok; }

        public bool CmdDim(VDrawI5.VdConstDimType type, object points, object linePosition, double rotation)
        {
            List<gPoint> pts = Pt.FromList(points);
            while (pts.Count < (type == VDrawI5.VdConstDimType.dim_Angular ? 3 : 2)) { gPoint p = Ctrl.WaitPoint(); if (p == null) return false; pts.Add(p); }
            gPoint line = Arg(linePosition);
            if (line == null) return false;
            object l = line.ToArray();
            switch (type)
            {
                case VDrawI5.VdConstDimType.dim_Aligned: Model.AddDimAligned(pts[0].ToArray(), pts[1].ToArray(), l); break;
                case VDrawI5.VdConstDimType.dim_Angular: Model.AddDimAngular(pts[0].ToArray(), pts[1].ToArray(), pts[2].ToArray(), l); break;
                case VDrawI5.VdConstDimType.dim_Diameter: Model.AddDimDiameter(pts[0].ToArray(), pts[1].ToArray()); break;
                case VDrawI5.VdConstDimType.dim_Radial: Model.AddDimRadial(pts[0].ToArray(), pts[1].ToArray()); break;
                case VDrawI5.VdConstDimType.dim_Rotated: Model.AddDimRotated(pts[0].ToArray(), pts[1].ToArray(), l, rotation); break;
                default: return false;
            }
            return true;
        }

        public bool CmdInsert(string blockName, object insertion, double xScale, double yScale, double rotation)
        {
            if (Doc.M.Blocks.FindName(blockName) == null) return false;
            gPoint p = Arg(insertion);
            return p != null && Model.InsertBlock(p.ToArray(), blockName, xScale, yScale, rotation) != null;
        }

        /// <summary>("3P", p1, p2, p3) through three points, or (centre, radius, start angle, end angle) in radians.</summary>
        public bool CmdArc(object p1, object p2, object p3, object p4)
        {
            if (string.Equals(p1 as string, "3P", StringComparison.OrdinalIgnoreCase))
            {
                gPoint a = Arg(p2), b = a == null ? null : Arg(p3), c = b == null ? null : Arg(p4);
                if (c == null) return false;
                double d = 2 * (a.x * (b.y - c.y) + b.x * (c.y - a.y) + c.x * (a.y - b.y));
                if (Math.Abs(d) < 1e-12) return false;
                double a2 = a.x * a.x + a.y * a.y, b2 = b.x * b.x + b.y * b.y, c2 = c.x * c.x + c.y * c.y;
                gPoint o = new gPoint((a2 * (b.y - c.y) + b2 * (c.y - a.y) + c2 * (a.y - b.y)) / d, (a2 * (c.x - b.x) + b2 * (a.x - c.x) + c2 * (b.x - a.x)) / d, a.z);
                double s = Math.Atan2(a.y - o.y, a.x - o.x), e = Math.Atan2(c.y - o.y, c.x - o.x);
                if (d < 0) { double t = s; s = e; e = t; }     // clockwise points: the arc runs from the last to the first
                Model.AddArc(o.ToArray(), o.Distance3D(a), s, e);
                return true;
            }
            gPoint centre = Arg(p1);
            double? r = Number(p2), start = Number(p3), end = Number(p4);
            if (centre == null || r == null || start == null) return false;
            if (end == null) { gPoint q = Arg(p4); if (q == null) return false; end = Math.Atan2(q.y - centre.y, q.x - centre.x); }
            Model.AddArc(centre.ToArray(), r.Value, start.Value, end.Value);
            return true;
        }

        public bool CmdCircle(object center, object radius)
        {
            gPoint c = Arg(center);
            if (c == null) return false;
            double? r = Number(radius);
            if (r == null) { gPoint q = Arg(radius); if (q == null) return false; r = c.Distance3D(q); }
            Model.AddCircle(c.ToArray(), r.Value);
            return true;
        }

        /// <summary>Erases the figures of the named selection, or all with "ALL".</summary>
        public bool CmdErase(string para)
        {
            IEnumerable<vdFigure> figs = string.Equals(para, "ALL", StringComparison.OrdinalIgnoreCase) ? Doc.M.Entities.ToList() : Figures(Doc.Selections.FindName(para));
            bool any = false;
            foreach (vdFigure f in figs.ToList()) any |= Doc.M.Entities.RemoveItem(f);
            Doc.Changed();
            return any;
        }

        private bool Transform(VDrawI5.vdSelection sel, Func<Matrix> make, bool copy)
        {
            List<vdFigure> figs = Figures(sel).ToList();
            if (figs.Count == 0) return false;
            Matrix m = make();
            if (m == null) return false;
            foreach (vdFigure f in figs)
            {
                vdFigure target = copy ? f.Clone() : f;
                target.Transform(m);
                if (copy) Doc.M.Entities.AddItem(target);
            }
            Doc.Changed();
            return true;
        }
        private Matrix Shift(object from, object to)
        {
            gPoint a = Arg(from), b = a == null ? null : Arg(to);
            return b == null ? null : Matrix.Translation(b.x - a.x, b.y - a.y, b.z - a.z);
        }
        public bool CmdCopy(VDrawI5.vdSelection sel, object from, object to) { return Transform(sel, () => Shift(from, to), true); }
        public bool CmdMove(VDrawI5.vdSelection sel, object from, object to) { return Transform(sel, () => Shift(from, to), false); }
        /// <summary>Rotates about the base point by the angle in degrees, or towards a picked point for "USER".</summary>
        public bool CmdRotate(VDrawI5.vdSelection sel, object basePoint, string angle)
        {
            return Transform(sel, () =>
            {
                gPoint b = Arg(basePoint);
                if (b == null) return null;
                double? deg = Number(angle);
                if (deg == null) { gPoint q = Ctrl.WaitPoint(); if (q == null) return null; deg = Math.Atan2(q.y - b.y, q.x - b.x) * 180 / Math.PI; }
                return Matrix.RotateScale(b, deg.Value * Math.PI / 180, 1);
            }, false);
        }

        // Commands that need the engine's own editing dialogs and clipboard: the stand-in does not carry them out.
        public bool CmdSelect(string para) { return false; }
        public bool CmdMirror(VDrawI5.vdSelection sel, object p1, object p2, string para) { return false; }
        public bool CmdTrim(VDrawI5.vdSelection bounds, object[] paras) { return false; }
        public bool CmdExtend(VDrawI5.vdSelection bounds, string para) { return false; }
        public bool CmdFillet(object[] first, object[] second) { return false; }
        public bool CmdClipCut(object selection) { return false; }
        public bool CmdClipCopy(object selection) { return false; }
        public bool CmdClipPaste(object basePoint) { return false; }

        private static readonly string[] Names = { "line", "l", "circle", "c", "rect", "rectang", "erase", "e", "zoom", "z", "ze", "regen", "redraw", "re", "undo", "u", "redo" };
        public bool Knows(string name) { return Names.Contains(name.ToLowerInvariant()); }

        /// <summary>Runs a command posted by name, asking for the points it needs.</summary>
        public void Run(string[] words)
        {
            switch (words[0].ToLowerInvariant())
            {
                case "line": case "l":
                    for (gPoint a = Ctrl.WaitPoint(), b; a != null && (b = Ctrl.WaitPoint()) != null; a = b) Model.AddLine(a.ToArray(), b.ToArray());
                    break;
                case "circle": case "c": CmdCircle("USER", "USER"); break;
                case "rect": case "rectang":
                    gPoint p = Ctrl.WaitPoint(), q = p == null ? null : Ctrl.WaitPoint();
                    if (q != null) Model.AddRect(new[] { Math.Min(p.x, q.x), Math.Min(p.y, q.y), 0 }, Math.Abs(q.x - p.x), Math.Abs(q.y - p.y));
                    break;
                case "erase": case "e":
                    gPoint at = Ctrl.WaitPoint();
                    vdFigure f = at == null ? null : Doc.Picked(at).FirstOrDefault();
                    if (f != null) { Doc.M.Entities.RemoveItem(f); Doc.Changed(); }
                    break;
                case "zoom": case "z": Zoom(words.Length > 1 ? words[1] : "E", words.Length > 2 ? words[2] : null, null); break;
                case "ze": Zoom("E", null, null); break;
                case "undo": case "u": Undo(""); break;
                case "redo": Redo(); break;
                default: Doc.Changed(); break;
            }
        }
    }

    internal class UtilityCom : VDrawI5.vdUtility
    {
        private readonly DocumentCom Doc;
        public UtilityCom(DocumentCom doc) { Doc = doc; }
        private static object Arr(gPoint p) { return p == null ? null : p.ToArray(); }

        public object GetPoint() { return Arr(Doc.Ctrl.WaitPoint()); }
        public object GetLine(object referencePoint) { return Arr(Doc.Ctrl.WaitPoint()); }
        public object GetCorner(object referencePoint) { return Arr(Doc.Ctrl.WaitPoint()); }
        public object GetDist(object referencePoint)
        {
            gPoint r = gPoint.FromArray(referencePoint) ?? Doc.Ctrl.WaitPoint(), p = r == null ? null : Doc.Ctrl.WaitPoint();
            return p == null ? null : (object)r.Distance3D(p);
        }
        public VDrawI5.vdFigure GetEntity(ref object pickPoint)
        {
            gPoint p = Doc.Ctrl.WaitPoint();
            if (p == null) return null;
            pickPoint = p.ToArray();
            return Doc.Wrap(Doc.Picked(p).FirstOrDefault());
        }
        /// <summary>The stand-in has no user coordinate system: points keep their values.</summary>
        public void WorldToCCS(ref object pointOrObject) { }
        public void CCSToWorld(ref object pointOrObject) { }
        // The engine's colour, line-type and line-weight dialogs and its text prompt are not part of the stand-in:
        // they return the value given, as when the user cancels.
        public short GetColorDlg(short enableExtraButtons, short colorNo, string buttonCaption) { return colorNo; }
        public int GetLineTypeDlg(int defaultValue, bool addLayerLType) { return defaultValue; }
        public VDrawI5.VdConstLineWeight GetLineWeightDlg(VDrawI5.VdConstLineWeight defaultValue) { return defaultValue; }
        public bool GetString(ref string text) { return false; }
        public double geomAngle(object p1, object p2) { gPoint a = Pt.From(p1), b = Pt.From(p2); return Math.Atan2(b.y - a.y, b.x - a.x); }
        public double geomRadToDegrees(double inval) { return inval * 180 / Math.PI; }
        public VDrawI5.vdxyzlist OffsetPoints(VDrawI5.vdxyzlist pointsArray, object sideToOffset, double offsetDistance) { return null; }

        public VDrawI5.vdPolyline JoinSelection(VDrawI5.vdSelection selectionSet, double equality)
        {
            SelectionCom s = selectionSet as SelectionCom;
            if (s == null) return null;
            List<vdFigure> rest = s.Items.Where(f => !f.Deleted).ToList();
            if (rest.Count == 0) return null;
            M.vdPolyline pl = new M.vdPolyline();
            bool joined = true;
            while (rest.Count > 0 && joined)
            {
                joined = false;
                foreach (vdFigure f in rest.ToList())
                    if (Geometry2D.Join(pl, f.Outline(), equality)) { rest.Remove(f); joined = true; }
            }
            Doc.M.Entities.AddItem(pl);
            Doc.Changed();
            return (VDrawI5.vdPolyline)Doc.Wrap(pl);
        }

        public string LReal2StringUnits(double value, VDrawI5.VdConstLunits unit, int precision)
        {
            string f = "F" + Math.Max(0, precision);
            switch (unit)
            {
                case VDrawI5.VdConstLunits.lu_Scientific: return value.ToString("E" + Math.Max(0, precision), CultureInfo.InvariantCulture);
                case VDrawI5.VdConstLunits.lu_Engineering:
                case VDrawI5.VdConstLunits.lu_Architectural:
                    double feet = Math.Truncate(value / 12);
                    return string.Format(CultureInfo.InvariantCulture, "{0}'-{1}\"", feet, Math.Abs(value - feet * 12).ToString(f, CultureInfo.InvariantCulture));
                default: return value.ToString(f, CultureInfo.InvariantCulture);
            }
        }
        public double LStringUnits2Real(string text, VDrawI5.VdConstLunits unit, int precision)
        {
            Match m = Regex.Match(text ?? "", @"^\s*(-?[\d.]+)'\s*-?\s*([\d.]*)""?\s*$");
            if (m.Success)
                return double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture) * 12 + (m.Groups[2].Value.Length > 0 ? double.Parse(m.Groups[2].Value, CultureInfo.InvariantCulture) : 0);
            double d;
            return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0;
        }
        /// <summary>Direction 1 measures clockwise; the angle is taken from the base angle.</summary>
        public string AReal2StringUnits(double value, VDrawI5.VdConstAunits unit, int precision, double @base, int direction)
        {
            double a = (value - @base) * (direction == 1 ? -1 : 1);
            string f = "F" + Math.Max(0, precision);
            switch (unit)
            {
                case VDrawI5.VdConstAunits.au_Radians: return a.ToString(f, CultureInfo.InvariantCulture) + "r";
                case VDrawI5.VdConstAunits.au_Gradians: return (a * 200 / Math.PI).ToString(f, CultureInfo.InvariantCulture) + "g";
                default: return (a * 180 / Math.PI).ToString(f, CultureInfo.InvariantCulture);
            }
        }
        public double AStringUnits2Real(string text, VDrawI5.VdConstAunits unit, int precision, double @base, int direction)
        {
            string t = (text ?? "").Trim();
            double factor = Math.PI / 180, d;
            if (t.EndsWith("r")) { factor = 1; t = t.TrimEnd('r'); }
            else if (t.EndsWith("g")) { factor = Math.PI / 200; t = t.TrimEnd('g'); }
            if (!double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return 0;
            return d * factor * (direction == 1 ? -1 : 1) + @base;
        }
    }
}
