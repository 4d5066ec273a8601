using System.Windows.Forms;

namespace MiviTro.Professional.vdCommandLine
{
    //ignores the Enter and Escape characters sent to the text box
    class vdUserTextBox : TextBox
    {
        private const int WM_CHAR = 0x0102;

        /// <summary>
        /// Drops WM_CHAR messages for Enter and Escape that are sent to this box, so they add no
        /// characters and cause no beep. Key-down messages still get through.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if ((m.HWnd == Handle)&&(m.Msg == WM_CHAR))
            {
                if ((m.WParam.ToInt32() == 13) || (m.WParam.ToInt32() == (int)Keys.Escape))
                {
                    return;
                }
            }
            base.WndProc(ref m);
        }
    }
}
