/*
 * A fixed, centred tool window with no taskbar entry that shows one line of status text; each
 * OutputString call replaces the text.
 */
using System.Drawing;
using System.Windows.Forms;

namespace TSCommon.View
{
    /// <summary>
    /// Small window that shows which step of a model read is running.
    /// </summary>
    public class OutputStateForm : Form
    {
        private Label m_Label;

        public OutputStateForm()
        {
            this.Text = "Tekla";
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ShowInTaskbar = false;
            this.ClientSize = new Size(320, 60);

            m_Label = new Label();
            m_Label.Dock = DockStyle.Fill;
            m_Label.TextAlign = ContentAlignment.MiddleCenter;
            this.Controls.Add(m_Label);
        }

        public void OutputString(string text)
        {
            m_Label.Text = text;
            // Refresh repaints the label at once, so the new step shows even while the caller
            // keeps the UI thread busy.
            m_Label.Refresh();
        }
    }
}
