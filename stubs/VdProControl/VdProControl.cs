// Stand-in for the drawing engine's control (VdProControl.VdProControl): a plain WinForms control over one
// in-memory document. It paints the figures' outlines and turns mouse, key and timer events into the engine's
// events with drawing coordinates; it runs no commands of its own.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using MiviTro.Geometry;
using MiviTro.Professional.vdPrimaries;

namespace VdProControl
{
    public delegate void MouseEventHandler(short Button, short Shift, double X, double Y);
    public delegate void KeyDownEventHandler(ref short KeyCode, short Shift);
    public delegate void DblClickEventHandler();
    public delegate void TimerEventHandler(int TimerId, ref short Cancel);
    public delegate void ChangeCoordEventHandler(short Type, double X, double Y, double Z, ref string NewString);
    public delegate void ProgressBarPercentEventHandler(short Percent, ref short Cancel);

    [Flags]
    public enum VdFrameDisplay { None = 0, ScrollBars = 1, StatusBar = 2, LayoutTabs = 4 }

    public class VdProControl : UserControl
    {
        private readonly DocumentCom mDoc;
        private readonly CommandCom Command;
        private readonly Dictionary<int, System.Windows.Forms.Timer> mTimers = new Dictionary<int, System.Windows.Forms.Timer>();
        private gPoint mCursor = new gPoint();

        public VdProControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            mDoc = new DocumentCom(this);
            Command = new CommandCom(mDoc);
            Utility = new UtilityCom(mDoc);
            Actions = new ActionsCom();
        }

        public new event MouseEventHandler MouseDown, MouseMove, MouseUp;
        public new event KeyDownEventHandler KeyDown;
        public event DblClickEventHandler DblClick;
        public event TimerEventHandler Timer;
        public event ChangeCoordEventHandler ChangeCoord;
        public event ProgressBarPercentEventHandler ProgressBarPercent;

        public VDrawI5.vdDocument ActiveDocument { get { return mDoc; } }
        public VDrawI5.vdCommand CommandAction { get { return Command; } }
        public VDrawI5.vdActions Actions { get; private set; }
        public VDrawI5.vdUtility Utility { get; private set; }
        public VDrawI5.vdRender Render { get { return new RenderCom(this); } }
        public short CrossSize { get; set; } = 10;
        public short PickSize { get; set; } = 4;
        public int CurveResolution { get; set; } = 64;
        public short ScrollBar { get; set; }
        public VDrawI5.VdConstUCSIcon ShowWCSAxis { get; set; } = VDrawI5.VdConstUCSIcon.UCSICON_Show;
        public VdFrameDisplay DisplayFrames { get; set; }
        public bool StatusBar { get; set; } = true;
        public bool StatusBarOptionGrid { get; set; }
        public bool StatusBarOptionOrtho { get; set; }
        public bool StatusBarOptionOsnap { get; set; }
        public bool StatusBarOptionSnap { get; set; }
        public bool StatusBarPaper { get; set; }
        public bool EnableAutoGripOn { get; set; }
        public bool EnableProgressBar { get; set; }
        public bool EnableToolTips { get; set; }
        /// <summary>The last mouse position in drawing coordinates.</summary>
        public object CursorPos { get { return mCursor.ToArray(); } }

        public void Redraw() { Invalidate(); }

        public void SetProgressBarPercent(double percent)
        {
            short cancel = 0;
            if (EnableProgressBar && ProgressBarPercent != null) ProgressBarPercent((short)percent, ref cancel);
        }

