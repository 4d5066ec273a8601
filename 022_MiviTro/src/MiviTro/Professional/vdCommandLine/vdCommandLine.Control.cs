using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MiviTro.Generics;

namespace MiviTro.Professional.vdCommandLine
{
    /// <summary>
    /// A command line: the user types in the text box, the popup lists the loaded commands whose name or
    /// shortcut contains the typed text, and Enter runs the command (CommandExecute) or, when the text is no
    /// loaded command, hands the text to the host (UserTextEnterPressed).
    /// </summary>
    public class vdCommandLine : UserControl, IvdCommandLine
    {
        /// <summary>
        /// A loadable command: its name, the shortcuts that also call it, and an optional icon for the popup.
        /// </summary>
        public class Command
        {
            public string MainCommand;
            public string[] ShortCuts = new string[0];
            public Image Icon;
        }

        internal vdArray<Command> mcommands = new vdArray<Command>();
        internal bool mEnablePopupForm = true;
        internal bool mUseTextChanged = true;
        internal vdUserTextBox UserText;
        private readonly TextBox mHistory;
        private readonly PopUp mPopup = new PopUp();
        private object mDocument;

        public event CommandExecuteEventHandler CommandExecute;
        public event UserTextEnterPressedEventHandler UserTextEnterPressed;

        public vdCommandLine()
        {
            mHistory = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Fill, TabStop = false };
            UserText = new vdUserTextBox { Dock = DockStyle.Bottom };
            UserText.TextChanged += UserText_TextChanged;
            UserText.KeyDown += UserText_KeyDown;
            Controls.Add(mHistory);
            Controls.Add(UserText);
            Size = new Size(400, 80);
            mPopup.Initialize(this);
        }

        public void SelectDocument(object Document) { mDocument = Document; }

        public object GetSelectedDocument() { return mDocument; }

        /// <summary>
        /// Reads the commands file: one command a line, its name then its shortcuts, separated by commas; empty
        /// lines and lines starting with ';' are skipped. False when the file is missing.
        /// </summary>
        public bool LoadCommands(string path, string filename)
        {
            string file = Path.Combine(path ?? "", filename ?? "");
            if (!File.Exists(file)) return false;
            mcommands = new vdArray<Command>();
            foreach (string line in File.ReadAllLines(file))
            {
                string text = line.Trim();
                if (text.Length == 0 || text.StartsWith(";")) continue;
                string[] parts = Array.ConvertAll(text.Split(','), p => p.Trim());
                mcommands.Add(new Command { MainCommand = parts[0], ShortCuts = parts.Skip(1).Where(s => s.Length > 0).ToArray() });
            }
            mPopup.LoadImages(mcommands);
            return true;
        }

        public void UnLoadCommands()
        {
            mcommands = new vdArray<Command>();
            mPopup.LoadImages(mcommands);
            mPopup.HidePopup();
        }

        /// <summary>Runs the command after the current message is handled.</summary>
        public void PostExecuteCommand(string command)
        {
            if (IsHandleCreated) BeginInvoke(new MethodInvoker(delegate { ExecuteCommand(command); }));
            else ExecuteCommand(command);
        }

        /// <summary>Raises CommandExecute with the command's main name when the text names a loaded command or a shortcut.</summary>
        public void ExecuteCommand(string command)
        {
            Command cmd = FindCommand(command);
            bool success = false;
            if (CommandExecute != null) CommandExecute(cmd != null ? cmd.MainCommand : command, false, ref success);
        }

        /// <summary>A key pressed elsewhere (e.g. in the drawing) acts as if typed in the command line.</summary>
        public void ProcessKeyDownMessage(int KeyCode)
        {
            Keys key = (Keys)KeyCode;
            if (HandleKey(key)) return;
            if (key == Keys.Back && UserText.Text.Length > 0) UserText.Text = UserText.Text.Substring(0, UserText.Text.Length - 1);
            char c = key >= Keys.A && key <= Keys.Z ? (char)('a' + (key - Keys.A))
                : key >= Keys.D0 && key <= Keys.D9 ? (char)('0' + (key - Keys.D0))
                : key == Keys.Space ? ' ' : key == Keys.OemPeriod ? '.' : key == Keys.Oemcomma ? ',' : key == Keys.OemMinus ? '-' : '\0';
            if (c != '\0') UserText.AppendText(c.ToString());
            UserText.Focus();
        }

        private Command FindCommand(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            return mcommands.Find(c => string.Equals(c.MainCommand, text, StringComparison.OrdinalIgnoreCase)
                || Array.Exists(c.ShortCuts, s => string.Equals(s, text, StringComparison.OrdinalIgnoreCase)));
        }

        /// <summary>Enter, Escape, Up and Down; true when the key was one of them.</summary>
        private bool HandleKey(Keys key)
        {
            switch (key)
            {
                case Keys.Enter: EnterPressed(); return true;
                case Keys.Escape: mPopup.HidePopup(); SetText(""); return true;
                case Keys.Up:
                case Keys.Down: if (mPopup.isFormVisible()) mPopup.Keypressed((int)key); return true;
                default: return false;
            }
        }

        private void SetText(string text)
        {
            mUseTextChanged = false;
            UserText.Text = text;
            mUseTextChanged = true;
        }

        private void EnterPressed()
        {
            string text = UserText.Text.Trim();
            mPopup.HidePopup();
            SetText("");
            if (text.Length == 0) return;
            mHistory.AppendText((mHistory.TextLength > 0 ? Environment.NewLine : "") + text);
            Command cmd = FindCommand(text);
            if (cmd != null)
            {
                ExecuteCommand(cmd.MainCommand);
                return;
            }
            if (UserTextEnterPressed != null) UserTextEnterPressed(this, new UserTextEnterPressedEventArgs { UsertText = text });
        }

        private void UserText_KeyDown(object sender, KeyEventArgs e)
        {
            if (HandleKey(e.KeyCode)) e.Handled = e.SuppressKeyPress = true;
        }

        /// <summary>Typing fills the popup with the matching commands and shows it; an empty box hides it.</summary>
        private void UserText_TextChanged(object sender, EventArgs e)
        {
            if (!mUseTextChanged) return;
            mPopup.mUserString = UserText.Text;
            if (UserText.Text.Length == 0) mPopup.HidePopup();
            else if (mPopup.isFormVisible()) mPopup.FillCommands();
            else mPopup.ShowPopupForm();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                mPopup.Unitialize();
                mPopup.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
