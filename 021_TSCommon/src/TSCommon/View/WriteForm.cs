using System.Drawing;
using System.Windows.Forms;

namespace TSCommon.View
{
    /// <summary>
    /// Progress window for writing members: the caption names the step, the bar runs from 0 to
    /// the member count.
    /// </summary>
    public class WriteForm : Form
    {
        private ProgressBar m_Bar;

        public WriteForm(int max, string caption)
        {
            this.Text = caption;
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ShowInTaskbar = false;
            this.ClientSize = new Size(320, 40);

            m_Bar = new ProgressBar();
            m_Bar.Dock = DockStyle.Fill;
            m_Bar.Minimum = 0;
            m_Bar.Maximum = max;
            this.Controls.Add(m_Bar);
        }

        public void setPos(int pos)
        {
            m_Bar.Value = pos;
            m_Bar.Refresh();
        }
    }
}
