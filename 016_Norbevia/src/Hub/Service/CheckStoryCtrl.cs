/*
 * A wizard page that shows stories in a read-only three-column grid (name, elevation, story
 * height) and checks that each row's elevation minus its height equals the next row's elevation.
 * InitialData fills the grid from a name list and a name-to-elevation map, taking each height as
 * the difference to the following name. Apply re-reads the cell text and paints failing rows red.
 * GetStoryMap rebuilds a list and map from passing rows, adds a "Base" entry from the last row,
 * and reverses the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using Norbevia.Hub.Service;

namespace Norbevia.Hub.Service
{
    public class CheckStoryCtrl : UserControl , IWizard
    {
        private int wizardCur = 0;
        private IContainer components;
        private OpenFileDialog openFileDialog1;
        private ErrorProvider errorProvider1;
        private GridControl materialGrid;

        public CheckStoryCtrl(int wizardCur)
        {
            InitializeComponent();

            this.wizardCur = wizardCur;
        }
        public void InitialData(List<string> storyList, Dictionary<string, double> storyEvelMap)
        {
            materialGrid.Font = new Font("宋体", 9);
            materialGrid.ColCount = 3;
            materialGrid.RowCount = 0;

            // Widths are fractions of the parent's width: a parent 294 wide gives columns of 116,
            // 87 and 87.
            int clientWidth = (int)materialGrid.Parent.Size.Width;

            materialGrid.ColWidths[1] = (int)(clientWidth * 0.4) - 1;
            materialGrid.ColWidths[2] = (int)(clientWidth * 0.3) - 1;
            materialGrid.ColWidths[3] = (int)(clientWidth * 0.3) - 1;

            materialGrid.NumberedRowHeaders = false;
            materialGrid[0, 1].CellValue = "楼层名称";
            materialGrid[0, 2].CellValue = "标高(m)";
            materialGrid[0, 3].CellValue = "层高(m)";

            // Headers are written before these checks, so an empty or null input still leaves the
            // titled, row-less grid.
            if (storyList == null || storyEvelMap == null)
                return;
            if (storyList.Count.Equals(0))
                return;

           

            materialGrid.RowCount = storyList.Count;

            // At six or more rows the three columns shrink by 5, 5 and 6 pixels.
            if (materialGrid.RowCount >= 6)
            {
                materialGrid.ColWidths[1] -= 5;
                materialGrid.ColWidths[2] -= 5;
                materialGrid.ColWidths[3] -= 6;
            }
            int i;
            // Stopping one short keeps storyList[i + 1] valid; grid rows are 1-based below header
            // row 0. Elevations 6.0 then 3.0 give a height of 3. A name missing from the map
            // throws KeyNotFoundException.
            for (i = 0; i < storyList.Count - 1; i++)
            {
                string thisName = storyList[i];
                string nextName = storyList[i + 1];

                materialGrid[i + 1, 1].Text = thisName;

                double thisHeight = Math.Round(storyEvelMap[thisName], 3);
                double nextHeight = Math.Round(storyEvelMap[nextName], 3);

                materialGrid[i + 1, 2].Text = thisHeight.ToString();
                materialGrid[i + 1, 3].Text = (thisHeight - nextHeight).ToString();
            }

            // After the loop i equals Count - 1, so this fills the last row, whose height is fixed
            // at "0".
            string story_Name = storyList[i];
            materialGrid[i + 1, 1].Text = story_Name;
            double story_Height = Math.Round(storyEvelMap[story_Name],3);
            materialGrid[i + 1, 2].Text = story_Height.ToString();
            materialGrid[i + 1, 3].Text = "0";

            materialGrid.ColStyles[1].ReadOnly = true;
            materialGrid.ColStyles[2].ReadOnly = true;
            materialGrid.ColStyles[3].ReadOnly = true;

        }
        public bool Apply()
        {
            bool result = true;
            // The last row has no lower neighbour and is not checked; the 0.001 tolerance absorbs
            // rounding to three decimals, e.g. Z 6.0, H 3.0, lower Z 3.0 passes.
            for (int i = 0; i < materialGrid.RowCount - 1; i++)
            {
                string name = materialGrid[i + 1, 1].Text.Trim();
                double thisZ = GetDoubleValue(materialGrid[i + 1, 2].Text);

                double thisH = GetDoubleValue(materialGrid[i + 1, 3].Text);
                double lowerZ = GetDoubleValue(materialGrid[i + 2, 2].Text);

                if (Math.Abs((thisZ - thisH) - lowerZ) > 0.001)
                {
                    materialGrid.RowStyles[i + 1].BackColor = Color.Red;
                    materialGrid.RowStyles[i + 1].CellTipText = "楼层数据有错!";
                    result = false;
                }

            }
            return result;
        }

        public List<string> GetStoryMap(out Dictionary<string, double> storyEvelMap)
        {
            List<string> storyList = new List<string>();
            storyEvelMap = new Dictionary<string, double>();

            for (int i = 0; i < materialGrid.RowCount - 1; i++)
            {
                string name = materialGrid[i + 1, 1].Text.Trim();
                double thisZ = GetDoubleValue(materialGrid[i + 1, 2].Text);

                double thisH = GetDoubleValue(materialGrid[i + 1, 3].Text);
                double lowerZ = GetDoubleValue(materialGrid[i + 2, 2].Text);

                // Failing rows are dropped without notice, and the last row never enters under its
                // own name. A duplicate name, or a story called "Base", makes Add throw.
                if (Math.Abs((thisZ - thisH) - lowerZ) < 0.001)
                {
                    storyList.Add(name);
                    storyEvelMap.Add(name, thisZ);
                }
            }
            storyList.Add("Base");

            // Because data rows run from 1, RowCount is the index of the last row, whose elevation
            // becomes "Base".
            double baseZ = GetDoubleValue(materialGrid[materialGrid.RowCount, 2].Text);
            storyEvelMap.Add("Base", baseZ);

            // Reversing puts "Base" first and the stories in the opposite of grid order.
            storyList.Reverse();

            return storyList;
        }

        private double GetDoubleValue(string strValue)
        {
            try
            {
                // Any parse failure, including null text, yields 0, so a blank or malformed cell
                // reads as elevation 0; parsing follows the current culture.
                double dbValue = double.Parse(strValue.Trim());
                return dbValue;
            }
            catch (Exception ex)
            {
                return 0;
            }

        }

        /// <summary>
        /// The step index given to the constructor, returned unchanged.
        /// </summary>
        public int WizardCur
        {
            get { return wizardCur; }
        }

        /// <summary> 
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            GridCellInfo allCellsInfo = new GridCellInfo();
            GridCellInfo firstColInfo = new GridCellInfo();
            GridCellInfo cornerCellInfo = new GridCellInfo();
            this.openFileDialog1 = new OpenFileDialog();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.materialGrid = new GridControl();
            ((ISupportInitialize)(this.errorProvider1)).BeginInit();
            ((ISupportInitialize)(this.materialGrid)).BeginInit();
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
            // materialGrid
            // 
            this.materialGrid.BorderStyle = BorderStyle.FixedSingle;
            this.materialGrid.ColCount = 1;
            this.materialGrid.ColWidthEntries.AddRange(new GridColWidth[] {
            new GridColWidth(0, 35)});
            this.materialGrid.DefaultColWidth = 100;
            this.materialGrid.DefaultGridBorderStyle = GridBorderStyle.Solid;
            this.materialGrid.Dock = DockStyle.Fill;
            this.materialGrid.Font = new Font("宋体", 9F);
            this.materialGrid.ForeColor = SystemColors.ControlText;
            allCellsInfo.Col = -1;
            allCellsInfo.Row = -1;
            allCellsInfo.StyleInfo.Font.Bold = false;
            allCellsInfo.StyleInfo.Font.Facename = "宋体";
            allCellsInfo.StyleInfo.Font.Italic = false;
            allCellsInfo.StyleInfo.Font.Size = 9F;
            allCellsInfo.StyleInfo.Font.Strikeout = false;
            allCellsInfo.StyleInfo.Font.Underline = false;
            allCellsInfo.StyleInfo.Font.Unit = GraphicsUnit.Point;
            allCellsInfo.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center;
            firstColInfo.Col = 1;
            firstColInfo.Row = -1;
            firstColInfo.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center;
            cornerCellInfo.Col = 0;
            cornerCellInfo.Row = 0;
            cornerCellInfo.StyleInfo.Font.Bold = true;
            cornerCellInfo.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center;
            this.materialGrid.GridCells.AddRange(new GridCellInfo[] {
            allCellsInfo,
            firstColInfo,
            cornerCellInfo});
            this.materialGrid.Location = new Point(0, 0);
            this.materialGrid.Name = "matlGrid";
            this.materialGrid.Properties.BackgroundColorString = "Control";
            this.materialGrid.Properties.FixedLinesColorString = "ActiveCaption";
            this.materialGrid.Properties.GridLineColorString = "GrayText";
            this.materialGrid.Properties.ResizingCellsLinesColorString = "Red";
            this.materialGrid.Properties.RowHeaders = false;
            this.materialGrid.ResizeColsBehavior = GridResizeCellsBehavior.ResizeAll;
            this.materialGrid.ResizeRowsBehavior = GridResizeCellsBehavior.ResizeAll;
            this.materialGrid.RightToLeft = RightToLeft.No;
            this.materialGrid.RowCount = 4;
            this.materialGrid.RowHeightEntries.AddRange(new GridRowHeight[] {
            new GridRowHeight(0, 21)});
            this.materialGrid.Size = new Size(294, 144);
            this.materialGrid.SmartSizeBox = false;
            this.materialGrid.TabIndex = 0;
            // 
            // CheckStoryCtrl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.materialGrid);
            this.Name = "CheckStoryCtrl";
            this.Size = new Size(294, 144);
            ((ISupportInitialize)(this.errorProvider1)).EndInit();
            ((ISupportInitialize)(this.materialGrid)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
