namespace vDrawUICtrl
{
    partial class VDFUICtrl
    {
        /// <summary>
        /// Creates the drawing control, fills the user control with it and routes its eight events to the handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.vdProControl1 = new VdProControl.VdProControl();
            this.SuspendLayout();
            this.vdProControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vdProControl1.Name = "vdProControl1";
            this.vdProControl1.MouseDown += new VdProControl.MouseEventHandler(this.vdProControl1_MouseDown);
            this.vdProControl1.MouseMove += new VdProControl.MouseEventHandler(this.vdProControl1_MouseMove);
            this.vdProControl1.MouseUp += new VdProControl.MouseEventHandler(this.vdProControl1_MouseUp);
            this.vdProControl1.KeyDown += new VdProControl.KeyDownEventHandler(this.vdProControl1_KeyDown);
            this.vdProControl1.DblClick += new VdProControl.DblClickEventHandler(this.vdProControl1_DblClick);
            this.vdProControl1.Timer += new VdProControl.TimerEventHandler(this.vdProControl1_Timer);
            this.vdProControl1.ChangeCoord += new VdProControl.ChangeCoordEventHandler(this.vdProControl1_ChangeCoord);
            this.vdProControl1.ProgressBarPercent += new VdProControl.ProgressBarPercentEventHandler(this.vdProControl1_ProgressBarPercent);
            this.Controls.Add(this.vdProControl1);
            this.Name = "VDFUICtrl";
            this.Size = new System.Drawing.Size(400, 300);
            this.ResumeLayout(false);
        }
    }
}
