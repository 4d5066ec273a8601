/*
 * Starts the conversion dialog from positional command-line arguments: a caller window handle, an
 * application path and a trial flag. Any exception during parsing or while the dialog runs sends
 * the custom message with wParam 1 to that caller handle.
 */
using System;
using System.Windows.Forms;

namespace Norbevia.Hub.Service
{
    static class Program
    {
        /// <summary>
        /// 해당 애플리케이션의 주 진입점입니다.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            int iCount = 0;

            IntPtr CallHwnd = IntPtr.Zero;
            string AppPath = string.Empty;
            bool IsTrial = false;

            try
            {
                // Arguments beyond the third are ignored and missing ones keep their defaults, so
                // a lone "1234" leaves AppPath empty and IsTrial false.
                foreach (string args1 in args)
                {
                    if (iCount == 0)
                        CallHwnd = (IntPtr)int.Parse(args1);
                    if (iCount == 1)
                         AppPath = args1;
                    if (iCount==2)
                        IsTrial= (args1=="yes") ? true : false ; 

                    ++iCount;
                }

                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new MainConvertDlg("s2k", IsTrial ) { AppFilePth = AppPath, m_Hwnd = CallHwnd,JalnodexFilePath=System.IO.Path.Combine(Application.StartupPath, "Test1.jalnodex") });
               
            }
            catch
            {
                IntPtr wparam = (IntPtr)1;
                MessageMgr.SendMessage(CallHwnd, MessageMgr.MWM_MESSAGEID, wparam, IntPtr.Zero);
            }
        }
    }
}
