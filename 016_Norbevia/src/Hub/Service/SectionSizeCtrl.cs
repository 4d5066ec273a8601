/*
 * Shows the dimensions of one structural section as a read-only two-column grid of label and size
 * value, as one page of the conversion wizard dialog. The constructor stores the owning dialog.
 * InitialData resets the grid's columns, widths and header captions, then passes the section to
 * InitalSyncfusionGrid. InitalSyncfusionGrid picks one SetData_ method from the section's shape
 * code. Each SetData_ method sets the row count for its shape, writes labels into column 1, and
 * writes values formatted with sFormat into column 2, read from m_Sect1.dSize and, for composite
 * shapes, m_Sect2.dSize.
 */
namespace Norbevia.Hub.Service
{
    using Norbevia.DataBase;
    using Norbevia.DataBase.Jalnodex;
    using Syncfusion.Windows.Forms.Grid;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public partial class SectionSizeCtrl : UserControl, IWizard
    {
        /// <summary>
        /// Backing value for the WizardCur property.
        /// </summary>
        private int wizardCur;
        /// <summary>
        /// Owning wizard dialog, set once by the constructor through a cast.
        /// </summary>
        private MainConvertDlg MainDlg;
        /// <summary>
        /// Records the conversion direction flag passed to InitialData.
        /// </summary>
        private bool bIsConvertToJalnodex;
        /// <summary>
        /// Numeric format used for every size value. "F2" is fixed-point with two decimals, so 6.5
        /// shows as "6.50" and 200 as "200.00". ToString(string) uses the current culture, so the
        /// decimal separator follows it.
        /// </summary>
        private string sFormat = "F2";

        /// <summary>
        /// The cast requires dlg to be a MainConvertDlg. Any other form type throws
        /// InvalidCastException, while a null dlg is stored as null.
        /// </summary>
        public SectionSizeCtrl(Form dlg)
        {
            // Creates matlGrid and adds it to this control's Controls. InitialData relies on that
            // link, because it reads the grid's Parent width.
            this.InitializeComponent();
            this.MainDlg = (MainConvertDlg) dlg;
        }

        /// <summary>
        /// Rebuilds the grid layout on every call and then fills it, so calling it again for
        /// another section replaces the earlier rows rather than adding to them.
        /// </summary>
        public void InitialData(bool bIsConvert2Jalnodex, Section jalnodexSectData)
        {
            // Column 1 holds the labels and column 2 the values. Setting RowCount to 0 drops
            // earlier data rows, so a null section or a shape code with no case leaves only the
            // header row.
            this.matlGrid.ColCount = 2;
            this.matlGrid.RowCount = 0;
            // The parent is this user control, docked-filled by matlGrid. Its width is read at
            // call time, so the column split follows the control's current size.
            int width = this.matlGrid.Parent.Size.Width;

            // Splits the width 60/40 and takes 4 pixels from each share. With the designer width
            // of 162: (int)97.2 - 4 = 93 for index 0, and (int)64.8 - 4 = 60 for index 1.
            this.matlGrid.ColWidths[0] = (int)(width * 0.6) - 4;
            this.matlGrid.ColWidths[1] = (int)(width * 0.4) - 4;

            // Both data columns are read-only, so the page only displays sizes and the user cannot
            // edit them.
            this.matlGrid.ColStyles[1].ReadOnly = true;
            this.matlGrid.ColStyles[2].ReadOnly = true;

            // Turns off the automatic numbering in the row headers.
            this.matlGrid.NumberedRowHeaders = false;
            // Row 0 is the header row. Column 1 gets the caption for the label column, and column
            // 2 the caption for the size column, marked in millimetres.
            this.matlGrid[0, 1].CellValue = "位置";
            this.matlGrid[0, 2].CellValue = "尺寸(mm)";
            this.bIsConvertToJalnodex = bIsConvert2Jalnodex;
            // The field is passed by ref, but none of the fill methods reassign the grid. They
            // only change its cell values and row count.
            InitalSyncfusionGrid(ref this.matlGrid, jalnodexSectData);
        }

        // 위치에 따른 사이즈 정보 입력
        public void InitalSyncfusionGrid(ref GridControl grid, Section jalnodexSectData)
        {
            // A null section returns without touching the grid. After InitialData this leaves an
            // empty table under the header.
            if (jalnodexSectData == null)
                return;
            // Codes are compared exactly and case-sensitively, and codes listed together share one
            // row layout. A code with no case changes nothing here, so whatever rows the grid
            // already held stay. Through InitialData that means zero rows.
            switch (jalnodexSectData.strShape)
            {
                case "SR":
                    SetData_SR(ref grid, jalnodexSectData);
                    break;
                case "SB":
                    SetData_SB(ref grid, jalnodexSectData);
                    break;
                case "P":
                case "EPC":
                    SetData_P_EPC(ref grid, jalnodexSectData);
                    break;
                case "T":
                case "L":
                    SetData_L_T(ref grid, jalnodexSectData);
                    break;
                case "C":
                case "H":
                    SetData_C_H(ref grid, jalnodexSectData);
                    break;
                case "B":
                case "EBC":
                    SetData_B_EBC(ref grid, jalnodexSectData);
                    break;
                case "2L":
                case "2C":
                case "4L":
                    SetData_2L_2C_4L(ref grid, jalnodexSectData);
                    break;
                case "RBC":
                case "RBO":
                    SetData_RBO_RBC(ref grid, jalnodexSectData);
                    break;
                case "CBO":
                case "CBC":
                    SetData_CBO_CBC(ref grid, jalnodexSectData);
                    break;
                case "RPO":
                case "RPC":
                    SetData_RPO_RPC(ref grid, jalnodexSectData);
                    break;
                case "CPO":
                case "CPC":
                    SetData_CPO_CPC(ref grid, jalnodexSectData);
                    break;
                case "RHB":
                    SetData_RHB(ref grid, jalnodexSectData);
                    break;
                case "CHB":
                    SetData_CHB(ref grid, jalnodexSectData);
                    break;
                case "RHT":
                case "RH2T":
                    SetData_RHT_RH2T(ref grid, jalnodexSectData);
                    break;
                case "2H":
                case "HC1":
                case "HC2":
                case "HT":
                case "H2T":
                    SetData_2H_HC1_HC2_HT_H2T(ref grid, jalnodexSectData);
                    break;
                case "2T1":
                case "2T2":
                case "WOH":
                    SetData_2T1_2T2_WOH(ref grid, jalnodexSectData);
                    break;
                case "1CW1":
                case "1CW2":
                case "2CW1":
                case "2CW2":
                    SetData_1CW1_1CW2_2CW1_2CW2(ref grid, jalnodexSectData);
                    break;
                case "HP":
                    SetData_HP(ref grid, jalnodexSectData);
                    break;

                // These codes get no size rows at all, only the header row.
                case "SBSF":
                case "SPSF":
                case "UDT":
                    grid.RowCount = 0;
                    break;
            }
        }


        #region SetData

        // 원형
        private void SetData_SR(ref GridControl grid, Section jalnodexSectData)
        {
            // One row. For example, dSize[0] = 114.3 gives the row D | "114.30".
            grid.RowCount = 1;
            grid[1, 1].CellValue = "D";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
        }

        /// <summary>  각형강관  </summary>
        private void SetData_SB(ref GridControl grid, Section jalnodexSectData)
        {
            // Two rows, H then B, from dSize[0] and dSize[1]. dSize therefore needs at least two
            // entries.
            grid.RowCount = 2;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
        }

        /// <summary>  원형강관 / 매입형 원형강관  </summary>
        private void SetData_P_EPC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Same two-row shape as SB, but the second value is labelled tw instead of B.
            grid.RowCount = 2;
            grid[1, 1].CellValue = "D";
            grid[2, 1].CellValue = "tw";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
        }

