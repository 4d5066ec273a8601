/*
 * Pairs each source section or thickness name from the beam, column, brace, wall and slab maps
 * with a target name in a grid. It checks those choices for blanks and duplicates, then registers
 * each pair with the section or thickness mapping service. One InitialData overload must run
 * first: it builds the grid and stores the direction flag in matlGrid.Tag, which Apply, the
 * duplicate check and both grid handlers read. In the five-column layout, a shape column narrows
 * the target list to one of ten shared per-shape lists. Clicking a row or choosing a target looks
 * the section up, scales its sizes to millimetres and hands image and sizes to the owning dialog.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;
using System.Collections.Specialized;
using System.Collections.Generic;

using Midioz=Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using norbevia.util;
using DataBaseXml;

namespace Norbevia.Hub.Service
{
    /// <summary>
    /// Implements IWizard. WizardCur passes back the constructor argument, and Apply returns false
    /// whenever any row has an empty or repeated target.
    /// </summary>
    public class CheckSectionCtrl : UserControl, IWizard
    {
        /// <summary>
        /// Set once by the constructor and returned unchanged by WizardCur.
        /// </summary>
        private int wizardCur;
        /// <summary>
        /// Owning dialog that shows the section image and sizes, and outside convert-to-Norbevia
        /// mode its model is where sections are looked up. It may be null, and then ChangeSectSize
        /// returns before doing anything.
        /// </summary>
        private MainConvertDlg MainDlg;
        /// <summary>
        /// Normal row background, read from row 1's style while the grid is filled. Every path that
        /// paints rows red captures it first, and ReSetCellBkColor paints rows back with it once
        /// their target is valid and unique.
        /// </summary>
        private Color BkColor;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        /// <summary>
        /// The only visible control. Its Tag holds the bool mode flag written by InitialData.
        /// Apply, ReSetCellBkColor and both grid handlers unbox Tag to bool, and unboxing a null
        /// Tag throws, so an InitialData overload must run before the grid is used.
        /// </summary>
        private GridControl matlGrid;

        // 列表类型
        ArrayList ArrayH = new ArrayList();
        /// <summary>
        /// Together with ArrayH above, there is one list per shape code (H, B, P, C, T, L, 2C, 2L,
        /// SB, SR), each holding ExpIconDesc target names. DataToGrid and ReSetNameComboBoxList
        /// append to them. A beam row's column 5 is bound to one of these list objects itself, so
        /// every row of the same shape shares one list and sees entries added later. In this class
        /// the lists are only ever appended to, so each DataToGrid call adds its matching names
        /// again.
        /// </summary>
        ArrayList ArrayB = new ArrayList();
        ArrayList ArrayP = new ArrayList();
        ArrayList ArrayC = new ArrayList();
        ArrayList ArrayT = new ArrayList();
        ArrayList ArrayL = new ArrayList();
        ArrayList Array2C = new ArrayList();
        ArrayList Array2L = new ArrayList();
        ArrayList ArraySB = new ArrayList();
        ArrayList ArraySR = new ArrayList(); 

        /// <summary>
        /// The dlg parameter defaults to null, which turns the preview calls in ChangeSectSize into
        /// no-ops.
        /// </summary>
        public CheckSectionCtrl(int wizardCur, MainConvertDlg dlg=null)
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            this.wizardCur = wizardCur;
            this.MainDlg = dlg;
            // Handlers are attached after InitializeComponent because matlGrid only exists from
            // then on. CellClick refreshes the preview for the clicked row. CurrentCellChanged
            // handles shape switching, the preview and duplicate highlighting.
            matlGrid.CellClick += OnGrid_CellClick;
            matlGrid.CurrentCellChanged += OnGrid_CurrentCellChanged;
        }

        /// <summary>
        /// Eight-map overload. When converting to Norbevia it hands off to the five-column layout;
        /// otherwise it builds three columns with beams and columns sharing one "梁柱" row type.
        /// Headers are written before the null and empty checks, so on either early return the grid
        /// shows headers and zero rows.
        /// </summary>
        public void InitialData(bool convertToNorbevia,
            string mapFromHead, string mapToHead,
            System.Collections.Generic.Dictionary<string, string> mapFromBemMap,
            System.Collections.Generic.Dictionary<string, string> mapFromSlabMap,
            System.Collections.Generic.Dictionary<string, string> mapFromWallMap,
            System.Collections.Generic.Dictionary<string, string> mapToBeamMap,
            System.Collections.Generic.Dictionary<string, string> mapToSlabMap,
            System.Collections.Generic.Dictionary<string, string> mapToWallMap)
        {
            // Stored before anything else so the flag is in place even when a null or empty map
            // causes an early return. Every later reader casts this Tag to bool.
            this.matlGrid.Tag = convertToNorbevia;
            if (convertToNorbevia)
            {
                // The five-column builder writes its own headers, widths and rows, so none of the
                // three-column code below runs in this mode.
                InitialToJalnodexGrid(mapFromHead, mapToHead, mapFromBemMap,
                    mapFromSlabMap, mapFromWallMap, mapToBeamMap,
                    mapToSlabMap, mapToWallMap);
                return;
            }
            matlGrid.ColCount = 3; 
            matlGrid.RowCount = 0;
            // Widths are fractions of the parent's width, not the grid's own. With a 500-pixel
            // parent, column 1 gets (int)(500*0.2)-1 = 99 and columns 2 and 3 get (int)(500*0.4)-1
            // = 199 each. The parent must be set before this call.
            Size size = this.matlGrid.Parent.Size;
            double nWidth = size.Width;
            matlGrid.ColWidths[1] = (int)(nWidth * 0.2) - 1;
            matlGrid.ColWidths[2] = (int)(nWidth * 0.4) - 1;
            matlGrid.ColWidths[3] = (int)(nWidth * 0.4) - 1;
            // Column 3 becomes a drop-down list; each row gets its own DataSource in the loops
            // below.
            matlGrid.ColStyles[3].CellType = GridCellTypeName.GridListControl;
            matlGrid.NumberedRowHeaders = false;
            matlGrid[0, 1].CellValue = "类型";
            matlGrid[0, 2].CellValue = mapFromHead;
            matlGrid[0, 3].CellValue = mapToHead;
            if (mapFromBemMap == null || mapFromSlabMap == null || mapFromWallMap == null)
                return;
            if (mapToBeamMap == null || mapToSlabMap == null || mapToWallMap == null)
                return;
            // Returns only when all three source maps are empty. For example, 0 beams and 2 slabs
            // falls through to build 2 rows.
            int count = mapFromBemMap.Count;
            if (count.Equals(0))
            {
                count = mapFromSlabMap.Count;
                if (count.Equals(0))
                {
                    count = mapFromWallMap.Count;
                    if (count.Equals(0))
                        return;
                }
            }
            // One row per source key, written in the order beams, walls, slabs by the loops below.
            // Row 0 is the header row, so data rows run from 1 to RowCount.
            matlGrid.RowCount = mapFromBemMap.Count + mapFromSlabMap.Count + mapFromWallMap.Count;
            // From 13 rows on, each column loses 6 pixels. For example, 99/199/199 becomes
            // 93/193/193.
            if (matlGrid.RowCount >= 13)
            {
                matlGrid.ColWidths[1] -= 6;
                matlGrid.ColWidths[2] -= 6;
                matlGrid.ColWidths[3] -= 6; 
            }
            // Captured before any row can be painted red, so validation can later restore rows to
            // it.
            BkColor = matlGrid.RowStyles[1].BackColor;
            // Keys are copied into StringCollections so the loops can index them by position and
            // test membership with Contains.
            StringCollection fromBemMapKey = new StringCollection();
            foreach (string s in mapFromBemMap.Keys)
            {
                fromBemMapKey.Add(s);
            }
            StringCollection fromWallMapKey = new StringCollection();
            foreach (string i in mapFromWallMap.Keys)
            {
                fromWallMapKey.Add(i);
            }
            StringCollection fromSlabMapKey = new StringCollection();
            foreach (string j in mapFromSlabMap.Keys)
            {
                fromSlabMapKey.Add(j);
            }
            // Only the keys of the target maps are used; their values play no part in this grid.
            StringCollection toBeamMapVal = new StringCollection();
            foreach (string k in mapToBeamMap.Keys)
            {
                toBeamMapVal.Add(k);
            }
            StringCollection toWallMapVal = new StringCollection();
            foreach (string j in mapToWallMap.Keys)
            {
                toWallMapVal.Add(j);
            }
            StringCollection toSlabMapVal = new StringCollection();
            foreach (string j in mapToSlabMap.Keys)
            {
                toSlabMapVal.Add(j);
            }
            // num3 is the running grid row shared by all three loops, so wall rows start right
            // after the last beam row and slab rows right after the last wall row.
            int num3 = 1;
            for (int i = 0; i < fromBemMapKey.Count; i++)
            {
                // Each row gets a fresh list of every target beam name. Each name is wrapped in
                // ExpIconDesc, and its Name member is what DisplayMember shows.
                ArrayList list = new ArrayList();
                for (int j = 0; j < toBeamMapVal.Count; j++)
                {
                    list.Add(new ExpIconDesc(toBeamMapVal[j]));
                }
                matlGrid[num3, 1].Text = "梁柱";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromBemMapKey[i];
                // The element type rides on the source-name cell. Apply reads it back to pick the
                // mapping service, and rows without it are skipped there.
                matlGrid[num3, 2].Tag = Midioz.ElementType.BEAM;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                // The current mapping preselects the drop-down only when it names an existing
                // target key. Any other value, including an empty one, leaves the cell blank, and
                // Apply then flags the row.
                string str = mapFromBemMap[fromBemMapKey[i]];
                if (toBeamMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "";
                }
                num3++;
            }
            for (int i = 0; i < fromWallMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                for (int k = 0; k < toWallMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toWallMapVal[k]));
                }
                // Same pattern as the beam rows but tagged WALL, so Apply sends these pairs to the
                // thickness service with false.
                matlGrid[num3, 1].Text = "墙";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromWallMapKey[i];
                matlGrid[num3, 2].Tag = Midioz.ElementType.WALL;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromWallMap[fromWallMapKey[i]];
                if (toWallMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "";
                }
                num3++;
            }
            for (int i = 0; i < fromSlabMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                for (int k = 0; k < toSlabMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toSlabMapVal[k]));
                }
                // Slab rows are tagged PLANE, which Apply sends to the thickness service with
                // true.
                matlGrid[num3, 1].Text = "板";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromSlabMapKey[i];
                matlGrid[num3, 2].Tag = Midioz.ElementType.PLANE;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromSlabMap[fromSlabMapKey[i]];
                if (toSlabMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "";
                }
                num3++;
            }
        }

        /// <summary>
        /// Five-column layout used when converting to Norbevia. Beams get a shape picker in column
        /// 4 that filters the section list in column 5; walls and slabs choose from the whole
        /// target list.
        /// </summary>
        public void InitialToJalnodexGrid(string mapFromHead, string mapToHead,
            Dictionary<string, string> mapFromBemMap,
            Dictionary<string, string> mapFromSlabMap,
            Dictionary<string, string> mapFromWallMap,
            Dictionary<string, string> mapToBeamMap,
            Dictionary<string, string> mapToSlabMap,
            Dictionary<string, string> mapToWallMap)
        {
            // Column 1 is the type, 2 the source name, 3 the code, 4 the shape and 5 the target.
            // With a 500-pixel parent the truncated widths are 62, 156, 62, 62 and 156.
            matlGrid.ColCount = 5;
            matlGrid.RowCount = 0;
            Size size = this.matlGrid.Parent.Size;
            double nWidth = size.Width;
            matlGrid.ColWidths[1] = (int)(nWidth * 0.125);
            matlGrid.ColWidths[2] = (int)(nWidth * 0.3125);
            matlGrid.ColWidths[3] = (int)(nWidth * 0.125);
            matlGrid.ColWidths[4] = (int)(nWidth * 0.125);
            matlGrid.ColWidths[5] = (int)(nWidth * 0.3125);
            // Columns 4 and 5 become drop-downs; DataToGrid assigns each row's lists.
            matlGrid.ColStyles[4].CellType = GridCellTypeName.GridListControl;
            matlGrid.ColStyles[5].CellType = GridCellTypeName.GridListControl;
            matlGrid.NumberedRowHeaders = false;
            matlGrid[0, 1].CellValue = "类型";
            matlGrid[0, 2].CellValue = mapFromHead;
            matlGrid[0, 3].CellValue = "规范";
            matlGrid[0, 4].CellValue = "形状";
            matlGrid[0, 5].CellValue = mapToHead;
            if (mapFromBemMap == null || mapFromSlabMap == null || mapFromWallMap == null)
                return;
            if (mapToBeamMap == null || mapToSlabMap == null || mapToWallMap == null)
                return;
            int count = mapFromBemMap.Count;
            if (count.Equals(0))
            {
                count = mapFromSlabMap.Count;
                if (count.Equals(0))
                {
                    count = mapFromWallMap.Count;
                    if (count.Equals(0))
                        return;
                }
            }
            matlGrid.RowCount = mapFromBemMap.Count + mapFromSlabMap.Count + mapFromWallMap.Count;
            // With 13 or more rows only the two name columns shrink, by 10 pixels each; for
            // example 156 becomes 146.
            if (matlGrid.RowCount >= 13)
            {
                matlGrid.ColWidths[2] -= 10;
                matlGrid.ColWidths[5] -= 10; 
            }
            StringCollection fromBemMapKey = new StringCollection();
            foreach (string s in mapFromBemMap.Keys)
            {
                fromBemMapKey.Add(s);
            }
            StringCollection fromWallMapKey = new StringCollection();
            foreach (string i in mapFromWallMap.Keys)
            {
                fromWallMapKey.Add(i);
            }
            StringCollection fromSlabMapKey = new StringCollection();
            foreach (string j in mapFromSlabMap.Keys)
            {
                fromSlabMapKey.Add(j);
            }
            StringCollection toBeamMapVal = new StringCollection();
            foreach (string k in mapToBeamMap.Keys)
            {
                toBeamMapVal.Add(k);
            }
            StringCollection toWallMapVal = new StringCollection();
            foreach (string j in mapToWallMap.Keys)
            {
                toWallMapVal.Add(j);
            }
            StringCollection toSlabMapVal = new StringCollection();
            foreach (string j in mapToSlabMap.Keys)
            {
                toSlabMapVal.Add(j);
            }

            // Read before DataToGrid runs so it holds the normal row color.
            BkColor = matlGrid.RowStyles[1].BackColor;

            // 从行1开始设置
            int startRowIndex = 1;
            // startRowIndex is passed by ref and advanced once per written row. Walls therefore
            // follow beams and slabs follow walls with no gap, and the three counts summed into
            // RowCount above are exactly the rows these calls fill.
            DataToGrid(ref startRowIndex, Midioz.ElementType.BEAM, 
                fromBemMapKey, toBeamMapVal, mapFromBemMap);

            DataToGrid(ref startRowIndex, Midioz.ElementType.WALL,
                fromWallMapKey, toWallMapVal, mapFromWallMap);

            DataToGrid(ref startRowIndex, Midioz.ElementType.PLANE,
                fromSlabMapKey, toSlabMapVal, mapFromSlabMap);
        }



        /// <summary>
        /// 设置构件截面映射
        /// </summary>
        /// <param name="rowIndex">开始行</param>
        /// <param name="ElemType">构件类型</param>
        /// <param name="mapFromList">转换源构件名列表</param>
        /// <param name="mapToList">转换目标构件名列表</param>
        /// <param name="mapFromMap">源目标截面映射集</param>
        public void DataToGrid(ref int rowIndex,
            Midioz.ElementType ElemType,
            StringCollection mapFromList, 
            StringCollection mapToList,
            Dictionary<string, string> mapFromMap)
        {
            // JalnodexSection 类型列表
            ArrayList arrayType = new ArrayList();
            // Unfiltered list of every target name, used as column 5's source for wall and slab
            // rows. arrayType is the shape picker for beam rows. Both are new on each call.
            ArrayList arrayToSect = new ArrayList();

            // The ten shape codes offered in column 4. Each one matches a case in the switches
            // below and in OnGrid_CurrentCellChanged.
            arrayType.Add(new ExpIconDesc("H"));       //  H截面 
            arrayType.Add(new ExpIconDesc("B"));       //  箱型截面 
            arrayType.Add(new ExpIconDesc("P"));       //  P型钢截面 
            arrayType.Add(new ExpIconDesc("C"));       //  C型梁截面 
            arrayType.Add(new ExpIconDesc("T"));       //  T型钢截面 
            arrayType.Add(new ExpIconDesc("L"));       //  L型钢截面 
            arrayType.Add(new ExpIconDesc("2C"));      //  双C型钢截面 
            arrayType.Add(new ExpIconDesc("2L"));      //  双L型钢截面 
            arrayType.Add(new ExpIconDesc("SB"));      //  工字形变截面 
            arrayType.Add(new ExpIconDesc("SR"));      //  圆形变截面 

            // 设置列表值
            for (int j = 0; j < mapToList.Count; j++)
            {
                // Every target name, even a null or empty one, enters the unfiltered list; only
                // named ones are looked up for a shape.
                string valName = mapToList[j];

                arrayToSect.Add(new ExpIconDesc(valName));
                if (valName == null || valName == "")
                    continue;

                // The shape of the section found under this name decides which shared per-shape
                // list receives it. A name with no section, or with a shape outside the ten codes,
                // appears only in the unfiltered list. This also runs on the wall and slab calls,
                // so their target names can reach the shape lists as well.
                Midioz.Section jalnodexSect = MapSectionService.INST.FindDataByNorbeviaName(valName);
                if (jalnodexSect == null) 
                    continue;

                switch (jalnodexSect.strShape)
                {
                    case "H": { ArrayH.Add(new ExpIconDesc(valName)); break; }
                    case "B": { ArrayB.Add(new ExpIconDesc(valName)); break; }
                    case "P": { ArrayP.Add(new ExpIconDesc(valName)); break; }
                    case "C": { ArrayC.Add(new ExpIconDesc(valName)); break; }
                    case "T": { ArrayT.Add(new ExpIconDesc(valName)); break; }
                    case "L": { ArrayL.Add(new ExpIconDesc(valName)); break; }
                    case "2C": { Array2C.Add(new ExpIconDesc(valName)); break; }
                    case "2L": { Array2L.Add(new ExpIconDesc(valName)); break; }
                    case "SB": { ArraySB.Add(new ExpIconDesc(valName)); break; }
                    case "SR": { ArraySR.Add(new ExpIconDesc(valName)); break; }
                }
            }

            // Any type other than PLANE or WALL is labelled 梁柱 and handled as a beam row below.
            string typeName = "梁柱";
            if (ElemType == Midioz.ElementType.PLANE)
                typeName = "板";
            else if (ElemType == Midioz.ElementType.WALL)
                typeName = "墙";

            for (int i = 0; i < mapFromList.Count; i++)
            {
                matlGrid[rowIndex, 1].Text = typeName;
                matlGrid[rowIndex, 1].ReadOnly = true;
                matlGrid[rowIndex, 2].Text = mapFromList[i];
                matlGrid[rowIndex, 2].Tag = ElemType;
                matlGrid[rowIndex, 2].ReadOnly = true;
                // When called from InitialToJalnodexGrid, mapFromList holds this map's own keys,
                // so the indexer finds each one.
                string strMapToSect = mapFromMap[mapFromList[i]];

                // 只有梁、柱、支撑构件才可以选择单元截面
                if (ElemType == Midioz.ElementType.PLANE ||
                    ElemType == Midioz.ElementType.WALL)
                {
                    // Wall and slab rows get no code or shape choice. Column 3 shows --- and
                    // columns 3 and 4 are disabled, while column 5 offers every target name.
                    matlGrid[rowIndex, 3].Text = "---";
                    matlGrid[rowIndex, 3].Enabled = false;
                    matlGrid[rowIndex, 4].Enabled = false;
                    matlGrid[rowIndex, 5].DataSource = arrayToSect;
                }
                else
                {
                    // Beam rows show a fixed, read-only code and get the ten-shape picker.
                    matlGrid[rowIndex, 3].Text = "GB-YB05";
                    matlGrid[rowIndex, 3].ReadOnly = true;
                    matlGrid[rowIndex, 4].DataSource = arrayType;
                    matlGrid[rowIndex, 4].DisplayMember = "Name";

                    if (strMapToSect != null && strMapToSect != "")
                    {
                        // The shape of the currently mapped section preselects column 4 and
                        // narrows column 5 to that shape's shared list; a section of shape H, for
                        // example, gives 'H' and ArrayH. If no section is found, column 4 is blank
                        // and column 5's DataSource is not set here.
                        Midioz.Section jalnodexSect = MapSectionService.INST.FindDataByNorbeviaName(strMapToSect);
                        matlGrid[rowIndex, 4].Text = jalnodexSect != null ? jalnodexSect.strShape : "";

                        switch (jalnodexSect != null ? jalnodexSect.strShape : "")
                        {
                            case "H": { matlGrid[rowIndex, 5].DataSource = ArrayH; break; }
                            case "B": { matlGrid[rowIndex, 5].DataSource = ArrayB; break; }
                            case "P": { matlGrid[rowIndex, 5].DataSource = ArrayP; break; }
                            case "C": { matlGrid[rowIndex, 5].DataSource = ArrayC; break; }
                            case "T": { matlGrid[rowIndex, 5].DataSource = ArrayT; break; }
                            case "L": { matlGrid[rowIndex, 5].DataSource = ArrayL; break; }
                            case "2C": { matlGrid[rowIndex, 5].DataSource = Array2C; break; }
                            case "2L": { matlGrid[rowIndex, 5].DataSource = Array2L; break; }
                            case "SB": { matlGrid[rowIndex, 5].DataSource = ArraySB; break; }
                            case "SR": { matlGrid[rowIndex, 5].DataSource = ArraySR; break; }
                        }
                    }
                    else
                    {
                        // With no current mapping, the beam row has no target list until a shape
                        // is picked in column 4.
                        matlGrid[rowIndex, 5].DataSource = null;
                    }
                    
                }
                matlGrid[rowIndex, 5].DisplayMember = "Name";
                // The target cell is prefilled only when the current mapping is one of the target
                // names. Otherwise it is blank, and Apply reports the row.
                if (mapToList.Contains(strMapToSect))
                {
                    matlGrid[rowIndex, 5].Text = strMapToSect;
                }
                else
                {
                    matlGrid[rowIndex, 5].Text = "";
                }
                // Advances the caller's counter, which is why rowIndex is ref.
                rowIndex++;
            }
        }

        /// <summary>
        /// Twelve-map overload with separate beam, column and brace rows in a three-column layout,
        /// built the same way for either flag value. It has no shape picker and no check that any
        /// source map has entries. It also writes headers only after the null checks, so a null map
        /// leaves the header cells without text.
        /// </summary>
        public void InitialData(bool convertToNorbevia, 
            string mapFromHead, string mapToHead, 
            System.Collections.Generic.Dictionary<string, string> mapFromBeamMap, 
            System.Collections.Generic.Dictionary<string, string> mapFromColmMap, 
            System.Collections.Generic.Dictionary<string, string> mapFromBracMap, 
            System.Collections.Generic.Dictionary<string, string> mapFromSlabMap, 
            System.Collections.Generic.Dictionary<string, string> mapFromWallMap, 
            System.Collections.Generic.Dictionary<string, string> mapToBeamMap, 
            System.Collections.Generic.Dictionary<string, string> mapToColmMap, 
            System.Collections.Generic.Dictionary<string, string> mapToBracMap, 
            System.Collections.Generic.Dictionary<string, string> mapToSlabMap, 
            System.Collections.Generic.Dictionary<string, string> mapToWallMap)
        {
            this.matlGrid.Tag = convertToNorbevia;
            matlGrid.ColCount = 3; 
            matlGrid.RowCount = 0;
            Size size = this.matlGrid.Parent.Size;
            double nWidth = size.Width;
            matlGrid.ColWidths[1] = (int)(nWidth * 0.2) - 1;
            matlGrid.ColWidths[2] = (int)(nWidth * 0.4) - 1;
            matlGrid.ColWidths[3] = (int)(nWidth * 0.4) - 1;
            if (mapFromBeamMap == null || mapFromSlabMap == null || mapFromWallMap == null)
                return;
            if (mapToBeamMap == null || mapToSlabMap == null || mapToWallMap == null)
                return;
            // Rows run beams, columns, braces, walls, slabs, and the loops below write them in
            // that order starting at row 1.
            matlGrid.RowCount = mapFromBeamMap.Count + mapFromColmMap.Count + mapFromBracMap.Count + mapFromSlabMap.Count + mapFromWallMap.Count;
            if (matlGrid.RowCount >= 13)
            {
                matlGrid.ColWidths[1] -= 6;
                matlGrid.ColWidths[2] -= 6;
                matlGrid.ColWidths[3] -= 6; 
            }
            // Column 3 becomes the drop-down; its per-row lists are assigned in the loops.
            matlGrid.ColStyles[3].CellType = GridCellTypeName.GridListControl;
            BkColor = matlGrid.RowStyles[1].BackColor;
            StringCollection fromBemMapKey = new StringCollection();
            foreach (string s in mapFromBeamMap.Keys)
            {
                fromBemMapKey.Add(s);
            }
            StringCollection fromColmMapKey = new StringCollection();
            foreach (string s in mapFromColmMap.Keys)
            {
                fromColmMapKey.Add(s);
            }
            StringCollection fromBracMapKey = new StringCollection();
            foreach (string s in mapFromBracMap.Keys)
            {
                fromBracMapKey.Add(s);
            }
            StringCollection fromWallMapKey = new StringCollection();
            foreach (string i in mapFromWallMap.Keys)
            {
                fromWallMapKey.Add(i);
            }
            StringCollection fromSlabMapKey = new StringCollection();
            foreach (string j in mapFromSlabMap.Keys)
            {
                fromSlabMapKey.Add(j);
            }
            StringCollection toBeamMapVal = new StringCollection();
            foreach (string k in mapToBeamMap.Keys)
            {
                toBeamMapVal.Add(k); 
            }
            StringCollection toColmMapVal = new StringCollection();
            foreach (string k in mapToColmMap.Keys)
            {
                toColmMapVal.Add(k);
            }
            StringCollection toBracMapVal = new StringCollection();
            foreach (string k in mapToBracMap.Keys)
            {
                toBracMapVal.Add(k);
            }
            StringCollection toWallMapVal = new StringCollection();
            foreach (string j in mapToWallMap.Keys)
            {
                toWallMapVal.Add(j);
            }
            StringCollection toSlabMapVal = new StringCollection();
            foreach (string j in mapToSlabMap.Keys)
            {
                toSlabMapVal.Add(j);
            }
            matlGrid.NumberedRowHeaders = false;
            matlGrid[0, 1].CellValue = "类型";
            matlGrid[0, 2].CellValue = mapFromHead;
            matlGrid[0, 3].CellValue = mapToHead;
            // Shared running row for all five loops.
            int num3 = 1;
            for (int i = 0; i < fromBemMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                // "NORBEVIA-" plus the source name is offered as the first choice unless it is
                // already a target. For example, source "S1" offers "NORBEVIA-S1".
                if (!toBeamMapVal.Contains("NORBEVIA-" + fromBemMapKey[i]))
                {
                    list.Add(new ExpIconDesc("NORBEVIA-" + fromBemMapKey[i]));
                }
                for (int k = 0; k < toBeamMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toBeamMapVal[k]));
                }
                // Unlike the eight-map overload, beams and columns get their own labels here, 梁
                // and 柱.
                matlGrid[num3, 1].Text = "梁";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromBemMapKey[i];
                matlGrid[num3, 2].Tag = Midioz.ElementType.BEAM;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                // A beam whose mapped name is not a target defaults to the generated NORBEVIA-
                // name instead of blank, so it passes Apply's empty check; for source S1 the cell
                // shows NORBEVIA-S1.
                string str = mapFromBeamMap[fromBemMapKey[i]];
                if (toBeamMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "NORBEVIA-" + matlGrid[num3, 2].Text;
                }
                num3++;
            }
            for (int i = 0; i < fromColmMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                if (!toColmMapVal.Contains("NORBEVIA-" + fromColmMapKey[i]))
                {
                    list.Add(new ExpIconDesc("NORBEVIA-" + fromColmMapKey[i]));
                }
                for (int k = 0; k < toColmMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toColmMapVal[k]));
                }
                matlGrid[num3, 1].Text = "柱";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromColmMapKey[i];
                // Columns are tagged COLUMN, so Apply registers them with the section service
                // under that type.
                matlGrid[num3, 2].Tag = Midioz.ElementType.COLUMN;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromColmMap[fromColmMapKey[i]];
                if (toColmMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "NORBEVIA-" + matlGrid[num3, 2].Text;
                }
                num3++;
            }
            for (int i = 0; i < fromBracMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                if (!toBracMapVal.Contains("NORBEVIA-" + fromBracMapKey[i]))
                {
                    list.Add(new ExpIconDesc("NORBEVIA-" + fromBracMapKey[i]));
                }
                for (int k = 0; k < toBracMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toBracMapVal[k]));
                }
                matlGrid[num3, 1].Text = "支撑";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromBracMapKey[i];
                // Braces follow the same generated-default rule and are tagged BRACE.
                matlGrid[num3, 2].Tag = Midioz.ElementType.BRACE;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromBracMap[fromBracMapKey[i]];
                if (toBracMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "NORBEVIA-" + matlGrid[num3, 2].Text;
                }
                num3++;
            }
            for (int i = 0; i < fromWallMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                for (int k = 0; k < toWallMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toWallMapVal[k]));
                }
                matlGrid[num3, 1].Text = "墙";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromWallMapKey[i];
                matlGrid[num3, 2].Tag = Midioz.ElementType.WALL;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromWallMap[fromWallMapKey[i]];
                if (toWallMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    // Walls and slabs get no generated default; an unmatched mapping leaves the
                    // cell blank for Apply to flag.
                    matlGrid[num3, 3].Text = "";
                }
                num3++;
            }
            for (int i = 0; i < fromSlabMapKey.Count; i++)
            {
                ArrayList list = new ArrayList();
                for (int k = 0; k < toSlabMapVal.Count; k++)
                {
                    list.Add(new ExpIconDesc(toSlabMapVal[k]));
                }
                matlGrid[num3, 1].Text = "板";
                matlGrid[num3, 1].ReadOnly = true;
                matlGrid[num3, 2].Text = fromSlabMapKey[i];
                matlGrid[num3, 2].Tag = Midioz.ElementType.PLANE;
                matlGrid[num3, 2].ReadOnly = true;
                matlGrid[num3, 3].DataSource = list;
                matlGrid[num3, 3].DisplayMember = "Name";
                string str = mapFromSlabMap[fromSlabMapKey[i]];
                if (toSlabMapVal.Contains(str))
                {
                    matlGrid[num3, 3].Text = str;
                }
                else
                {
                    matlGrid[num3, 3].Text = "";
                }
                num3++;
            }
        }

        public bool Apply()
        {
            // Reads the flag set by InitialData; it decides which column holds the target and the
            // argument order used for registration.
            bool convertToNorbevia = (bool)matlGrid.Tag;
            bool flag = true;
            // A duplicate target stops Apply before any pair is registered. ReSetCellBkColor has
            // already painted both rows red.
            if (!ReSetCellBkColor()) return false;
            for (int i = 0; i < matlGrid.RowCount; i++)
            {
                // Grid rows start at 1, hence i + 1. The target is column 3 in the three-column
                // layout and column 5 in the five-column one.
                string strFromSection = matlGrid[i + 1, 2].FormattedText.Trim();
                string strToSection = matlGrid[i + 1, 3].FormattedText.Trim();
                if (convertToNorbevia) strToSection = matlGrid[i + 1, 5].FormattedText.Trim();

                // Only rows whose source cell carries an element type are mapped; every row
                // written by the InitialData paths has one.
                if(matlGrid[i + 1, 2].Tag!=null)
                {
                    Midioz.ElementType elemType = (Midioz.ElementType)matlGrid[i + 1, 2].Tag;
                    // An empty target paints the row red, sets a tip and clears flag. Later rows
                    // are still checked and painted, but the if (flag) below registers no more
                    // pairs. Pairs registered before the first empty row stay registered.
                    if (string.IsNullOrEmpty(strToSection))
                    {
                        matlGrid.RowStyles[i + 1].BackColor = Color.Red;
                        matlGrid.RowStyles[i + 1].CellTipText = "请设置映射截面";
                        flag = false;
                        continue;
                    }
                    // When not converting to Norbevia, the target column's name becomes the first
                    // argument and the source name the second.
                    if (convertToNorbevia == false)
                    {
                        string text3 = strFromSection;
                        strFromSection = strToSection;
                        strToSection = text3;
                    }
                    // Beams, columns and braces go to the section map with their element type.
                    // Walls and slabs go to the thickness map, where the bool is true for slabs
                    // (PLANE) and false for walls.
                    if (flag)
                    {
                        if (elemType == Midioz.ElementType.BEAM)
                        {
                            MapSectionService.INST.AddNameMap(strFromSection, strToSection, elemType);
                        }
                        if (elemType == Midioz.ElementType.COLUMN)
                        {
                            MapSectionService.INST.AddNameMap(strFromSection, strToSection, elemType);
                        }
                        if (elemType == Midioz.ElementType.BRACE)
                        {
                            MapSectionService.INST.AddNameMap(strFromSection, strToSection, elemType);
                        }
                        if (elemType == Midioz.ElementType.WALL)
                        {
                            MapThicknessService.INST.AddNameMap(strFromSection, strToSection, false);
                        }
                        if (elemType == Midioz.ElementType.PLANE)
                        {
                            MapThicknessService.INST.AddNameMap(strFromSection, strToSection, true);
                        }
                    }
                }
            }
            if (!flag)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 设置截面类型的选择列表
        /// </summary>
        /// <param name="sShape">截面类型</param>
        /// <param name="sName">截面名称</param>
        public void ReSetNameComboBoxList(string sShape, string sName)
        {
            // Appends to the shared list object that beam rows of that shape use as their column 5
            // source. An unrecognised shape adds nothing.
            switch (sShape)
            {
                case "H": { ArrayH.Add(new ExpIconDesc(sName)); break; }
                case "B": { ArrayB.Add(new ExpIconDesc(sName)); break; }
                case "P": { ArrayP.Add(new ExpIconDesc(sName)); break; }
                case "C": { ArrayC.Add(new ExpIconDesc(sName)); break; }
                case "T": { ArrayT.Add(new ExpIconDesc(sName)); break; }
                case "L": { ArrayL.Add(new ExpIconDesc(sName)); break; }
                case "2C": { Array2C.Add(new ExpIconDesc(sName)); break; }
                case "2L": { Array2L.Add(new ExpIconDesc(sName)); break; }
                case "SB": { ArraySB.Add(new ExpIconDesc(sName)); break; }
                case "SR": { ArraySR.Add(new ExpIconDesc(sName)); break; }
            }
        }

        #region Event OnGrid_CurrentCellChanged

        private bool ReSetCellBkColor()
        {
            // Maps each non-empty target name to the first row that used it.
            Dictionary<string, int> toSectNames = new Dictionary<string, int>();
            bool convertToNorbevia = (bool)matlGrid.Tag;

            for (int i = 0; i < matlGrid.RowCount; i++)
            {
                string strToSection = matlGrid[i + 1, 3].FormattedText.Trim();
                if (convertToNorbevia) strToSection = matlGrid[i + 1, 5].FormattedText.Trim(); 
                // For the row being edited, the editor's live text replaces the stored cell text,
                // so a choice not yet committed is checked too. Without a renderer, the stored
                // text stands.
                if (i+1 == matlGrid.CurrentCell.RowIndex)
                {
                    if (matlGrid.CurrentCell.Renderer != null)
                        strToSection = matlGrid.CurrentCell.Renderer.ControlText.Trim();
                }


                // At the first repeat, both rows turn red, the tip goes on the later row, and the
                // method returns false without checking the remaining rows. Example: if rows 1 and
                // 3 both pick X, rows 1 and 3 are painted red when row 3 is reached.
                if (toSectNames.ContainsKey(strToSection))
                {
                    matlGrid.RowStyles[i + 1].BackColor = Color.Red;
                    matlGrid.RowStyles[toSectNames[strToSection]].BackColor = Color.Red;
                    matlGrid.RowStyles[i + 1].CellTipText = "映射截面选择有重复";
                    return false;
                }
                else
                {
                    // Empty targets count neither as duplicates nor as valid, so a row Apply
                    // painted red for being empty stays red until it gets a name.
                    if (strToSection != "")
                    {
                        matlGrid.RowStyles[i + 1].BackColor = BkColor;
                        toSectNames.Add(strToSection, i + 1); 
                    }
                }
            }
            return true;
        }

        public void OnGrid_CurrentCellChanged(Object sender, EventArgs e)
        {
            bool convertToNorbevia = (bool)matlGrid.Tag;
            // The current cell's editor text serves both as the picked shape (column 4) and as the
            // picked section name (target column).
            string strTypeval = matlGrid.CurrentCell.Renderer.ControlText;
            int rowIndex = matlGrid.CurrentCell.RowIndex;
            int colIndex = matlGrid.CurrentCell.ColIndex;

            // Column 4 is the shape and column 5 the target in the five-column layout. Otherwise
            // the shape index is 100, which a three-column grid never reaches, so only target
            // column 3 is handled.
            int typeIndex = 4;
            int valIndex = 5;
            if (!convertToNorbevia)
            {
                typeIndex = 100;
                valIndex = 3; 
            }

            if (colIndex == typeIndex)
            {
                // Here typeIndex + 1 equals valIndex, so the old target list is dropped before the
                // new shape's shared list is bound. An unknown shape leaves it null.
                matlGrid[rowIndex, typeIndex + 1].DataSource = null;
                switch (strTypeval)
                {
                    case "H":   { matlGrid[rowIndex, valIndex].DataSource = ArrayH; break; }
                    case "B":   { matlGrid[rowIndex, valIndex].DataSource = ArrayB; break; }
                    case "P":   { matlGrid[rowIndex, valIndex].DataSource = ArrayP; break; }
                    case "C":   { matlGrid[rowIndex, valIndex].DataSource = ArrayC; break; }
                    case "T":   { matlGrid[rowIndex, valIndex].DataSource = ArrayT; break; }
                    case "L":   { matlGrid[rowIndex, valIndex].DataSource = ArrayL; break; }
                    case "2C":  { matlGrid[rowIndex, valIndex].DataSource = Array2C; break; }
                    case "2L":  { matlGrid[rowIndex, valIndex].DataSource = Array2L; break; }
                    case "SB":  { matlGrid[rowIndex, valIndex].DataSource = ArraySB; break; }
                    case "SR":  { matlGrid[rowIndex, valIndex].DataSource = ArraySR; break; }
                    default: break;
                }
                // The previous target may not belong to the new shape, so the cell is cleared and
                // ChangeSectSize gets an empty name.
                matlGrid[rowIndex, valIndex].Text = "";
                ChangeSectSize("");
                matlGrid[rowIndex, valIndex].DisplayMember = "Name";
            }
            else if (colIndex == valIndex)
            {
                // A new target refreshes the preview and rechecks duplicates. Rows are repainted,
                // but the result is not reported here.
                ChangeSectSize(strTypeval);
                ReSetCellBkColor();
            }
        }

        #endregion

        #region Event OnGrid_CellClick
        public void OnGrid_CellClick(Object sender, GridCellClickEventArgs e)
        {
            // Row 0 is the header row and has no section to show.
            if (e.RowIndex <= 0)
            {
                return;
            }
            // The Jalnodex-side name is in the last column (the mapped-to header) when converting to
            // Jalnodex, and in column 2 (the mapped-from header) otherwise.
            int nNameCol = (bool)matlGrid.Tag ? matlGrid.ColCount : 2;
            string sJalnodexSectName = matlGrid[e.RowIndex, nNameCol].FormattedText.Trim();
            ChangeSectSize(sJalnodexSectName);
        }

        /// <param name="sJalnodexSectName">Norbevia Gen 截面名称</param>
        private void ChangeSectSize(string sJalnodexSectName)
        {
            Midioz.Section sect = null;
            Midioz.Section orgSect = null;
            // Without an owning dialog there is nowhere to show the result.
            if (MainDlg == null)
                return;

            // When converting to Norbevia, the section is looked up by Norbevia name through the
            // service; otherwise it is looked up by name, then index, in the dialog's model.
            if ((bool)matlGrid.Tag)
            {
                // A name with no section clears the dialog's image and sizes and stops.
                orgSect = MapSectionService.INST.FindDataByNorbeviaName(sJalnodexSectName);
                if (orgSect == null)
                {
                    MainDlg.ChangeSectImage("");
                    MainDlg.ChangeSectSize(null);
                    return;
                }
                // Scaling and any database sizes are applied to this new Section built from
                // orgSect. Both parts' size arrays are scaled to millimetres.
                sect = new Midioz.Section(orgSect);
                ConvertUnitLengthToMM(ref sect.m_Sect1.dSize);
                ConvertUnitLengthToMM(ref sect.m_Sect2.dSize);
            }
            else
            {
                // The name is first turned into an index, and the section is then fetched by that
                // index. A null result clears the preview as in the other branch.
                int index = MainDlg.jalnodexModel.FindSection(sJalnodexSectName);
                orgSect = MainDlg.jalnodexModel.FindSection(index);
                if (orgSect == null)
                {
                    MainDlg.ChangeSectImage("");
                    MainDlg.ChangeSectSize(null);
                    return;
                }
                sect = new Midioz.Section(orgSect);
                ConvertUnitLengthToMM(ref sect.m_Sect1.dSize);
                ConvertUnitLengthToMM(ref sect.m_Sect2.dSize);
            }


            DataBaseXml.SectionData section = new DataBaseXml.SectionData();
            DataBaseXml.SectionData section2 = new DataBaseXml.SectionData();

            // Points the section database at the configured XML file before any GetData call
            // below.
            DataBaseXml.SectionDBMgr.INST.SetXmlFilePath(AppPathService.INST.DataSectionXmlPath);
            // When the first part's DBType() is 1, its sizes are replaced by the database entry's
            // size list, and the millimetre values computed above are overwritten. Bracing with a
            // second name copies that entry's first four sizes into slots 4 to 7. Composite
            // sections fill both parts from their own names.
            if (sect.m_Sect1.DBType() == 1)
            {
                if (sect.type == Midioz.SectionType.BEAMCOLUMN)
                {
                    DataBaseXml.SectionDBMgr.INST.GetData(sect.m_Sect1.strName, ref section);
                    sect.m_Sect1.dSize = section.dSizeList;
                }
                else if (sect.type == Midioz.SectionType.BRACING)
                {
                    DataBaseXml.SectionDBMgr.INST.GetData(sect.m_Sect1.strName, ref section);
                    sect.m_Sect1.dSize = section.dSizeList;
                    if (sect.m_Sect1.strName2 != "")
                    {
                        DataBaseXml.SectionDBMgr.INST.GetData(sect.m_Sect1.strName2, ref section2);
                        sect.m_Sect1.dSize[4] = section2.dSizeList[0];
                        sect.m_Sect1.dSize[5] = section2.dSizeList[1];
                        sect.m_Sect1.dSize[6] = section2.dSizeList[2];
                        sect.m_Sect1.dSize[7] = section2.dSizeList[3];
                    }
                }
                else if (sect.type == Midioz.SectionType.COMPOSITE)
                {
                    DataBaseXml.SectionDBMgr.INST.GetData(sect.m_Sect1.strName, ref section);
                    DataBaseXml.SectionDBMgr.INST.GetData(sect.m_Sect2.strName, ref section2);
                    sect.m_Sect1.dSize = section.dSizeList;
                    sect.m_Sect2.dSize = section2.dSizeList;
                }
            }
            // MainDlg was already checked at entry; this is the same test repeated.
            if (MainDlg == null)
                return;
            // The dialog gets the shape code for the picture and the whole section for its size
            // display.
            MainDlg.ChangeSectImage(sect.strShape);
            MainDlg.ChangeSectSize(sect);
        }

        /// <summary>
        /// 单位长度转换为毫米
        /// </summary>
        /// <param name="dSizes"></param>
        private void ConvertUnitLengthToMM(ref double[] dSizes)
        {
            double ratio = 1.0;
            // The ratio comes from the current design length unit, lower-cased and trimmed before
            // comparison.
            string temp = IUnitMgr.Instance().GeomUnitMgr.DesUnit_Length.ToLower().Trim();
            // Example: with unit cm, a size of 12.5 becomes 125. A unit not listed returns without
            // scaling anything.
            switch (temp)
            {
                case "m": ratio = 1000.0; break;
                case "mm": ratio = 1.0; break;
                case "cm": ratio = 10.0; break;
                case "in": ratio = 25.4; break;
                case "ft": ratio = 304.804; break;
                default: return;
            }

            // Ten entries are scaled in place, so the array must hold at least ten values.
            for (int i = 0; i < 10; i++)
            {
                dSizes[i] *= ratio;
            }
        }
        #endregion

        /// <summary>
        /// IWizard member; returns the value passed to the constructor.
        /// </summary>
        public int WizardCur
        {
            get
            {
                return wizardCur;
            }
        }
        #region Component Designer generated code

        private void matlGrid_CellClick(object sender, GridCellClickEventArgs e)
        {

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer's container, which holds errorProvider1, is disposed only on an
            // explicit Dispose call, not from a finalizer.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            GridCellInfo gridCellInfo1 = new GridCellInfo();
            GridCellInfo gridCellInfo2 = new GridCellInfo();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.matlGrid = new Syncfusion.Windows.Forms.Grid.GridControl();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).BeginInit();
            this.SuspendLayout();

            this.openFileDialog1.DefaultExt = "jalnodex";
            this.openFileDialog1.FileName = "openFileDialog1";
            this.openFileDialog1.Filter = "Norbevia Gen文件|*.jalnodex";
            this.openFileDialog1.Title = "打开Midas Gen模型文件";
            this.errorProvider1.ContainerControl = this;
            this.matlGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.matlGrid.ColCount = 1;
            this.matlGrid.ColWidthEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridColWidth[] {
                    new Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)});
            this.matlGrid.DefaultColWidth = 100;
            this.matlGrid.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Custom;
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
            gridCellInfo1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right;
            gridCellInfo2.Col = 0;
            gridCellInfo2.Row = 0;
            gridCellInfo2.StyleInfo.Font.Bold = true;
            gridCellInfo2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right;
            this.matlGrid.GridCells.AddRange(new Syncfusion.Windows.Forms.Grid.GridCellInfo[] {
                    gridCellInfo1,
                    gridCellInfo2});
            this.matlGrid.Location = new System.Drawing.Point(0, 0);
            this.matlGrid.Name = "matlGrid";
            this.matlGrid.ResizeColsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ResizeAll;
            this.matlGrid.ResizeRowsBehavior = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.ResizeAll;
            this.matlGrid.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.matlGrid.RowHeightEntries.AddRange(new Syncfusion.Windows.Forms.Grid.GridRowHeight[] {
                    new Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)});
            this.matlGrid.Size = new System.Drawing.Size(454, 234);
            this.matlGrid.SmartSizeBox = false;
            this.matlGrid.TabIndex = 0;
            this.matlGrid.CellClick += new Syncfusion.Windows.Forms.Grid.GridCellClickEventHandler(this.matlGrid_CellClick);

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.matlGrid);
            this.Name = "CheckSectionCtrl";
            this.Size = new System.Drawing.Size(454, 234);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.matlGrid)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
