/*
 * A dialog for defining a custom section. Choosing a shape code in the combo box calls
 * SetSizeGridData. That method shows the shape's bitmap and has MainDlg's section-size control lay
 * out SizeGrid's rows for that shape. On Apply, GetSection reads the name, the shape and the
 * column-2 sizes, and ConvertUnitLengthToDes rescales the sizes to the design length unit. The
 * result then goes to MainDlg.AddUserSectionToDB before the dialog closes. Without a
 * MainConvertDlg the grid keeps no rows and nothing is saved.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using Norbevia.DataBase.Jalnodex;
namespace Norbevia.Hub.Service
{
    public partial class UserDefSection : System.Windows.Forms.Form
    {
        private MainConvertDlg MainDlg;

        public UserDefSection(MainConvertDlg dlg = null)
        {
            InitializeComponent();
            MainDlg = dlg;
            InitialSizeGrid();
            ArrayList arry = new ArrayList();
            arry.Add("H");
            arry.Add("B");
            arry.Add("P");
            arry.Add("C");
            arry.Add("T");
            arry.Add("L");
            arry.Add("2C");
            arry.Add("2L");
            arry.Add("SB");
            arry.Add("SR");
            // Setting the data source selects the first entry, which raises SelectedIndexChanged.
            // MainDlg and the grid are therefore set up first, so the grid is filled for "H".
            comboBoxSectShape.DataSource = arry;
        }
        private void InitialSizeGrid()
        {
            SizeGrid.ColCount = 2;
            SizeGrid.RowCount = 0;
            // Column 0 is hidden, and the rest is split one third to two thirds. For example,
            // width 123 gives 121, then column 1 = 40 and column 2 = 80.
            double dWidth = SizeGrid.Size.Width - 2;
            SizeGrid.ColWidths[0] = 0;
            SizeGrid.ColWidths[1] = (int)(dWidth * 0.3333333333333333);
            SizeGrid.ColWidths[2] = (int)(dWidth * 0.6666666666666666);
            SizeGrid.ColStyles[1].ReadOnly = true;
            SizeGrid.NumberedRowHeaders = false;

            // Row 0 is the header row, so its cells hold column titles.
            SizeGrid[0, 1].CellValue = "位置";
            SizeGrid[0, 2].CellValue = "尺寸(mm)";
        }
        private void SetSizeGridData(string sShape)
        {
            if (MainDlg == null)
                return;
            pictureBoxSectShape.Image = MainDlg.GetBitMapByShape(sShape);
    
            Section sec = new Section();
            sec.strShape = sShape;
            (MainDlg.SectionSizeWizard as SectionSizeCtrl).InitalSyncfusionGrid(ref SizeGrid,sec);
        }
        private void comboBoxSectShape_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBoxSectShapeChanged((sender as ComboBox).Text);
        }
        private void ComboBoxSectShapeChanged(string sShape)
        {
            SetSizeGridData(sShape);
        }
        private Section GetSection()
        {
            Section sec = new Section();
            sec.strFullName = textBoxSectName.Text;
            sec.strShape = comboBoxSectShape.Text;
            sec.type = default(SectionType);
            sec.m_Sect1.strCode = "";
            sec.m_Sect1.strName = "";
            for (int i = 0; i < SizeGrid.RowCount; ++i)
                sec.m_Sect1.dSize[i] = System.Convert.ToDouble( SizeGrid[i+1, 2].Text);
            return sec;
        }
        private void buttonApply_Click(object sender, EventArgs e)
        {
            Section sec = GetSection();
            // Sizes are entered in millimetres and converted before saving.
            ConvertUnitLengthToDes(ref sec.m_Sect1.dSize);
            if (MainDlg != null)
                MainDlg.AddUserSectionToDB(sec);
            Close();
        }
        private void ConvertUnitLengthToDes(ref double[] dSizes)
        {
            // The factor is millimetres per design unit. For example, with "m" it is 1000, so an
            // entry of 2000 becomes 2. An unrecognised unit returns early and leaves the sizes
            // unchanged.
            double dMul = 1;
            string strDes = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.DesUnit_Length.ToLower().Trim();
            if (strDes == "m")
                dMul = 1000;
            else if (strDes == "mm")
               dMul = 1;
            else if (strDes == "cm")
                dMul = 10;
            else if (strDes == "in")
                dMul = 25.4;
            else if (strDes == "ft")
                dMul = 304.804;
            else
                return;

            // Exactly ten entries are scaled whatever the grid's row count, so the array must hold
            // at least ten.
            for (int i = 0; i < 10; ++i)
                dSizes[i] = dSizes[i] / dMul;
        }
        private void buttonOK_Click(object sender, EventArgs e)
        {
            Close();
        }
        private void UpdateName(object sender, EventArgs e)
        {
        }
    }
}