        /// <summary>  L-형강  /  T-형강  </summary>
        private void SetData_L_T(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Four rows, H, B, tw, tf, mapped in order to dSize[0] through dSize[3].
            grid.RowCount = 4;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
        }

        /// <summary>  채널형강  /  H-형강  </summary>
        private void SetData_C_H(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Eight rows. Grid row n shows dSize[n-1], so dSize needs at least eight entries. For
            // example, dSize[6] appears as r1 in row 7.
            grid.RowCount = 8;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B1";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf1";
            grid[5, 1].CellValue = "B2";
            grid[6, 1].CellValue = "tf2";
            grid[7, 1].CellValue = "r1";
            grid[8, 1].CellValue = "r2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[6].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect1.dSize[7].ToString(sFormat);
        }

        /// <summary>  BOX  /  성형BOX형강  </summary>
        private void SetData_B_EBC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {

            // Six rows from dSize[0] to dSize[5]. C sits in row 5 and tf2 in row 6.
            grid.RowCount = 6;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "C";
            grid[6, 1].CellValue = "tf2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }

        /// <summary>  2L - 형강  /  2C - 형강  /  4L - 형강  </summary>
        private void SetData_2L_2C_4L(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Five rows from dSize[0] to dSize[4]. This is the B/EBC layout without the trailing
            // tf2 row.
            grid.RowCount = 5;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "C";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
        }

        /// <summary>  RBO-형강  /  RBC-형강  </summary>
        private void SetData_RBO_RBC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Eight rows. The first two, HC and BC, come from m_Sect2.dSize[0] and [1]. Rows 3 to
            // 8 take m_Sect1.dSize[0] to [5], so the m_Sect1 index is the row minus 3.
            grid.RowCount = 8;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "BC";
            grid[3, 1].CellValue = "H";
            grid[4, 1].CellValue = "B";
            grid[5, 1].CellValue = "tw";
            grid[6, 1].CellValue = "tf";
            grid[7, 1].CellValue = "C";
            grid[8, 1].CellValue = "tf2";

            // Reading m_Sect2 here means both sub-sections must be populated for these shape
            // codes.
            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }

