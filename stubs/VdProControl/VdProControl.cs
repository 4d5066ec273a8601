// Stand-in for the drawing engine's control (VdProControl.VdProControl): a plain WinForms control over one
// in-memory document. It paints the figures' outlines and texts, turns mouse, key and timer events into the
// engine's events with drawing coordinates, waits for picked points when a command asks for one (Escape cancels),
// and runs simple commands.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using MiviTro.Geometry;
using MiviTro.Professional.vdPrimaries;
using M = MiviTro.Professional.vdFigures;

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
        internal readonly CommandCom Command;
        private readonly Dictionary<int, System.Windows.Forms.Timer> mTimers = new Dictionary<int, System.Windows.Forms.Timer>();
        private int mLoops;
        private bool mWaiting;
        private gPoint mPicked, mCursor = new gPoint();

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

        /// <summary>Queues a command by name (line, circle, rect, erase, zoom, regen, undo, redo); false for a name it does not know.</summary>
        public bool PostCommandString(string command)
        {
            string[] words = (command ?? "").Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0 || !Command.Knows(words[0])) return false;
            BeginInvoke(new MethodInvoker(delegate { Command.Run(words); }));
            return true;
        }

        internal int Loops { get { return mLoops; } }

        /// <summary>Waits for the user to pick a point with the left button; null when cancelled or nobody can pick.</summary>
        internal gPoint WaitPoint()
        {
            if (!IsHandleCreated || !Visible) return null;
            mLoops++;
            mWaiting = true;
            mPicked = null;
            try { while (mWaiting && !IsDisposed) { Application.DoEvents(); Thread.Sleep(10); } }
            finally { mLoops--; mWaiting = false; }
            return mPicked;
        }

        internal void CancelWait() { mWaiting = false; }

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
            if (mWaiting && e.Button == MouseButtons.Left) { mPicked = p; mWaiting = false; return; }
            if (MouseDown != null) MouseDown(Buttons(e.Button), ShiftState(), p.x, p.y);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            mCursor = PixelToView(e.X, e.Y);
            string s = string.Format(CultureInfo.InvariantCulture, "{0:0.0000}, {1:0.0000}", mCursor.x, mCursor.y);
            if (ChangeCoord != null) ChangeCoord(0, mCursor.x, mCursor.y, 0, ref s);
            if (MouseMove != null) MouseMove(Buttons(e.Button), ShiftState(), mCursor.x, mCursor.y);
            if (StatusBar) Invalidate(new Rectangle(0, ClientSize.Height - 20, ClientSize.Width, 20));
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            gPoint p = PixelToView(e.X, e.Y);
            if (MouseUp != null) MouseUp(Buttons(e.Button), ShiftState(), p.x, p.y);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            mDoc.ViewSize *= e.Delta > 0 ? 0.8 : 1.25;
            Invalidate();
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
            ViewPainter.Paint(e.Graphics, mDoc, ClientRectangle, null);
            if (StatusBar)
                e.Graphics.DrawString(string.Format(CultureInfo.InvariantCulture, "{0:0.0000}, {1:0.0000}", mCursor.x, mCursor.y), Font, Brushes.Gray, 2, ClientSize.Height - 18);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (int id in mTimers.Keys.ToList()) KillTimer(id);
            mWaiting = false;
            base.Dispose(disposing);
        }
    }

    /// <summary>Draws the model figures: outlines in their colours, texts, solid fills, highlights and grips.</summary>
    internal static class ViewPainter
    {
        /// <summary>Paints in the control's view, or fitted into the bounds when a paper colour is given.</summary>
        public static void Paint(Graphics g, DocumentCom doc, Rectangle bounds, Color? paper)
        {
            Func<gPoint, PointF> map;
            double pixel;
            if (paper == null)
            {
                g.Clear(doc.BkColor.SystemColor);
                map = doc.Ctrl.ViewToPixel;
                pixel = doc.Ctrl.PixelSizeValue;
            }
            else
            {
                g.FillRectangle(new SolidBrush(paper.Value), bounds);
                Box b = DocumentCom.Extents(doc.M.Entities.Where(DocumentCom.IsShown));
                if (b.IsEmpty) return;
                pixel = Math.Max((b.Max.x - b.Min.x) / Math.Max(1, bounds.Width), (b.Max.y - b.Min.y) / Math.Max(1, bounds.Height));
                pixel = Math.Max(pixel, 1e-12);
                map = p => new PointF((float)(bounds.Left + (p.x - b.Min.x) / pixel), (float)(bounds.Bottom - (p.y - b.Min.y) / pixel));
            }
            g.SmoothingMode = SmoothingMode.AntiAlias;
            Color fallback = paper == null ? Color.White : Color.Black;
            foreach (vdFigure f in doc.M.Entities.Where(DocumentCom.IsShown))
            {
                MiviTro.Professional.vdObjects.vdColor c = f.PenColor.ByLayer && f.Layer != null ? f.Layer.PenColor : f.PenColor;
                Color color = c.ByLayer || c.ByBlock ? fallback : c.SystemColor;
                if (paper != null && color.ToArgb() == Color.White.ToArgb()) color = Color.Black;
                PointF[] pts = f.Outline().Select(map).ToArray();
                M.vdCurve curve = f as M.vdCurve;
                if (curve != null && curve.HatchProperties != null && curve.HatchProperties.FillMode != MiviTro.Professional.Constants.VdConstFill.VdFillModeNone && pts.Length > 2)
                {
                    MiviTro.Professional.vdObjects.vdColor fc = curve.HatchProperties.FillColor;
                    using (Brush br = new SolidBrush(Color.FromArgb(curve.HatchProperties.Solid2dTransparency, fc == null || fc.ByLayer || fc.ByBlock ? color : fc.SystemColor)))
                        g.FillPolygon(br, pts);
                }
                using (Pen pen = new Pen(color))
                {
                    if (f.HighLight == MiviTro.Professional.Constants.VdConstHighLight.VdHightLightDot) pen.DashStyle = DashStyle.Dot;
                    M.vdText t = f as M.vdText;
                    if (t != null) DrawText(g, t, map, pixel, color);
                    else if (pts.Length > 1) g.DrawLines(pen, pts);
                    else if (pts.Length == 1) g.DrawRectangle(pen, pts[0].X, pts[0].Y, 1, 1);
                }
                if (f.ShowGrips && paper == null)
                    foreach (PointF p in f.GripPoints().Select(map)) g.FillRectangle(Brushes.Blue, p.X - 3, p.Y - 3, 6, 6);
            }
        }

        private static void DrawText(Graphics g, M.vdText t, Func<gPoint, PointF> map, double pixel, Color color)
        {
            float size = (float)(t.Height / pixel);
            if (size < 1 || size > 2000) return;
            List<gPoint> box = t.Outline();
            PointF corner = map(box[3]);
            GraphicsState state = g.Save();
            g.TranslateTransform(corner.X, corner.Y);
            g.RotateTransform((float)(-t.Rotation * 180 / Math.PI));
            using (Font font = new Font(FontFamily.GenericSansSerif, size, GraphicsUnit.Pixel))
            using (Brush br = new SolidBrush(color))
                g.DrawString((t.TextString ?? "").Replace("\\P", "\n"), font, br, 0, 0);
            g.Restore(state);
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
