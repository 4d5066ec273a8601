/*
 * Declares a message ID constant and a P/Invoke binding to the Win32 SendMessage function, with
 * pointer-sized wParam and lParam, so that the control can send its own message to a window
 * handle.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.VectorObjects;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.ActionUtilities;
using MiviTro.Professional.ActionUtilities.ManagementUtilities;
using MiviTro.Professional.Dialogs;
using MiviTro.Professional.Utilities;
using MiviTro.Serialize;
using MiviTro.FileIO;
using MiviTro.Professional.Constants;
using MiviTro.Professional.Control;
using MiviTro.Geometry.gHatch;
using MiviTro.Generics;
using MiviTro.Professional.vdBuilders;
using MiviTro.Professional.ModelReferenceCheckers;
using MiviTro.Professional.vdBlockControlEditor;
using MiviTro.Render;

namespace vDrawUICtrl
{
    public class VDFMessageMgr
    {
        public const int MWM_VDF_MESSAGEID = 0x4130;

        /// <summary>
        /// SendMessage is synchronous: it does not return until the target window procedure has
        /// handled the message, and its return value is that procedure's result.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        public static extern int SendMessage(
            IntPtr hwnd, // HWND
            int msg, // UINT message
            IntPtr wParam, // WPARAM
            IntPtr lParam // LPARAM
            );
    }
}
