// Stand-in for the Syncfusion grid (Syncfusion.Grid.Windows): a paid library that can't be had here.
// GridControl keeps its cells in a model (row 0 = column headers, column 0 = row headers, rows and
// columns 1..RowCount/ColCount hold data) and shows them in a hosted DataGridView: cells with a
// DataSource or ChoiceList become drop-downs, ReadOnly/Enabled/BackColor/CellTipText are shown. The
// user's edits go back into the model; CurrentCellChanged is raised while the current cell's text
// changes in its editor, CellClick on a click, CurrentCellEditingComplete when an edit ends.
// Only the members the converter dialog (016) calls are here.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms.Grid
{
    public class GridControl : Control, ISupportInitialize
    {
        private readonly DataGridView view;
        private readonly Dictionary<long, GridStyleInfo> cells = new Dictionary<long, GridStyleInfo>();
        private readonly Dictionary<int, GridStyleInfo> rowStyles = new Dictionary<int, GridStyleInfo>();
        private readonly Dictionary<int, GridStyleInfo> colStyles = new Dictionary<int, GridStyleInfo>();
        private readonly HashSet<Control> hookedEditors = new HashSet<Control>();
        private int colCount, rowCount, initDepth;
        private bool syncing, editorStarting;

        public GridControl()
        {
            view = new DataGridView
            {
                Dock = DockStyle.Fill,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false,
                SelectionMode = DataGridViewSelectionMode.CellSelect,
                ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing,
            };
            Controls.Add(view);
            ColWidths = new GridColWidths(this);
            RowStyles = new GridStyleIndexer(i => StyleOf(rowStyles, i, () => SyncRow(i)));
            ColStyles = new GridStyleIndexer(i => StyleOf(colStyles, i, () => SyncCol(i)));
            ColWidthEntries = new GridEntries<GridColWidth>(e => ColWidths[e.Index] = e.Size);
            RowHeightEntries = new GridEntries<GridRowHeight>(e => { if (e.Index == 0) view.ColumnHeadersHeight = Math.Max(4, e.Size); });
            GridCells = new GridEntries<GridCellInfo>(ApplyCellInfo);
            Properties = new GridProperties(this);
            CurrentCell = new GridCurrentCell(this);
            Selections = new GridSelections(this);
            Rows = new GridRows(this);
            Model = new GridModel();

            view.DataError += (s, e) => e.ThrowException = false;
            view.CellBeginEdit += View_CellBeginEdit;
            view.EditingControlShowing += View_EditingControlShowing;
            view.CellValidating += View_CellValidating;
            view.CellValueChanged += View_CellValueChanged;
            view.CellEndEdit += (s, e) => CurrentCellEditingComplete?.Invoke(this, EventArgs.Empty);
            view.CellClick += (s, e) => CellClick?.Invoke(this, new GridCellClickEventArgs(e.RowIndex + 1));
        }

        #region model
        public int ColCount { get { return colCount; } set { colCount = Math.Max(0, value); Trim(); Rebuild(); } }
        public int RowCount { get { return rowCount; } set { rowCount = Math.Max(0, value); Trim(); Rebuild(); } }
        public int DefaultColWidth { get; set; } = 64;
        public bool NumberedRowHeaders { get; set; } = true;
        public GridBorderStyle DefaultGridBorderStyle { get; set; }
        public bool SmartSizeBox { get; set; }
        public GridResizeCellsBehavior ResizeColsBehavior { get; set; }
        public GridResizeCellsBehavior ResizeRowsBehavior { get; set; }
        public BorderStyle BorderStyle { get { return view.BorderStyle; } set { view.BorderStyle = value; } }

        public GridColWidths ColWidths { get; }
        public GridStyleIndexer RowStyles { get; }
        public GridStyleIndexer ColStyles { get; }
        public GridEntries<GridColWidth> ColWidthEntries { get; }
        public GridEntries<GridRowHeight> RowHeightEntries { get; }
        public GridEntries<GridCellInfo> GridCells { get; }
        public GridProperties Properties { get; }
        public GridCurrentCell CurrentCell { get; }
        public GridSelections Selections { get; }
        public GridRows Rows { get; }
        public GridModel Model { get; }

        /// <summary>The cell's style: set values show at once; unset ones come from its row, then its column.</summary>
        public GridStyleInfo this[int row, int col]
        {
            get
            {
                long key = ((long)row << 32) | (uint)col;
                GridStyleInfo style;
                if (!cells.TryGetValue(key, out style))
                {
                    style = new GridStyleInfo(() => SyncCell(row, col), RowStyles[row], ColStyles[col]);
                    cells.Add(key, style);
                }
                return style;
            }
        }

        private static GridStyleInfo StyleOf(Dictionary<int, GridStyleInfo> styles, int index, Action changed)
        {
            GridStyleInfo style;
            if (!styles.TryGetValue(index, out style))
                styles.Add(index, style = new GridStyleInfo(changed));
            return style;
        }

        /// <summary>Rows and columns past the counts lose their cells.</summary>
        private void Trim()
        {
            List<long> gone = new List<long>();
            foreach (long key in cells.Keys)
                if ((int)(key >> 32) > rowCount || (int)(key & 0xffffffff) > colCount)
                    gone.Add(key);
            gone.ForEach(k => cells.Remove(k));
            foreach (int r in new List<int>(rowStyles.Keys))
                if (r > rowCount) rowStyles.Remove(r);
        }

        private void ApplyCellInfo(GridCellInfo info)
        {
            if (info.Row < 0 && info.Col < 0)
            {
                view.DefaultCellStyle.Alignment = Alignment(info.StyleInfo.HorizontalAlignment);
                view.ColumnHeadersDefaultCellStyle.Alignment = view.DefaultCellStyle.Alignment;
            }
        }

        private static DataGridViewContentAlignment Alignment(GridHorizontalAlignment a)
        {
            return a == GridHorizontalAlignment.Center ? DataGridViewContentAlignment.MiddleCenter
                 : a == GridHorizontalAlignment.Right ? DataGridViewContentAlignment.MiddleRight
                 : DataGridViewContentAlignment.MiddleLeft;
        }

        /// <summary>Moves rows from..to out of the model; the rows below move up.</summary>
        internal void RemoveRows(int from, int to)
        {
            int n = to - from + 1;
            if (from < 1 || n < 1) return;
            Dictionary<long, GridStyleInfo> moved = new Dictionary<long, GridStyleInfo>();
            foreach (var pair in cells)
            {
                int r = (int)(pair.Key >> 32), c = (int)(pair.Key & 0xffffffff);
                if (r >= from && r <= to) continue;
                int nr = r > to ? r - n : r;
                moved[((long)nr << 32) | (uint)c] = pair.Value;
            }
            cells.Clear();
            foreach (var pair in moved)
            {
                int r = (int)(pair.Key >> 32), c = (int)(pair.Key & 0xffffffff);
                GridStyleInfo copy = this[r, c];
                copy.CellValue = pair.Value.CellValue;
            }
            rowCount = Math.Max(0, rowCount - n);
            Rebuild();
        }
        #endregion

        #region view
        void ISupportInitialize.BeginInit() { initDepth++; }

        void ISupportInitialize.EndInit()
        {
            if (--initDepth == 0) Rebuild();
        }

        private void Rebuild()
        {
            if (initDepth > 0) return;
            syncing = true;
            try
            {
                view.Rows.Clear();
                view.ColumnCount = colCount;
                foreach (DataGridViewColumn column in view.Columns)
                    column.SortMode = DataGridViewColumnSortMode.NotSortable;
                if (colCount > 0)
                    view.RowCount = rowCount;
                ShowHeaders();
                for (int c = 1; c <= colCount; c++)
                    view.Columns[c - 1].Width = Math.Max(2, ColWidths[c]);
                for (int r = 0; r <= rowCount; r++)
                    for (int c = 0; c <= colCount; c++)
                        Show(r, c);
                view.CurrentCell = null;   // no cell is current until the user picks one
            }
            finally { syncing = false; }
        }

        internal void ShowHeaders()
        {
            int w = ColWidths[0];
            view.RowHeadersVisible = Properties.RowHeaders && w > 0;
            if (w > 0) view.RowHeadersWidth = Math.Max(4, w);
        }

        private void SyncCell(int r, int c)
        {
            if (initDepth > 0 || r > rowCount || c > colCount || r < 0 || c < 0) return;
            bool was = syncing;
            syncing = true;
            try { Show(r, c); }
            finally { syncing = was; }
        }

        private void SyncRow(int r)
        {
            for (int c = 0; c <= colCount; c++) SyncCell(r, c);
        }

        private void SyncCol(int c)
        {
            for (int r = 0; r <= rowCount; r++) SyncCell(r, c);
        }

        /// <summary>Shows one model cell in the view: a header, a text cell or a drop-down.</summary>
        private void Show(int r, int c)
        {
            GridStyleInfo style = this[r, c];
            if (r == 0)
            {
                if (c > 0) view.Columns[c - 1].HeaderText = style.Text;
                return;
            }
            if (c == 0)
            {
                view.Rows[r - 1].HeaderCell.Value = style.Text != "" ? style.Text : NumberedRowHeaders ? r.ToString() : "";
                return;
            }
            DataGridViewCell cell = view.Rows[r - 1].Cells[c - 1];
            bool editing = view.IsCurrentCellInEditMode && cell == view.CurrentCell;
            if (!editing)
            {
                if (style.IsList != cell is DataGridViewComboBoxCell)
                {
                    cell = style.IsList ? (DataGridViewCell)new DataGridViewComboBoxCell { FlatStyle = FlatStyle.Flat } : new DataGridViewTextBoxCell();
                    view.Rows[r - 1].Cells[c - 1] = cell;
                }
                if (cell is DataGridViewComboBoxCell combo)
                    FillChoices(combo, style);
                cell.Value = style.Text;
            }
            cell.ReadOnly = style.ReadOnly || !style.Enabled;
            cell.Style.BackColor = style.BackColor;
            cell.Style.ForeColor = style.Enabled ? Color.Empty : SystemColors.GrayText;
            cell.ToolTipText = style.CellTipText;
        }

        /// <summary>The drop-down offers the style's choices as they are now, and the cell's own text.</summary>
        private static void FillChoices(DataGridViewComboBoxCell combo, GridStyleInfo style)
        {
            combo.Items.Clear();
            foreach (string s in style.Choices())
                if (!combo.Items.Contains(s)) combo.Items.Add(s);
            if (style.Text != "" && !combo.Items.Contains(style.Text))
                combo.Items.Add(style.Text);
        }

        private GridStyleInfo StyleAt(int viewRow, int viewCol)
        {
            return this[viewRow + 1, viewCol + 1];
        }

        private void View_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            CancelEventArgs args = new CancelEventArgs();
            OnCurrentCellStartEditing(args);
            e.Cancel = args.Cancel;
            if (e.Cancel) return;
            // A list may have grown since the cell was shown (the lists are shared and live).
            if (view.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewComboBoxCell combo)
                FillChoices(combo, StyleAt(e.RowIndex, e.ColumnIndex));
            editorStarting = true;
        }

        protected virtual void OnCurrentCellStartEditing(CancelEventArgs e)
        {
        }

        private void View_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            editorStarting = false;
            if (e.Control is ComboBox box)
                box.DropDownStyle = ComboBoxStyle.DropDown;
            if (!hookedEditors.Add(e.Control)) return;
            if (e.Control is ComboBox combo)
                combo.SelectedIndexChanged += (s, a) => EditorChanged(true);
            e.Control.TextChanged += (s, a) => EditorChanged(false);
        }

        /// <summary>A pick in a drop-down is stored at once; typed text when the edit ends.</summary>
        private void EditorChanged(bool picked)
        {
            if (syncing || editorStarting || !view.IsCurrentCellInEditMode) return;
            if (picked)
            {
                view.NotifyCurrentCellDirty(true);
                view.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
            CurrentCellChanged?.Invoke(this, EventArgs.Empty);
        }

        private void View_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Text typed into an editable drop-down becomes one of its items, so the cell takes it.
            if (view.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewComboBoxCell combo)
            {
                string text = Convert.ToString(e.FormattedValue);
                if (text != "" && !combo.Items.Contains(text))
                    combo.Items.Add(text);
            }
        }

        private void View_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (syncing || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            GridStyleInfo style = StyleAt(e.RowIndex, e.ColumnIndex);
            syncing = true;
            try { style.CellValue = Convert.ToString(view.Rows[e.RowIndex].Cells[e.ColumnIndex].Value); }
            finally { syncing = false; }
            DataChanged?.Invoke(this, EventArgs.Empty);
        }

        internal DataGridView View { get { return view; } }
        #endregion

        #region events
        public event EventHandler CurrentCellChanged;
        public event GridCellClickEventHandler CellClick;
        public event EventHandler DataChanged;
        public event EventHandler CurrentCellEditingComplete;
