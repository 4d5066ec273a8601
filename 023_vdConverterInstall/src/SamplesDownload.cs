using System;
using System.Drawing;
using System.Windows.Forms;

namespace vdConverterInstall
{
	/// <summary>
	/// Shown at the end of a developer install: tells that the samples are not part of this
	/// setup and can be downloaded. The Close button ends the dialog.
	/// </summary>
	public class SamplesDownload : Form
	{
		private Label labelInfo;
		private Button buttonClose;

		public SamplesDownload()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.labelInfo = new Label();
			this.buttonClose = new Button();
			this.SuspendLayout();
			this.labelInfo.Location = new Point(12, 12);
			this.labelInfo.Size = new Size(360, 60);
			this.labelInfo.Text = "The MiviTro samples are not installed by this setup.\nThey can be downloaded from the MiviTro web site.";
			this.buttonClose.Location = new Point(297, 80);
			this.buttonClose.Size = new Size(75, 23);
			this.buttonClose.Text = "Close";
			this.buttonClose.DialogResult = DialogResult.OK;
			this.AcceptButton = this.buttonClose;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new Size(384, 115);
			this.Controls.Add(this.labelInfo);
			this.Controls.Add(this.buttonClose);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "MiviTro Samples";
			this.ResumeLayout(false);
		}
	}
}
