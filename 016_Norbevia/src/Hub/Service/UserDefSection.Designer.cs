namespace Norbevia.Hub.Service
{
    partial class UserDefSection
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo1 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo2 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            Syncfusion.Windows.Forms.Grid.GridCellInfo gridCellInfo3 = new Syncfusion.Windows.Forms.Grid.GridCellInfo();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.SizeGrid = new Syncfusion.Windows.Forms.Grid.GridControl();
            this.buttonOK = new System.Windows.Forms.Button();
            this.pictureBoxSectShape = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.comboBoxSectShape = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.textBoxSectName = new System.Windows.Forms.TextBox();
            this.buttonApply = new System.Windows.Forms.Button();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SizeGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSectShape)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.SizeGrid);
            this.groupBox2.Location = new System.Drawing.Point(157, 12);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(135, 226);
            this.groupBox2.TabIndex = 8;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "截面尺寸";
            // 
            // SizeGrid
            // 
            this.SizeGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SizeGrid.ColCount = 1;
            this.SizeGrid.ColWidthEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridColWidth[] {
            new Syncfusion.Windows.Forms.Grid.GridColWidth(0, 49)});
            this.SizeGrid.DefaultColWidth = 100;
            this.SizeGrid.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid;
            this.SizeGrid.Font = new System.Drawing.Font("宋体", 9F);
            this.SizeGrid.ForeColor = System.Drawing.SystemColors.ControlText;
            gridCellInfo1.Col = -1;
            gridCellInfo1.Row = -1;
            gridCellInfo1.StyleInfo.Font.Bold = false;
            gridCellInfo1.StyleInfo.Font.Facename = "宋体";
            gridCellInfo1.StyleInfo.Font.Italic = false;
            gridCellInfo1.StyleInfo.Font.Size = 9F;
            gridCellInfo1.StyleInfo.Font.Strikeout = false;
            gridCellInfo1.StyleInfo.Font.Underline = false;
            gridCellInfo1.StyleInfo.Font.Unit = System.Drawing.GraphicsUnit.Point;
            gridCellInfo1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center;
            gridCellInfo2.Col = 0;
            gridCellInfo2.Row = 0;
            gridCellInfo2.StyleInfo.Font.Bold = false;
            gridCellInfo2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center;
            gridCellInfo3.Col = 0;
            gridCellInfo3.Row = 1;
            gridCellInfo3.StyleInfo.Font.Bold = false;
            this.SizeGrid.GridCells.AddRange(new Syncfusion.Windows.Forms.Grid.GridCellInfo[] {
            gridCellInfo1,
            gridCellInfo2,
            gridCellInfo3});
            this.SizeGrid.Location = new System.Drawing.Point(6, 20);
            this.SizeGrid.Name = "SizeGrid";
            this.SizeGrid.ResizeColsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.OutlineHeaders;
            this.SizeGrid.ResizeRowsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.OutlineHeaders;
            this.SizeGrid.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SizeGrid.RowCount = 2;
            this.SizeGrid.RowHeightEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridRowHeight[] {
            new Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)});
            this.SizeGrid.Size = new System.Drawing.Size(123, 200);
            this.SizeGrid.SmartSizeBox = false;
            this.SizeGrid.TabIndex = 19;
            this.SizeGrid.DataChanged += new System.EventHandler(this.UpdateName);
            this.SizeGrid.CurrentCellChanged += new System.EventHandler(this.UpdateName);
            this.SizeGrid.CurrentCellEditingComplete += new System.EventHandler(this.UpdateName);
            // 
            // buttonOK
            // 
            this.buttonOK.Location = new System.Drawing.Point(234, 244);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(58, 28);
            this.buttonOK.TabIndex = 9;
            this.buttonOK.Text = "取消";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // pictureBoxSectShape
            // 
            this.pictureBoxSectShape.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBoxSectShape.Location = new System.Drawing.Point(12, 98);
            this.pictureBoxSectShape.Name = "pictureBoxSectShape";
            this.pictureBoxSectShape.Size = new System.Drawing.Size(139, 140);
            this.pictureBoxSectShape.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBoxSectShape.TabIndex = 17;
            this.pictureBoxSectShape.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 77);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(53, 12);
            this.label1.TabIndex = 18;
            this.label1.Text = "示意图：";
            // 
            // comboBoxSectShape
            // 
            this.comboBoxSectShape.FormattingEnabled = true;
            this.comboBoxSectShape.Location = new System.Drawing.Point(78, 17);
            this.comboBoxSectShape.Name = "comboBoxSectShape";
            this.comboBoxSectShape.Size = new System.Drawing.Size(73, 20);
            this.comboBoxSectShape.TabIndex = 19;
            this.comboBoxSectShape.SelectedIndexChanged += new System.EventHandler(this.comboBoxSectShape_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(10, 20);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(65, 12);
            this.label2.TabIndex = 18;
            this.label2.Text = "截面形状：";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(10, 48);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(41, 12);
            this.label3.TabIndex = 18;
            this.label3.Text = "名称：";
            // 
            // textBoxSectName
            // 
            this.textBoxSectName.Location = new System.Drawing.Point(57, 45);
            this.textBoxSectName.Name = "textBoxSectName";
            this.textBoxSectName.Size = new System.Drawing.Size(94, 21);
            this.textBoxSectName.TabIndex = 20;
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(170, 244);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(58, 28);
            this.buttonApply.TabIndex = 9;
            this.buttonApply.Text = "确定";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // UserDefSection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(302, 280);
            this.Controls.Add(this.textBoxSectName);
            this.Controls.Add(this.comboBoxSectShape);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.pictureBoxSectShape);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "UserDefSection";
            this.Text = "用户自定义截面";
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SizeGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSectShape)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox2;
        private Syncfusion.Windows.Forms.Grid.GridControl SizeGrid;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.PictureBox pictureBoxSectShape;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox comboBoxSectShape;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBoxSectName;
        private System.Windows.Forms.Button buttonApply;
    }
}