        /// <summary>  CBO-형강  /  CBC-형강  </summary>
        private void SetData_CBO_CBC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Seven rows. Only HC comes from m_Sect2.dSize[0]. Rows 2 to 7 take m_Sect1.dSize[0]
            // to [5], offset by 2, unlike RBO/RBC, which also shows BC.
            grid.RowCount = 7;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "H";
            grid[3, 1].CellValue = "B";
            grid[4, 1].CellValue = "tw";
            grid[5, 1].CellValue = "tf";
            grid[6, 1].CellValue = "C";
            grid[7, 1].CellValue = "tf2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }

        /// <summary>  RPO-형강  /  RPC-형강  </summary>
        private void SetData_RPO_RPC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Four rows. HC and BC come from m_Sect2.dSize[0] and [1], then D and tw from
            // m_Sect1.dSize[0] and [1].
            grid.RowCount = 4;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "BC";
            grid[3, 1].CellValue = "D";
            grid[4, 1].CellValue = "tw";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
        }


        /// <summary>  CPO-형강  /  CPC-형강  </summary>
        private void SetData_CPO_CPC(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Three rows. HC comes from m_Sect2.dSize[0], then D and tw from m_Sect1.dSize[0] and
            // [1].
            grid.RowCount = 3;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "D";
            grid[3, 1].CellValue = "tw";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
        }

        /// <summary>  RHB-형강 </summary>
        private void SetData_RHB(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Eight rows. HC and BC come from m_Sect2, then the unequal-flange profile H, B1, tw,
            // tf1, B2, tf2 from m_Sect1.dSize[0] to [5].
            grid.RowCount = 8;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "BC";
            grid[3, 1].CellValue = "H";
            grid[4, 1].CellValue = "B1";
            grid[5, 1].CellValue = "tw";
            grid[6, 1].CellValue = "tf1";
            grid[7, 1].CellValue = "B2";
            grid[8, 1].CellValue = "tf2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }

        /// <summary>  CHB-형강 </summary>
        private void SetData_CHB(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Seven rows. Same as RHB without BC, so the m_Sect1 values start one row earlier, at
            // row 2.
            grid.RowCount = 7;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "H";
            grid[3, 1].CellValue = "B1";
            grid[4, 1].CellValue = "tw";
            grid[5, 1].CellValue = "tf1";
            grid[6, 1].CellValue = "B2";
            grid[7, 1].CellValue = "tf2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }

        /// <summary>  RHT-형강  /  RH2T-형강 </summary>
        private void SetData_RHT_RH2T(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Ten rows, the largest layout here. HC and BC come from m_Sect2. Rows 3 to 10 map to
            // m_Sect1.dSize[0] to [7], so m_Sect1 needs eight entries.
            grid.RowCount = 10;
            grid[1, 1].CellValue = "HC";
            grid[2, 1].CellValue = "BC";
            grid[3, 1].CellValue = "H";
            grid[4, 1].CellValue = "B";
            grid[5, 1].CellValue = "tw";
            grid[6, 1].CellValue = "tf";
            grid[7, 1].CellValue = "H1";
            grid[8, 1].CellValue = "B1";
            grid[9, 1].CellValue = "tw1";
            grid[10, 1].CellValue = "tf1";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
            grid[9, 2].CellValue = jalnodexSectData.m_Sect1.dSize[6].ToString(sFormat);
            grid[10, 2].CellValue = jalnodexSectData.m_Sect1.dSize[7].ToString(sFormat);
        }

        /// <summary>  2H-형강, HC1, HC2, HT  /  H2T  </summary>
        private void SetData_2H_HC1_HC2_HT_H2T(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Eight rows. The first four rows, H, B, tw, tf, are read from m_Sect2. The next four,
            // H1, B1, tw1, tf1, are read from m_Sect1.
            grid.RowCount = 8;

            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "H1";
            grid[6, 1].CellValue = "B1";
            grid[7, 1].CellValue = "tw1";
            grid[8, 1].CellValue = "tf1";

            // m_Sect2 comes first here. The 2T1/2T2/WOH layout uses the opposite order, so the two
            // cannot be merged without changing which sub-section each label shows.
            grid[1, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect2.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect2.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
        }

        /// <summary>  2T1, 2T2-형강  /  WOH-형강  </summary>
        private void SetData_2T1_2T2_WOH(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Nine rows. H, B, tw, tf come from m_Sect1.dSize[0] to [3], and H1, B1, tw1, tf1 from
            // m_Sect2.dSize[0] to [3].
            grid.RowCount = 9;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "H1";
            grid[6, 1].CellValue = "B1";
            grid[7, 1].CellValue = "tw1";
            grid[8, 1].CellValue = "tf1";
            grid[9, 1].CellValue = "C";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
            grid[7, 2].CellValue = jalnodexSectData.m_Sect2.dSize[2].ToString(sFormat);
            grid[8, 2].CellValue = jalnodexSectData.m_Sect2.dSize[3].ToString(sFormat);
            grid[9, 2].CellValue = 0;
        }

        /// <summary>  1CW1, 1CW2 - 형강  </summary>
        private void SetData_1CW1_1CW2_2CW1_2CW2(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Six rows. The four profile values come from m_Sect1.dSize[0] to [3], then BS and ts
            // from m_Sect2.dSize[0] and [1].
            grid.RowCount = 6;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "BS";
            grid[6, 1].CellValue = "ts";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect2.dSize[0].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect2.dSize[1].ToString(sFormat);
        }

        /// <summary>  HP-형강  </summary>
        private void SetData_HP(ref GridControl grid, Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            // Six rows, all from m_Sect1.dSize[0] to [5]. The two web thicknesses, tw1 and tw2,
            // sit at indexes 2 and 5, with C between them at index 4.
            grid.RowCount = 6;
            grid[1, 1].CellValue = "H";
            grid[2, 1].CellValue = "B";
            grid[3, 1].CellValue = "tw1";
            grid[4, 1].CellValue = "tf";
            grid[5, 1].CellValue = "C";
            grid[6, 1].CellValue = "tw2";

            grid[1, 2].CellValue = jalnodexSectData.m_Sect1.dSize[0].ToString(sFormat);
            grid[2, 2].CellValue = jalnodexSectData.m_Sect1.dSize[1].ToString(sFormat);
            grid[3, 2].CellValue = jalnodexSectData.m_Sect1.dSize[2].ToString(sFormat);
            grid[4, 2].CellValue = jalnodexSectData.m_Sect1.dSize[3].ToString(sFormat);
            grid[5, 2].CellValue = jalnodexSectData.m_Sect1.dSize[4].ToString(sFormat);
            grid[6, 2].CellValue = jalnodexSectData.m_Sect1.dSize[5].ToString(sFormat);
        }
        #endregion

        /// <summary>
        /// Reports success without reading the grid. The columns are read-only, and nothing on this
        /// page is validated or written back.
        /// </summary>
        public bool Apply()
        {

            return true;
        }

        /// <summary>
        /// Read-only access to wizardCur. No method in this class assigns a value to it.
        /// </summary>
        public int WizardCur
        {
            get
            {
                return this.wizardCur;
            }
        }
    }
}