#pragma warning disable CS0067 // only AutoAddRowGrid listens, and nothing uses that grid
        public event GridCurrentCellMovingEventHandler CurrentCellMoving;
        public event GridCutPasteEventHandler ClipboardPaste;
        public event GridCutPasteEventHandler ClipboardCanCut;
#pragma warning restore CS0067
        #endregion
    }

    public class GridColWidths
    {
        private readonly GridControl grid;
        private readonly Dictionary<int, int> widths = new Dictionary<int, int>();

        internal GridColWidths(GridControl grid) { this.grid = grid; }

        public int this[int col]
        {
            get { int w; return widths.TryGetValue(col, out w) ? w : grid.DefaultColWidth; }
            set
            {
                widths[col] = value;
                if (col == 0) grid.ShowHeaders();
                else if (col <= grid.View.ColumnCount) grid.View.Columns[col - 1].Width = Math.Max(2, value);
            }
        }
    }

    public class GridStyleIndexer
    {
        private readonly Func<int, GridStyleInfo> get;
        internal GridStyleIndexer(Func<int, GridStyleInfo> get) { this.get = get; }
        public GridStyleInfo this[int index] { get { return get(index); } }
    }

    public class GridEntries<T>
    {
        private readonly Action<T> apply;
        internal GridEntries(Action<T> apply) { this.apply = apply; }

        public void AddRange(T[] entries)
        {
            foreach (T e in entries) apply(e);
        }
    }

    public class GridProperties
    {
        private readonly GridControl grid;
        private bool rowHeaders = true;
        internal GridProperties(GridControl grid) { this.grid = grid; }

        public string BackgroundColorString { set { grid.View.BackgroundColor = Color.FromName(value); } }
        public string GridLineColorString { set { grid.View.GridColor = Color.FromName(value); } }
        public string FixedLinesColorString { get; set; }
        public string ResizingCellsLinesColorString { get; set; }
        public bool RowHeaders { get { return rowHeaders; } set { rowHeaders = value; grid.ShowHeaders(); } }
    }

    public class GridCurrentCell
    {
        private readonly GridControl grid;
        internal GridCurrentCell(GridControl grid) { this.grid = grid; }

        private DataGridViewCell Cell { get { return grid.View.CurrentCell; } }
        public int RowIndex { get { return Cell == null ? -1 : Cell.RowIndex + 1; } }
        public int ColIndex { get { return Cell == null ? -1 : Cell.ColumnIndex + 1; } }
        public bool IsInEndEdit { get { return false; } }

        /// <summary>The cell's editor, there only while the current cell is being edited.</summary>
        public GridCellRenderer Renderer
        {
            get { return grid.View.IsCurrentCellInEditMode ? new GridCellRenderer(grid.View.EditingControl) : null; }
        }

        public void ConfirmChanges(bool closeDropDown) { grid.View.CommitEdit(DataGridViewDataErrorContexts.Commit); }
        public void BeginEdit() { grid.View.BeginEdit(true); }
    }

    public class GridCellRenderer
    {
        internal GridCellRenderer(Control control) { Control = control; }
        public Control Control { get; }
        public string ControlText { get { return Control == null ? string.Empty : Control.Text; } }
    }

    public class GridSelections
    {
        private readonly GridControl grid;
        internal GridSelections(GridControl grid) { this.grid = grid; }

        /// <summary>The selected cells' rows, as one range.</summary>
        public GridRangeInfoList GetSelectedRows(bool includeCurrent, bool considerCurrentCell)
        {
            GridRangeInfoList list = new GridRangeInfoList();
            int top = int.MaxValue, bottom = -1;
            foreach (DataGridViewCell cell in grid.View.SelectedCells)
            {
                top = Math.Min(top, cell.RowIndex + 1);
                bottom = Math.Max(bottom, cell.RowIndex + 1);
            }
            if (bottom >= 0) list.Add(GridRangeInfo.Cells(top, 1, bottom, grid.ColCount));
            return list;
        }

        public GridRangeInfoList Ranges { get { return GetSelectedRows(true, false); } }
    }

    public class GridRows
    {
        private readonly GridControl grid;
        internal GridRows(GridControl grid) { this.grid = grid; }
        public void RemoveRange(int from, int to) { grid.RemoveRows(from, to); }
    }

    /// <summary>Covered (merged) ranges are kept, not drawn.</summary>
    public class GridModel
    {
        public List<GridRangeInfo> CoveredRanges { get; } = new List<GridRangeInfo>();
    }
}
