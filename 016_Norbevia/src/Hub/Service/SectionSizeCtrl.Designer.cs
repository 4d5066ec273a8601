namespace Norbevia.Hub.Service
{
    partial class SectionSizeCtrl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo1 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            this.matlGrid = new Syncfusion.Windows.Forms.Grid.GridControl();
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // matlGrid
            // 
            this.matlGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.matlGrid.ColCount = 1;
            this.matlGrid.ColWidthEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridColWidth[] {
            new Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)});
            this.matlGrid.DefaultColWidth = 100;
            this.matlGrid.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid;
            this.matlGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.matlGrid.Font = new System.Drawing.Font("宋体", 9F);
            this.matlGrid.ForeColor = System.Drawing.SystemColors.ControlText;
            gridCellInfo1.Col = -1;
            gridCellInfo1.Row = -1;
            gridCellInfo1.StyleInfo.Font.Bold = false;
            gridCellInfo1.StyleInfo.Font.Facename = "宋体";
            gridCellInfo1.StyleInfo.Font.Italic = false;
            gridCellInfo1.StyleInfo.Font.Size = 9F;
            gridCellInfo1.StyleInfo.Font.Strikeout = false;
            gridCellInfo1.StyleInfo.Font.Underline = false;
            gridCellInfo1.StyleInfo.Font.Unit = System.Drawing.GraphicsUnit.Point;
            this.matlGrid.GridCells.AddRange(new Syncfusion.Windows.Forms.Grid.GridCellInfo[] {
            gridCellInfo1});
            this.matlGrid.Location = new System.Drawing.Point(0, 0);
            this.matlGrid.Name = "matlGrid";
            this.matlGrid.Properties.BackgroundColorString = "Control";
            this.matlGrid.Properties.FixedLinesColorString = "ActiveCaption";
            this.matlGrid.Properties.GridLineColorString = "GrayText";
            this.matlGrid.Properties.ResizingCellsLinesColorString = "Red";
            this.matlGrid.Properties.RowHeaders = false;
            this.matlGrid.ResizeColsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ExactRedraw;
            this.matlGrid.ResizeRowsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ExactRedraw;
            this.matlGrid.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.matlGrid.RowCount = 4;
            this.matlGrid.RowHeightEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridRowHeight[] {
            new Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)});
            this.matlGrid.Size = new System.Drawing.Size(162, 234);
            this.matlGrid.SmartSizeBox = false;
            this.matlGrid.TabIndex = 1;
            // 
            // SectionSizeCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.matlGrid);
            this.Name = "SectionSizeCtrl";
            this.Size = new System.Drawing.Size(162, 234);
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).EndInit();
            this.ResumeLayout(false);

        }


        #endregion

        private Syncfusion.Windows.Forms.Grid.GridControl matlGrid;
    }
}
