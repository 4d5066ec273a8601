/*
 * Shows one wizard page: a two-column grid in which each source material name is paired with a
 * target material name, and the pairs are then checked and stored. InitialData must run first. It
 * stores the direction in the grid's Tag, puts read-only source names in column 1 and drop-down
 * target choices in column 2, and records the normal row colour. While the user edits, each change
 * of the current cell that lands in column 2 reruns the duplicate check, which paints clashing
 * rows red. Apply then flags empty targets and passes every filled pair to
 * MapMaterialService.INST, ordered according to the direction.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using Norbevia.Convert.SAP2000;
using Norbevia.Convert;
using norbevia.convert;

namespace Norbevia.Hub.Service {
    /// <summary>
    /// Material mapping check page.
    /// </summary>
    public class CheckMaterialCtrl : System.Windows.Forms.UserControl, IWizard {
        /// <summary>
        /// Wizard index passed in by the caller and returned unchanged by WizardCur.
        /// </summary>
        private int wizardCur;
        private System.ComponentModel.IContainer components;

        public CheckMaterialCtrl(int wizardCur) {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            this.wizardCur = wizardCur;

            // Hooks the duplicate check to current-cell changes; the handler only acts when the
            // new current cell is in column 2.
            matlGrid.CurrentCellChanged += OnGrid_CurrentCellChanged;
        }

        public void InitialData(bool convertToNorbevia, string mapFromHead, string mapToHead,
                                    Dictionary<string, string> mapFromMatlMap,
                                    Dictionary<string, string> mapToMatlMap) {
            // Apply and ReSetCellBkColor unbox this value as a bool, so both need InitialData to
            // have run first.
            matlGrid.Tag = convertToNorbevia;

            matlGrid.ColCount = 2;
            // Clears rows from any earlier call, so repeated calls start from a header-only grid.
            matlGrid.RowCount = 0;

            double fullWidth = matlGrid.Parent.Size.Width;

            // The wider column holds the source names when converting to Norbevia, and the targets
            // otherwise. For example, a width of 300 gives 99 and 199.
            if(convertToNorbevia) {
                matlGrid.ColWidths[2] = (int)(fullWidth * 1.0 / 3) - 1;
                matlGrid.ColWidths[1] = (int)(fullWidth * 2.0 / 3) - 1;
            } else {
                matlGrid.ColWidths[1] = (int)(fullWidth * 1.0 / 3) - 1;
                matlGrid.ColWidths[2] = (int)(fullWidth * 2.0 / 3) - 1;
            }

            matlGrid.ColStyles[2].CellType = GridCellTypeName.GridListControl;
            matlGrid.NumberedRowHeaders = false;

            // Headers are set before the null and empty checks, so a null or empty map still
            // leaves a grid with titled columns and no rows.
            matlGrid[0, 1].CellValue = mapFromHead;
            matlGrid[0, 2].CellValue = mapToHead;

            if(mapFromMatlMap == null || mapToMatlMap == null) return;

            int mapping_num = mapFromMatlMap.Count;

            if(mapping_num.Equals(0)) return;

            // Copies the keys into an indexable collection so the row loop can address each name
            // by position m and write it to grid row m + 1.
            StringCollection mapFromMatlNames = new StringCollection();
            foreach(string matlName in mapFromMatlMap.Keys) {
                mapFromMatlNames.Add(matlName);
            }

            StringCollection mapToMatlNames = new StringCollection();
            ArrayList dataArrayList = new ArrayList();
            foreach(string matlName in mapToMatlMap.Keys) {
                dataArrayList.Add(new ExpIconDesc(matlName));
                mapToMatlNames.Add(matlName);
            }
            // This column-wide list offers every target name; the editable style lets the user
            // type a name that is not in the list.
            matlGrid.ColStyles[2].DataSource = dataArrayList;
            matlGrid.ColStyles[2].DisplayMember = "Name";
            matlGrid.ColStyles[2].DropDownStyle = GridDropDownStyle.Editable;

            matlGrid.RowCount = mapFromMatlMap.Count;

            // Both columns shrink once there are 13 or more rows; with a width of 300 the narrow
            // and wide columns become 91 and 191.
            if(matlGrid.RowCount >= 13) {
                matlGrid.ColWidths[1] -= 8;
                matlGrid.ColWidths[2] -= 8;
            }
            for(int m = 0; m < mapFromMatlNames.Count; m++) {

                string matlName = mapFromMatlNames[m];
                matlGrid[m + 1, 1].Text = matlName;
                matlGrid[m + 1, 1].ReadOnly = true;
                string mapMatlName = mapFromMatlMap[matlName];
                // An empty string stands in for a null mapping, because
                // Dictionary.ContainsKey(null) throws an ArgumentNullException and the cell text
                // needs a value.
                if(mapMatlName == null) {
                    mapMatlName = "";
                }
                if(convertToNorbevia) {
                    // In this direction the mapped name is shown as given, even when it is not one
                    // of the target keys.
                    matlGrid[m + 1, 2].Text = mapMatlName;
                } else {
                    // Each row gets its own list: "NORBEVIA-" plus the source name, followed by
                    // every target name. The prefixed entry is preselected when the mapped name is
                    // not a target.
                    ArrayList matlNamesList = new ArrayList();
                    matlNamesList.Add(new ExpIconDesc("NORBEVIA-" + matlName));
                    foreach(string md_matlName in mapToMatlNames) {
                        matlNamesList.Add(new ExpIconDesc(md_matlName));
                    }
                    // This per-cell list replaces the column-wide list for this row only.
                    matlGrid[m + 1, 2].DataSource = matlNamesList;
                    matlGrid[m + 1, 2].DisplayMember = "Name";
                    if(mapToMatlMap.ContainsKey(mapMatlName)) {
                        matlGrid[m + 1, 2].Text = mapMatlName;
                    } else {
                        matlGrid[m + 1, 2].Text = "NORBEVIA-" + matlName;
                    }
                }
            }
            // Row 1's colour becomes the normal colour that ReSetCellBkColor restores. This line
            // is reached only after at least one row has been filled.
            bkColor = matlGrid.RowStyles[1].BackColor;
        }

        private Color bkColor;
        public bool Apply() {
            bool convertToNorbevia = (bool)matlGrid.Tag;
            bool isOK = true;
            for(int m = 0; m < matlGrid.RowCount; m++) {
                //0行是标题
                string matlNameFrom = matlGrid[m + 1, 1].FormattedText.Trim();
                // Trimming makes a whitespace-only entry count as empty.
                string matlNameTo = matlGrid[m + 1, 2].FormattedText.Trim();
                if(string.IsNullOrEmpty(matlNameTo)) {
                    matlGrid.RowStyles[m + 1].BackColor = Color.Red;
                    matlGrid.RowStyles[m + 1].CellTipText = "请设置映射材料";
                    isOK = false;
                } else {
                    if(convertToNorbevia) {
                        MapMaterialService.INST.AddNameMap(matlNameFrom, matlNameTo);
                    } else {
                        // Outside the Norbevia direction the pair is stored with the column-2 name
                        // first.
                        MapMaterialService.INST.AddNameMap(matlNameTo, matlNameFrom);
                    }
                }
            }
            // Pairs from the filled rows have already been added even when this returns false;
            // only the empty rows are marked red.
            if(!isOK) {
                return false;
            }
            return true;
        }

        private void ReSetCellBkColor() {
            // Maps each non-empty target name to the first grid row that used it. For example,
            // targets A, B, A in rows 1 to 3 turn rows 3 and 1 red and restore row 2.
            Dictionary<string, int> list = new Dictionary<string, int>();
            bool convertToNorbevia = (bool)matlGrid.Tag;
            for(int m = 0; m < matlGrid.RowCount; m++) {
                //0行是标题
                string mapMatlName = matlGrid[m + 1, 2].FormattedText.Trim();
                // The edited cell's text may not be committed yet, so the renderer's live text is
                // used for the current row.
                if(m + 1 == matlGrid.CurrentCell.RowIndex && matlGrid.CurrentCell.Renderer != null) {
                    mapMatlName = matlGrid.CurrentCell.Renderer.ControlText.Trim();
                }
                if(list.ContainsKey(mapMatlName)) {
                    matlGrid.RowStyles[m + 1].BackColor = Color.Red;
                    matlGrid.RowStyles[list[mapMatlName]].BackColor = Color.Red;
                    matlGrid.RowStyles[m + 1].CellTipText = "映射材料选择有重复";
                } else {
                    // Empty names are neither recorded nor recoloured, so an empty row keeps
                    // whatever colour it already had.
                    if(mapMatlName != "") {
                        matlGrid.RowStyles[m + 1].BackColor = bkColor;
                        list.Add(mapMatlName, (m + 1));
                    }
                }
            }
        }

        public void OnGrid_CurrentCellChanged(object sender, EventArgs e) {
            string currentCellTxt = matlGrid.CurrentCell.Renderer.ControlText;
            int currentRow = matlGrid.CurrentCell.RowIndex;
            if(matlGrid.CurrentCell.ColIndex == 2) {
                ReSetCellBkColor();
            }
        }

        public int WizardCur {
            get { return wizardCur; }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if(disposing) {
                if(components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo11 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo12 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo13 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo14 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.matlGrid = new Syncfusion.Windows.Forms.Grid.GridControl();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.DefaultExt = "jalnodex";
            this.openFileDialog1.FileName = "openFileDialog1";
            this.openFileDialog1.Filter = "Norbevia Gen文件|*.jalnodex";
            this.openFileDialog1.Title = "打开Midas Gen模型文件";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // matlGrid
            // 
            this.matlGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.matlGrid.ColCount = 1;
            this.matlGrid.ColWidthEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridColWidth[] {
            new Syncfusion.Windows.Forms.Grid.GridColWidth(0, 49)});
            this.matlGrid.DefaultColWidth = 100;
            this.matlGrid.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid;
            this.matlGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.matlGrid.Font = new System.Drawing.Font("宋体", 9F);
            this.matlGrid.ForeColor = System.Drawing.SystemColors.ControlText;
            gridCellInfo11.Col = -1;
            gridCellInfo11.Row = -1;
            gridCellInfo11.StyleInfo.Font.Bold = false;
            gridCellInfo11.StyleInfo.Font.Facename = "宋体";
            gridCellInfo11.StyleInfo.Font.Italic = false;
            gridCellInfo11.StyleInfo.Font.Size = 9F;
            gridCellInfo11.StyleInfo.Font.Strikeout = false;
            gridCellInfo11.StyleInfo.Font.Underline = false;
            gridCellInfo11.StyleInfo.Font.Unit = System.Drawing.GraphicsUnit.Point;
            gridCellInfo11.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center;
            gridCellInfo12.Col = 0;
            gridCellInfo12.Row = 0;
            gridCellInfo12.StyleInfo.Font.Bold =false;
            gridCellInfo12.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center;
            gridCellInfo13.Col = 0;
            gridCellInfo13.Row = 1;
            gridCellInfo13.StyleInfo.Font.Bold = false;
            gridCellInfo14.Col = 0;
            gridCellInfo14.Row = 2;
            gridCellInfo14.StyleInfo.Font.Bold = false;
            this.matlGrid.GridCells.AddRange(new Syncfusion.Windows.Forms.Grid.GridCellInfo[] {
            gridCellInfo11,
            gridCellInfo12,
            gridCellInfo13,
            gridCellInfo14});
            this.matlGrid.Location = new System.Drawing.Point(0, 0);
            this.matlGrid.Name = "matlGrid";
            this.matlGrid.Properties.BackgroundColorString = "Control";
            this.matlGrid.Properties.FixedLinesColorString = "ActiveCaption";
            this.matlGrid.Properties.GridLineColorString = "GrayText";
            this.matlGrid.Properties.ResizingCellsLinesColorString = "Red";
            this.matlGrid.Properties.RowHeaders = false;
            this.matlGrid.ResizeColsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ResizeAll;
            this.matlGrid.ResizeRowsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ResizeAll;
            this.matlGrid.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.matlGrid.RowCount = 2;
            this.matlGrid.RowHeightEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridRowHeight[] {
            new Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)});
            this.matlGrid.Size = new System.Drawing.Size(296, 234);
            this.matlGrid.SmartSizeBox = false;
            this.matlGrid.TabIndex = 0;
            // 
            // CheckMaterialCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.matlGrid);
            this.Name = "CheckMaterialCtrl";
            this.Size = new System.Drawing.Size(296, 234);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Row 0 holds the headers; rows 1 to RowCount hold one source material each.
        /// </summary>
        private Syncfusion.Windows.Forms.Grid.GridControl matlGrid;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.ErrorProvider errorProvider1;
    }
}
