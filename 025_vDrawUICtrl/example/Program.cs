using System;
using System.Windows.Forms;
using MiviTro.Professional.vdCommandLine;
using vDrawUICtrl;

namespace DrawingHost
{
    /// <summary>
    /// Does a host's part: puts the drawing control and the command line on a form, opens the drawing given on
    /// the command line, and hands each command typed in the command line to the drawing control.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            VDFUICtrl drawing = new VDFUICtrl { Dock = DockStyle.Fill };
            vdCommandLine commandLine = new vdCommandLine { Dock = DockStyle.Bottom, Height = 90 };
            Form form = new Form { Text = "Drawing", Width = 800, Height = 600 };
            form.Controls.Add(drawing);
            form.Controls.Add(commandLine);
            commandLine.LoadCommands(AppDomain.CurrentDomain.BaseDirectory, "commands.txt");
            commandLine.CommandExecute += delegate (string name, bool isDefaultImplemented, ref bool success)
            {
                success = drawing.FigUtil().Operator().PostCommandString(name);
            };
            string opened = "";
            if (args.Length > 0 && !drawing.FigUtil().FileOpen(args[0], ref opened))
                MessageBox.Show("Cannot open " + args[0]);
            form.Shown += delegate { drawing.FigUtil().Operator().ZoomAll(); };
            Application.Run(form);
        }
    }
}