        /// <summary>Starts a timer that raises Timer(id) every interval; a nonzero Cancel from the handler stops it.</summary>
        public void SetTimer(int id, int interval)
        {
            KillTimer(id);
            System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = Math.Max(1, interval) };
            t.Tick += delegate
            {
                short cancel = 0;
                if (Timer != null) Timer(id, ref cancel);
                if (cancel != 0) KillTimer(id);
            };
            mTimers[id] = t;
            t.Start();
        }

        public void KillTimer(int id)
        {
            System.Windows.Forms.Timer t;
            if (mTimers.TryGetValue(id, out t)) { t.Dispose(); mTimers.Remove(id); }
        }

        /// <summary>The stand-in runs no commands of its own: every command string is refused.</summary>
        public bool PostCommandString(string command) { return false; }

        internal double PixelSizeValue { get { return mDoc.ViewSize / Math.Max(1, ClientSize.Height); } }

        internal gPoint PixelToView(double x, double y)
        {
            double ps = PixelSizeValue;
            return new gPoint(mDoc.ViewCenter.x + (x - ClientSize.Width / 2.0) * ps, mDoc.ViewCenter.y - (y - ClientSize.Height / 2.0) * ps, 0);
        }

        internal PointF ViewToPixel(gPoint p)
        {
            double ps = PixelSizeValue;
            return new PointF((float)((p.x - mDoc.ViewCenter.x) / ps + ClientSize.Width / 2.0), (float)(ClientSize.Height / 2.0 - (p.y - mDoc.ViewCenter.y) / ps));
        }

        /// <summary>Centres the view on the box and makes its larger side fit, with a margin.</summary>
        internal void ZoomTo(Box b)
        {
            if (b == null || b.IsEmpty) return;
            mDoc.ViewCenter = new gPoint((b.Min.x + b.Max.x) / 2, (b.Min.y + b.Max.y) / 2, 0);
            double aspect = ClientSize.Height > 0 ? (double)ClientSize.Width / ClientSize.Height : 1;
            mDoc.ViewSize = Math.Max(1e-9, Math.Max(b.Max.y - b.Min.y, (b.Max.x - b.Min.x) / aspect) * 1.1);
            Invalidate();
        }

        private static short Buttons(MouseButtons b) { return (short)(((b & MouseButtons.Left) != 0 ? 1 : 0) | ((b & MouseButtons.Right) != 0 ? 2 : 0) | ((b & MouseButtons.Middle) != 0 ? 4 : 0)); }
        private static short ShiftState() { Keys k = ModifierKeys; return (short)(((k & Keys.Shift) != 0 ? 1 : 0) | ((k & Keys.Control) != 0 ? 2 : 0) | ((k & Keys.Alt) != 0 ? 4 : 0)); }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            gPoint p = PixelToView(e.X, e.Y);
            if (MouseDown != null) MouseDown(Buttons(e.Button), ShiftState(), p.x, p.y);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            mCursor = PixelToView(e.X, e.Y);
            string s = string.Format(CultureInfo.InvariantCulture, "{0:0.0000}, {1:0.0000}", mCursor.x, mCursor.y);
            if (ChangeCoord != null) ChangeCoord(0, mCursor.x, mCursor.y, 0, ref s);
            if (MouseMove != null) MouseMove(Buttons(e.Button), ShiftState(), mCursor.x, mCursor.y);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            gPoint p = PixelToView(e.X, e.Y);
            if (MouseUp != null) MouseUp(Buttons(e.Button), ShiftState(), p.x, p.y);
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (DblClick != null) DblClick();
        }

        protected override bool IsInputKey(Keys keyData) { return true; }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            short code = (short)e.KeyCode;
            if (KeyDown != null) KeyDown(ref code, ShiftState());
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            ViewPainter.Paint(e.Graphics, mDoc);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (int id in mTimers.Keys.ToList()) KillTimer(id);
            base.Dispose(disposing);
        }
    }

    /// <summary>Draws the outlines of the shown model figures in their colours.</summary>
    internal static class ViewPainter
    {
        public static void Paint(Graphics g, DocumentCom doc)
        {
            g.Clear(doc.BkColor.SystemColor);
            foreach (vdFigure f in doc.M.Entities.Where(DocumentCom.IsShown))
            {
                MiviTro.Professional.vdObjects.vdColor c = f.PenColor.ByLayer && f.Layer != null ? f.Layer.PenColor : f.PenColor;
                PointF[] pts = f.Outline().Select(doc.Ctrl.ViewToPixel).ToArray();
                using (Pen pen = new Pen(c.ByLayer || c.ByBlock ? Color.White : c.SystemColor))
                {
                    if (pts.Length > 1) g.DrawLines(pen, pts);
                    else if (pts.Length == 1) g.DrawRectangle(pen, pts[0].X, pts[0].Y, 1, 1);
                }
            }
        }
    }

    internal class RenderCom : VDrawI5.vdRender
    {
        private readonly VdProControl mCtrl;
        public RenderCom(VdProControl ctrl) { mCtrl = ctrl; }
        public double PixelSize { get { return mCtrl.PixelSizeValue; } }
        public void PixelToView(int x, int y, ref double vx, ref double vy) { gPoint p = mCtrl.PixelToView(x, y); vx = p.x; vy = p.y; }
        public void ViewToPixel(double vx, double vy, ref int x, ref int y) { PointF p = mCtrl.ViewToPixel(new gPoint(vx, vy, 0)); x = (int)Math.Round(p.X); y = (int)Math.Round(p.Y); }
    }

    internal class ActionsCom : VDrawI5.vdActions
    {
        public bool DisableUndoWrite { get; set; }
        public bool EnableAutoFocus { get; set; } = true;
    }
}
