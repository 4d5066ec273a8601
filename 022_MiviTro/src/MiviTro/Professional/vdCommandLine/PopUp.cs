/*
 * Shows a popup that suggests commands from the owning vdCommandLine while the user types.
 * Initialize binds the owner and loads icons keyed by command name. ShowPopupForm starts a short
 * timer, and its tick filters the commands by mUserString, sizes the form, places it above the
 * owner's UserText box, shows it and gives focus back to the text box. Arrow keys passed to
 * Keypressed move the selection, and each selection is copied into the text box. A double-click
 * hides the popup through a second timer and posts an Enter key-down to the text box.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using MiviTro.WinMessages;
using MiviTro.Professional.Constants;
using MiviTro.Serialize;
using MiviTro.Generics;

namespace MiviTro.Professional.vdCommandLine
{
    internal partial class PopUp : Form
    {
        #region Private Variables

        /// <summary>
        /// Windows key-down message id; list_DoubleClick posts it with wParam 13, the Enter key
        /// code, to the owner's text box.
        /// </summary>
        private const int WM_KEYDOWN = 0x0100;

        /// <summary>
        /// Owner set by Initialize and cleared by Unitialize; most methods return early while it is
        /// null.
        /// </summary>
        private vdCommandLine mCommandLine = null;
        /// <summary>
        /// Number of items added by the last FillCommands; FixFormSize uses it for the height.
        /// </summary>
        private int mCommandCount;
        /// <summary>
        /// Filter text, lowercased by FillCommands; an empty string matches every command because
        /// Contains("") is true.
        /// </summary>
        internal string mUserString = "";
        /// <summary>
        /// Icons keyed by MainCommand; list_DrawItem finds an item's icon by looking up the item
        /// text as the key.
        /// </summary>
        private ImageList mIcons = null;
        /// <summary>
        /// Index of the highlighted row, or -1 for none; FillCommands resets it after refilling.
        /// </summary>
        private int mSelected = -1;
        /// <summary>
        /// Pixels kept above and below each item's text, so an item is font height plus twice this
        /// value.
        /// </summary>
        private int mMargin = 2;

        /// <summary>
        /// Set by the show tick and cleared by the hide tick; isFormVisible also requires Visible.
        /// </summary>
        private bool isShown = false;
        /// <summary>
        /// Guards the show-timer subscription so mTimer_Tick is attached at most once.
        /// </summary>
        private bool mEventLoaded = false;
        
        #endregion

        #region Internal Variables

        /// <summary>
        /// Chooses the border in Initialize, and 32 rather than 4 extra pixels of height in
        /// FixFormSize.
        /// </summary>
        internal bool mShowPopupFormPerigram = true;
        internal bool mPopupFormShowIcons = true;
        internal SolidBrush mPopupBackColor = new SolidBrush(Color.White);
        internal SolidBrush mPopuphighlightColor = new SolidBrush(SystemColors.Highlight);
        internal int mMaxNumberOfCommandsShown = 10;
        /// <summary>
        /// A value below 1 makes FixFormSize size the form to the widest command name instead.
        /// </summary>
        internal int mPopupFormWidth = 250;
        /// <summary>
        /// Initialize assigns this to the list, while DrawItem, MeasureItem and CalculateWidth read
        /// it directly.
        /// </summary>
        internal Font mPopupFormFont = new Font("Microsoft Sans Serif", 12, FontStyle.Regular);
        /// <summary>
        /// Both timers run at mInterval milliseconds, so showing and hiding happen on a later tick
        /// of the message loop rather than inside the caller.
        /// </summary>
        private System.Windows.Forms.Timer mShowTimer = new System.Windows.Forms.Timer();
        private System.Windows.Forms.Timer mHideTimer = new System.Windows.Forms.Timer();
        private int mInterval = 50;

        #endregion

        #region Constructor/Destructor

        /// <summary>
        /// Builds only the controls; Initialize must follow before anything can show.
        /// </summary>
        public PopUp()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Internal Functions

        /// <summary>
        /// The owner must be stored before LoadImages, which returns early when no owner is set.
        /// </summary>
        internal void Initialize(vdCommandLine command)
        {
            this.mCommandLine = command;
            this.mHideTimer.Tick += new EventHandler(mHideTimer_Tick);
            this.list.Font = this.mPopupFormFont;
            LoadImages(this.mCommandLine.mcommands);
            this.Text = GlobalizedDictionary.Dictionary["Commands"];
            if (mShowPopupFormPerigram)
            {
                this.FormBorderStyle = FormBorderStyle.FixedSingle;
            }
            else
            {
                this.FormBorderStyle = FormBorderStyle.None;
            }
        }

        /// <summary>
        /// Detaching with a new delegate instance works because delegates compare equal when target
        /// and method match.
        /// </summary>
        internal void Unitialize()
        {
            this.mCommandLine = null;
            this.mHideTimer.Tick -= new EventHandler(mHideTimer_Tick);
            // The show timer handler is only attached once ShowPopupForm runs, so it is
            // detached only if that happened.
            if (mEventLoaded)
            {
                this.mShowTimer.Tick -= new System.EventHandler(this.mTimer_Tick);
                this.mEventLoaded = false;
            }
            if (mIcons != null)
            {
                this.mIcons.Images.Clear();
            }
            this.mIcons = null;
        }

        /// <summary>
        /// Moves the selection with wrap-around; for example, with 3 items, Up from 0 gives -1,
        /// which wraps to 2, and Down from 2 gives 3, which wraps to 0. Setting SelectedIndex
        /// raises list_SelectedIndexChanged, and keys other than Up and Down are ignored.
        /// </summary>
        internal void Keypressed(int Keycode)
        {
            if (list.Items.Count == 0)
                return;
            if (Keycode == (int)Keys.Up)
            {
                this.mSelected--;
                if (this.mSelected < 0)
                {
                    this.mSelected = list.Items.Count - 1;
                }
                this.list.SelectedIndex = this.mSelected;
                this.list.Refresh();
            }
            else if (Keycode == (int)Keys.Down)
            {
                this.mSelected++;
                if (this.mSelected > list.Items.Count - 1)
                {
                    this.mSelected = 0;
                }
                this.list.SelectedIndex = this.mSelected;
                this.list.Refresh();
            }
        }

        /// <summary>
        /// A null or empty list drops the image list; otherwise the list is rebuilt from scratch,
        /// adding only commands that have an Icon.
        /// </summary>
        internal void LoadImages(vdArray<vdCommandLine.Command> commands)
        {
            if (this.mCommandLine == null)
                return;
            if (!this.mCommandLine.mEnablePopupForm)
                return;
            if (commands == null)
            {
                if (this.mIcons != null)
                    this.mIcons.Images.Clear();
                this.mIcons = null;
                return;
            }
            if (commands.Count == 0)
            {
                if (this.mIcons != null)
                    this.mIcons.Images.Clear();
                this.mIcons = null;
                return;
            }
            if (this.mIcons == null)
                this.mIcons = new ImageList();
            this.mIcons.Images.Clear();
            foreach (vdCommandLine.Command cmd in commands)
            {
                if (cmd.Icon != null)
                    this.mIcons.Images.Add(cmd.MainCommand, cmd.Icon);
            }
        }

        /// <summary>
        /// Delegates only when the owner's list is empty, which clears the icons; a non-empty list
        /// leaves the current icons as they are.
        /// </summary>
        internal void LoadImages()
        {
            if (this.mCommandLine == null)
                return;
            if (!this.mCommandLine.mEnablePopupForm)
                return;
            if (mCommandLine.mcommands == null)
                return;
            if (mCommandLine.mcommands.Count == 0)
            {
                LoadImages(mCommandLine.mcommands);
            }
        }

        /// <summary>
        /// Widest MainCommand over all commands, not just the filtered ones, plus 30 pixels; a
        /// widest text of 180.4 gives 210.
        /// </summary>
        private int CalculateWidth()
        {
            float myWidth = 0;
            Graphics g = this.list.CreateGraphics();
            foreach (vdCommandLine.Command mcommand in this.mCommandLine.mcommands)
            {
                float lineWidth = g.MeasureString(mcommand.MainCommand, this.mPopupFormFont).Width;
                myWidth = System.Math.Max(myWidth, lineWidth);
            }
            myWidth += 30;
            return (int)myWidth;
        }

        /// <summary>
        /// Example: with a font height of 19, items are 23 tall; with the border shown, the cap is
        /// 10*23+32 = 262, so 4 matches give a height of 4*23+32 = 124. With no items, the previous
        /// size is kept.
        /// </summary>
        private void FixFormSize()
        {
            if (this.list.Items.Count == 0)
                return;
            int extra = 4;
            if (this.mShowPopupFormPerigram)
                extra = 32;
            int itemheight = this.list.GetItemRectangle(0).Height;
            int height = this.mMaxNumberOfCommandsShown * itemheight + extra;
            this.Height = Math.Min(this.mCommandCount * itemheight + extra, height);
            int width = this.mPopupFormWidth;
            if (this.mPopupFormWidth < 1)
                width = CalculateWidth();
            this.Width = width;
            // Placement depends on Height, so it is recomputed after resizing.
            CalculateFormInsertionPoint();
        }

        private void AddCommandToList(vdCommandLine.Command command)
        {
            this.list.Items.Add(command.MainCommand);
            this.mCommandCount++;
        }

        /// <summary>
        /// Case-insensitive substring match on MainCommand, falling back to the shortcuts; the
        /// break adds a command at most once even when several shortcuts match.
        /// </summary>
        internal void FillCommands()
        {
            if (this.mCommandLine == null)
                return;
            if (this.mCommandLine.mcommands == null)
                return;
            this.list.Items.Clear();
            this.mSelected = -1;
            this.mCommandCount = 0;
            this.mUserString = mUserString.ToLower();
            foreach (vdCommandLine.Command c in this.mCommandLine.mcommands)
            {
                if (c.MainCommand.ToLower().Contains(mUserString))
                {
                    AddCommandToList(c);
                }
                else
                {
                    foreach (string shortcut in c.ShortCuts)
                    {
                        if (shortcut.ToLower().Contains(mUserString))
                        {
                            AddCommandToList(c);
                            break;
                        }
                    }
                }
            }
            this.FixFormSize();
        }

        internal bool isFormVisible()
        {
            return (isShown && this.Visible);
        }

        /// <summary>
        /// Returns without showing when the popup is disabled or the owner has no commands;
        /// otherwise the actual work is done in mTimer_Tick.
        /// </summary>
        internal void ShowPopupForm()
        {
            if (this.mCommandLine == null)
                return;
            if (!this.mCommandLine.mEnablePopupForm)
                return;
            if (this.mCommandLine.mcommands.Count == 0)
                return;

            this.mShowTimer.Interval = this.mInterval;
            if (!this.mEventLoaded)
            {
                this.mShowTimer.Tick += new System.EventHandler(this.mTimer_Tick);
                this.mEventLoaded = true;
            }
            this.mShowTimer.Enabled = true;
        }

        /// <summary>
        /// Puts the form's top-left corner Height+15 pixels above the text box's top-left, in
        /// screen coordinates, so the popup sits over the box.
        /// </summary>
        private void CalculateFormInsertionPoint()
        {
            Point pt = new Point();
            if (this.mCommandLine == null)
                return;
            pt = this.mCommandLine.UserText.PointToScreen(new Point(0, -this.Height - 15));
            this.Location = pt;
        }

        #endregion

        #region Private Functions

        /// <summary>
        /// The timer stays enabled after showing, so the next tick finds the form visible and stops
        /// the timer. Focus and a caret at the end of the text are restored so typing continues in
        /// the box.
        /// </summary>
        private void mTimer_Tick(object sender, EventArgs e)
        {
            if (this.Visible)
            {
                this.mShowTimer.Enabled = false;
                return;
            }
            FillCommands();
            CalculateFormInsertionPoint();
            this.TopMost = true;
            this.BringToFront();
            Visible = true;
            isShown = true;
            this.mCommandLine.UserText.Focus();
            this.mCommandLine.UserText.SelectionStart = this.mCommandLine.UserText.Text.Length;
            this.mCommandLine.UserText.SelectionLength = 0;
        }

        /// <summary>
        /// One-shot: the timer disables itself on its first tick.
        /// </summary>
        private void mHideTimer_Tick(object sender, EventArgs e)
        {
            this.mHideTimer.Enabled = false;
            this.Hide();
            isShown = false;
        }

        /// <summary>
        /// Hides the popup only when it is showing, after one mInterval.
        /// </summary>
        internal void HidePopup()
        {
            if (this.isFormVisible())
            {
                this.mHideTimer.Interval = mInterval;
                this.mHideTimer.Enabled = true;
            }
        }

        /// <summary>
        /// Null or blank items are ignored. mUseTextChanged is false while the text box is
        /// rewritten and is set back to true afterwards.
        /// </summary>
        private void list_SelectedIndexChanged(object sender, EventArgs e)
        {
            string selectedcommand = this.list.SelectedItem as string;
            if (selectedcommand == null)
                return;
            selectedcommand = selectedcommand.Trim();
            if (selectedcommand == "")
                return;
            this.mSelected = this.list.SelectedIndex;
            this.mCommandLine.mUseTextChanged = false;
            this.mCommandLine.UserText.Text = selectedcommand;
            this.mCommandLine.UserText.Focus();
            this.mCommandLine.UserText.SelectionStart = this.mCommandLine.UserText.Text.Length;
            this.mCommandLine.UserText.SelectionLength = 0;
            this.mCommandLine.mUseTextChanged = true;
        }

        /// <summary>
        /// PostMessage queues the Enter key-down, so the text box handles it after this handler
        /// returns and focus has moved to the box.
        /// </summary>
        private void list_DoubleClick(object sender, EventArgs e)
        {
            this.HidePopup();
            this.mCommandLine.UserText.Focus();
            MessageManager.PostMessage(this.mCommandLine.UserText.Handle, WM_KEYDOWN, new IntPtr(13), IntPtr.Zero);	
        }

        /// <summary>
        /// When icons are on, the text starts 20 pixels in, leaving room for the icon drawn at x+2.
        /// The selected row is filled with the highlight brush and drawn in white; other rows get
        /// the back color and black text. An index below 0 draws nothing.
        /// </summary>
        private void list_DrawItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0)
                return;
            Rectangle rec;
            if (this.mPopupFormShowIcons)
                rec = new Rectangle(e.Bounds.Left + 20, e.Bounds.Top + mMargin, e.Bounds.Width, e.Bounds.Height - 2 * mMargin);
            else
                rec = new Rectangle(e.Bounds.Left , e.Bounds.Top + mMargin, e.Bounds.Width, e.Bounds.Height - 2 * mMargin);
            bool isSelectedItem = (e.Index == this.list.SelectedIndex);
            Brush b = Brushes.Black;
            if (isSelectedItem)
            {
                e.Graphics.FillRectangle(this.mPopuphighlightColor,
                    new Rectangle(e.Bounds.Location.X, e.Bounds.Location.Y, e.Bounds.Width, e.Bounds.Height));
                b = Brushes.White;
            }
            else
            {
                e.Graphics.FillRectangle(this.mPopupBackColor,
                    new Rectangle(e.Bounds.Location.X, e.Bounds.Location.Y, e.Bounds.Width, e.Bounds.Height));
            }
            string textstr = this.list.Items[e.Index] as string;
            if ((this.mPopupFormShowIcons)&&(this.mIcons!=null))
            {
                if (this.mIcons.Images.Count != 0)
                {
                    int index = this.mIcons.Images.IndexOfKey(textstr);
                    if (index != -1)
                        e.Graphics.DrawImage(this.mIcons.Images[index],
                            new Point(e.Bounds.Location.X + 2, e.Bounds.Location.Y + mMargin + 1));
                }
            }
            e.Graphics.DrawString(textstr, this.mPopupFormFont, b, rec);
        }

        /// <summary>
        /// The designer sets the list to OwnerDrawVariable, so this supplies each item's height.
        /// </summary>
        private void list_MeasureItem(object sender, MeasureItemEventArgs e)
        {
            e.ItemHeight = this.mPopupFormFont.Height + mMargin * 2;
        }

        #endregion

    }
}
