/*
 * Extends a Syncfusion GridControl so the last row stays open for entry: when the current cell
 * lands on that row and any of its columns holds text, a new row is appended and the row numbers
 * in column 0 are rewritten. The Delete key removes the selected rows, paste copies row text from
 * one block of rows to another, and moving between rows shows the current row in light green. An
 * optional observer set through SetObserve can veto a move to another row, take over the copying
 * of each pasted row, and is told before rows are deleted. Each observer call checks first that
 * one is set, so the grid also works without one.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using System.Drawing;
using System.ComponentModel;

namespace Norbevia.Hub.Service
{
    public class AutoAddRowGrid : GridControl
    {
        /// <summary>
        /// Stays null until SetObserve is called; SetObserve(null) turns the callbacks off again.
        /// </summary>
        private IAutoGridObserve m_Observe;

        public AutoAddRowGrid()
        {
            // These handlers give the grid its behaviour: delete on the Delete key, row
            // highlighting and the appended row on cell moves, and custom paste and cut handling.
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gridControl_KeyDown);
            this.CurrentCellMoving += new Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventHandler(AutoAddRowGrid_CurrentCellMoving);
            this.CurrentCellChanged += new EventHandler(AutoAddRowGrid_CurrentCellChanged);

            this.ClipboardPaste += new Syncfusion.Windows.Forms.Grid.GridCutPasteEventHandler(AutoAddRowGrid_ClipboardPaste);
            this.ClipboardCanCut += new Syncfusion.Windows.Forms.Grid.GridCutPasteEventHandler(AutoAddRowGrid_ClipboardCanCut);

            m_Observe = null;
            // With this off, AutoAddRow returns false, so neither a cell change nor a paste
            // appends a row.
            AutoAddMode = true;
        }

        public bool AutoAddMode { get; set; }

        /// <summary>
        /// Scales columns 1..ColCount in proportion so together they fill the control width, minus
        /// the header column and 20 pixels. For example, width 520 with header 40 gives nW 460, and
        /// columns of 100 and 300 become 115 and 345. The cast truncates, so the sum can fall a few
        /// pixels short.
        /// </summary>
        public void UpDataColWidth()
        {
            if (this.ColCount < 1)
                return;

            int nW = this.Size.Width - this.ColWidths[0] - 20 ;

            double dAllW = 0.0;
            double[] arWidth = new double[this.ColCount + 1];

            for (int i = 1; i <= this.ColCount; i++)
            {
                dAllW += this.ColWidths[i];
                arWidth[i] = this.ColWidths[i];
            }

            for (int i = 1; i <= this.ColCount; i++)
            {
                this.ColWidths[i] = (int)((arWidth[i] / dAllW) * nW);
            }
        }

        public void SetObserve(IAutoGridObserve Observe)
        {
            m_Observe = Observe;
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        /// <summary>
        /// Reads only the active range of the row selection, so other selected ranges are ignored.
        /// Rows 0 and below are skipped so the header row is never returned. The list passed in is
        /// replaced, and the method returns its count.
        /// </summary>
        public int GetSelectRow(ref List<int> arRows)
        {
            GridRangeInfoList Range = this.Selections.GetSelectedRows(true, false);
            arRows = new List<int>();

            int nStart = Range.ActiveRange.Top;
            int nEnd = Range.ActiveRange.Bottom;

            for (int i = nStart; i <= nEnd; i++)
            {
                if (i <= 0)
                    continue;

                arRows.Add(i);
            }

            return arRows.Count;
        }

        public void UpdateRowIndex()
        {
            // Stops before RowCount, so the last row (the open entry row) gets no number.
            for (int i = 1; i < this.RowCount; i++)
            {
                this[i, 0].Text = i.ToString();
            }
        }

        /// <summary>
        /// Commits a pending edit in the current cell first, so the text returned is what the user
        /// typed. A cell that hosts a control is read from that control.
        /// </summary>
        public string GetCellText(int nRow, int nCol)
        {
            if (nRow == this.CurrentCell.RowIndex && nCol == this.CurrentCell.ColIndex
                  && !CurrentCell.IsInEndEdit)
                this.CurrentCell.ConfirmChanges(false);

            if (this[nRow, nCol].HasControl && this[nRow, nCol].Control != null)
                return this[nRow, nCol].Control.Text;

            return this[nRow, nCol].Text; 
        }

        public void SetLastRowEmpty()
        {
            int nCount = this.RowCount;
            if (nCount == 0)
                return;

            int nEndCol = this.ColCount;

            // Starts at column 0, so the row-number cell is cleared too.
            for (int i = 0; i <= nEndCol; i++)
            {
                this[nCount, i].Text = string.Empty;
            }
        }

        /// <summary>
        /// Turns the whole column into a resizable combo box with a new choice list. Any earlier
        /// list for that column is replaced.
        /// </summary>
        public void SetColumn2Combox(int col, params string[] strs)
        {
            this.ColStyles[col].CellType = "ComboBox";
            this.ColStyles[col].ChoiceList = new System.Collections.Specialized.StringCollection();
            this.ColStyles[col].DropDownStyle = GridDropDownStyle.Resizable;
            for (int i = 0; i < strs.Length; i++)
            {
                this.ColStyles[col].ChoiceList.Add(strs[i]);
            }
        }

        /// <summary>
        /// Uses an exact, case-sensitive match against the choice list and returns the first
        /// matching index. Returns -1 when the cell has no list or the text matches no entry.
        /// </summary>
        public int GetCellSelectIndex(int nRow, int nCol)
        {
            if (this[nRow, nCol].ChoiceList == null)
                return -1;

            string strText = GetCellText(nRow, nCol);
            for(int i = 0; i < this[nRow, nCol].ChoiceList.Count; i++)
            {
                string str = this[nRow, nCol].ChoiceList[i];
                if (strText == str)
                    return i;
            }
            return -1;
        }

        public void SetCellSelectIndex(int nRow, int nCol, int nIndex)
        {
            // A negative index, an index at or past the end of the choice list, or a cell with no
            // list, clears the text.
            if (this[nRow, nCol].ChoiceList == null || nIndex < 0 ||
                this[nRow, nCol].ChoiceList.Count <= nIndex)
            {
                this[nRow, nCol].Text = string.Empty;
                return;
            }

            this[nRow, nCol].Text = this[nRow, nCol].ChoiceList[nIndex];
        }

        public void MergeCell(int row1, int col1, int row2, int col2)
        {
            // A covered range shows the block of cells as one cell; the text of the top-left cell
            // is what appears.
            this.Model.CoveredRanges.Add(GridRangeInfo.Cells(row1, col1, row2, col2));
        }

        public void MergeCell(int row1, int col1, int row2, int col2, string caption)
        {
            this.Model.CoveredRanges.Add(GridRangeInfo.Cells(row1, col1, row2, col2));
            this[row1, col1].Text = caption;
        }

        private void gridControl_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyData == Keys.Delete)
            {
                List<int> arRow = null;
                if (this.GetSelectRow(ref arRow) > 0)
                {
                    int nStart = arRow[0];
                    int nEnd = arRow[arRow.Count - 1];
                    // Clamping to RowCount - 1 keeps the last row in place. For example, a
                    // selection of rows 3..10 with RowCount 8 deletes rows 3..7.
                    if (nEnd >= this.RowCount)
                        nEnd = this.RowCount - 1;

                    if (nEnd >= nStart)
                    {
                        // The observer is told before the rows are removed, so it can still read
                        // their contents.
                        if (m_Observe != null)
                            m_Observe.OnDeleteRow(this, nStart, nEnd);

                        this.Rows.RemoveRange(nStart, nEnd);
                        UpdateRowIndex();
                    }
                }
            }
        }

        private void AutoAddRowGrid_CurrentCellMoving(object sender, Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs e)
        {
            if (this.CurrentCell == null)
                return;

            int nRow = this.CurrentCell.RowIndex;
            int nCol = this.CurrentCell.ColIndex;
            // Only a move to another row asks the observer; if it returns false, the move is
            // cancelled and no colours change.
            if (nRow != e.RowIndex)
            {
                if (m_Observe != null && !m_Observe.OnSelectRowChanged(this, nRow, e.RowIndex))
                {
                    e.Cancel = true;
                    return;
                }

                // The old row is reset only if it is light green, and the new row is painted only
                // if it still has the grid's back colour, so rows given other colours keep them.
                if (nRow <= this.RowCount && this.RowStyles[nRow].BackColor == System.Drawing.Color.LightGreen)
                    this.RowStyles[nRow].BackColor = this.BackColor;
                

                if (e.RowIndex <= this.RowCount && this.RowStyles[e.RowIndex].BackColor == this.BackColor)
                {
                    this.RowStyles[e.RowIndex].BackColor = System.Drawing.Color.LightGreen;
                }
            }
            else
            {
                // A move within the same row paints that row again if it was reset.
                if (this.RowStyles[e.RowIndex].BackColor == this.BackColor)
                {
                    this.RowStyles[e.RowIndex].BackColor = System.Drawing.Color.LightGreen;
                }
            }

            
        }

        void AutoAddRowGrid_CurrentCellChanged(object sender, EventArgs e)
        {
            // When a row has just been appended, editing starts in the cell and the caret goes to
            // the end of its text, so typing carries on where it was.
            if (AutoAddRow(this.CurrentCell.RowIndex))
            {
                if (this.CurrentCell.Renderer.Control != null && this.CurrentCell.Renderer.Control is GridTextBoxControl)
                {
                    this.CurrentCell.BeginEdit();

                    GridTextBoxControl txtControl = (GridTextBoxControl)this.CurrentCell.Renderer.Control;
                    txtControl.Focus();
                    txtControl.SelectionStart = txtControl.Text.Length;
                }
            }
        }

        protected void OnClick(EventArgs e)
        {
            base.OnClick(e);
        }

        void AutoAddRowGrid_ClipboardCanCut(object sender, GridCutPasteEventArgs e)
        {
            // Cutting is turned off by marking the request handled with a false result.
            e.Handled = true;
            e.Result = false;
        }

        void AutoAddRowGrid_ClipboardPaste(object sender, GridCutPasteEventArgs e)
        {
            // The request is marked handled first, so the grid's own paste never runs, even on the
            // early return.
            e.Handled = true;
            e.Result = false;

            if (e.RangeList.ActiveRange == null || this.Selections.Ranges.ActiveRange == null)
                return;
            
            // Rows of the event's active range are copied to rows starting at the top of the
            // current selection, with row 0 raised to 1. For example, source 2..5 with target 4
            // copies in reverse: 5→7, 4→6, 3→5, 2→4.
            int nStart = Math.Max(1, e.RangeList.ActiveRange.Top);
            int nEnd = e.RangeList.ActiveRange.Bottom;

            int nTarget = Math.Max(1, this.Selections.Ranges.ActiveRange.Top);
            // A target below the first source row but inside the block is copied from the bottom
            // up, so no source row is overwritten before it is read.
            bool bBackward = nTarget > nStart && nTarget <= nEnd;
            for (int k = nStart; k <= nEnd; k++)
            {
                int i = bBackward ? nStart + nEnd - k : k;
                int nRowLv1 = i;
                int nRowLv2 = i - nStart + nTarget;

                // The grid grows as needed so the target row exists before it is written.
                this.RowCount = Math.Max(nRowLv2, this.RowCount);

                if (m_Observe == null)
                {
                    for (int j = 1; j <= this.ColCount; j++)
                    {
                        this[nRowLv2, j].Text = this[nRowLv1, j].Text;
                    }
                }
                else
                {
                    // When an observer is set, it copies the row itself; returning false stops the
                    // rest of the paste.
                    if (!m_Observe.OnPasteRow(this, nRowLv1, nRowLv2))
                        break;
                }
            }

            // After pasting, the last row is checked so a filled last row still gets an empty row
            // after it.
            AutoAddRow(this.RowCount);
            UpdateRowIndex();
        }

        private bool AutoAddRow(int nRow)
        {
            if (this.AutoAddMode == false)
                return false;

            bool bAdd = false;

            // Only the last row can trigger an append, and only when at least one of columns
            // 1..ColCount has text. Reading the text through GetCellText commits a pending edit
            // first.
            if (nRow == this.RowCount)
            {
                for (int i = 1; i <= ColCount; i++)
                {
                    string strCell = this.GetCellText(this.RowCount, i);
                    if (strCell.Length > 0)
                    {
                        bAdd = true;
                        break;
                    }
                }


                if (bAdd)
                {
                    this.RowCount++;
                    UpdateRowIndex();
                }
            }

            return bAdd;

            
        }

        protected override void OnCurrentCellStartEditing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnCurrentCellStartEditing(e);


        }


    }

}
