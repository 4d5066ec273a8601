/*
 * Wraps the Win32 SendMessage call and holds the custom message ID sent back to a caller window.
 */
using System;
using System.Runtime.InteropServices;

namespace Norbevia.Hub.Service
{
    public class MessageMgr
    {
        public const int MWM_MESSAGEID = 16688;

        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        public static extern int SendMessage(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam);
    }

}
