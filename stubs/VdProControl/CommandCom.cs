// Stand-in for the drawing engine's command and utility objects. The engine's interactive commands (which ask
// the user to pick points), its clipboard and its undo are not part of the stand-in: they report that nothing
// was done. Zoom and WriteBlock work on the document; unit strings convert decimal, scientific and feet-inch
// lengths and degree/grad/radian angles.
using System;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using MiviTro.Geometry;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;

namespace VdProControl
{
    internal class CommandCom : VDrawI5.vdCommand
    {
        private readonly DocumentCom Doc;
        public CommandCom(DocumentCom doc) { Doc = doc; }

        /// <summary>No command waits for the user, so none is ever open.</summary>
        public int OpenLoops { get { return 0; } }
        public void RegenAll() { Doc.Changed(); }
        public void Cancel() { }
        public bool UCSWorld() { Doc.M.ActiveLayOut.UCS("WORLD"); return true; }
        public void View3D(string view) { Doc.Changed(); }

        /// <summary>"E"/"A" extents, "S" scale factor, "W" window of two given corners; other kinds leave the view.</summary>
        public void Zoom(string type, object para1, object para2)
        {
            switch ((type ?? "").ToUpperInvariant())
            {
                case "E": case "A": Doc.Ctrl.ZoomTo(DocumentCom.Extents(Doc.M.Entities.Where(DocumentCom.IsShown))); break;
                case "S": if (para1 is double && (double)para1 > 0) { Doc.ViewSize /= (double)para1; Doc.Changed(); } break;
                case "W":
                    gPoint a = gPoint.FromArray(para1), b = gPoint.FromArray(para2);
                    if (a != null && b != null) Doc.Ctrl.ZoomTo(Box.Of(new[] { a, b }));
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

        public bool Undo(string mode) { return false; }
        public bool Redo() { return false; }
        public bool CmdDim(VDrawI5.VdConstDimType type, object points, object linePosition, double rotation) { return false; }
        public bool CmdInsert(string blockName, object insertion, double xScale, double yScale, double rotation) { return false; }
        public bool CmdArc(object p1, object p2, object p3, object p4) { return false; }
        public bool CmdCircle(object center, object radius) { return false; }
        public bool CmdErase(string para) { return false; }
        public bool CmdCopy(VDrawI5.vdSelection sel, object from, object to) { return false; }
        public bool CmdMove(VDrawI5.vdSelection sel, object from, object to) { return false; }
        public bool CmdRotate(VDrawI5.vdSelection sel, object basePoint, string angle) { return false; }
        public bool CmdSelect(string para) { return false; }
        public bool CmdMirror(VDrawI5.vdSelection sel, object p1, object p2, string para) { return false; }
        public bool CmdTrim(VDrawI5.vdSelection bounds, object[] paras) { return false; }
        public bool CmdExtend(VDrawI5.vdSelection bounds, string para) { return false; }
        public bool CmdFillet(object[] first, object[] second) { return false; }
        public bool CmdClipCut(object selection) { return false; }
        public bool CmdClipCopy(object selection) { return false; }
        public bool CmdClipPaste(object basePoint) { return false; }
    }

    internal class UtilityCom : VDrawI5.vdUtility
    {
        private readonly DocumentCom Doc;
        public UtilityCom(DocumentCom doc) { Doc = doc; }
        // Nobody picks points or figures in the stand-in: the prompts come back empty, as when the user cancels.
        public object GetPoint() { return null; }
        public object GetLine(object referencePoint) { return null; }
        public object GetCorner(object referencePoint) { return null; }
        public object GetDist(object referencePoint) { return null; }
        public VDrawI5.vdFigure GetEntity(ref object pickPoint) { return null; }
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

        /// <summary>Joining figures is the engine's geometry, not the stand-in's: nothing is joined.</summary>
        public VDrawI5.vdPolyline JoinSelection(VDrawI5.vdSelection selectionSet, double equality) { return null; }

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
