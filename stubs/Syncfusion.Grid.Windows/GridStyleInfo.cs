// Stand-in for the Syncfusion grid (Syncfusion.Grid.Windows): the cell, row and column styles, the
// designer's cell/width/height entries and the small value types the converter dialog (016) uses.
// A cell style falls back to its row's and then its column's style for every value it has not set
// itself, except the cell value. Text, CellValue and FormattedText are one value.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;

namespace Syncfusion.Windows.Forms.Grid
{
    /// <summary>
    /// Imitates the Syncfusion grid's style and event types with a dictionary of values per style.
    /// Each assignment stores the value and then runs the change callback given to the constructor.
    /// Reading an unset key looks only in the fallbacks' own dictionaries, one level deep, and the
    /// first fallback that holds the key wins. The font is one object per style that never
    /// inherits, and changing it does not run the callback. A list cell takes its drop-down texts
    /// from its data source, using the display-member property when one is found, and otherwise
    /// from its choice list.
    /// </summary>
    public static class GridCellTypeName
    {
        public const string GridListControl = "GridListControl";
    }

    public enum GridBorderStyle { Solid, Custom }

    public enum GridHorizontalAlignment { Left, Center, Right }

    public enum GridResizeCellsBehavior { ResizeAll, ExactRedraw, OutlineHeaders }

    /// <summary>Every drop-down of this grid also takes typed text.</summary>
    public enum GridDropDownStyle { Editable, Resizable }

    public class GridFontInfo
    {
        public bool Bold { get; set; }
        public string Facename { get; set; }
        public bool Italic { get; set; }
        public float Size { get; set; }
        public bool Strikeout { get; set; }
        public bool Underline { get; set; }
        public GraphicsUnit Unit { get; set; }
    }

    public class GridStyleInfo
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>();
        private readonly GridStyleInfo[] fallbacks;
        private readonly Action changed;
        private readonly GridFontInfo font = new GridFontInfo();

        internal GridStyleInfo(Action changed, params GridStyleInfo[] fallbacks)
        {
            this.changed = changed;
            this.fallbacks = fallbacks;
        }

        private T Get<T>(string key, T none, bool inherit = true)
        {
            object v;
            if (values.TryGetValue(key, out v))
                return (T)v;
            if (inherit)
                foreach (GridStyleInfo f in fallbacks)
                    if (f != null && f.values.TryGetValue(key, out v))
                        return (T)v;
            return none;
        }

        private void Set(string key, object value)
        {
            values[key] = value;
            changed?.Invoke();
        }

        public object CellValue { get { return Get<object>("Value", null, false); } set { Set("Value", value); } }
        public string Text { get { return CellValue == null ? string.Empty : CellValue.ToString(); } set { CellValue = value; } }
        public string FormattedText { get { return Text; } set { Text = value; } }
        public bool ReadOnly { get { return Get("ReadOnly", false); } set { Set("ReadOnly", value); } }
        public bool Enabled { get { return Get("Enabled", true); } set { Set("Enabled", value); } }
        public object Tag { get { return Get<object>("Tag", null); } set { Set("Tag", value); } }
        public object DataSource { get { return Get<object>("DataSource", null); } set { Set("DataSource", value); } }
        public string DisplayMember { get { return Get<string>("DisplayMember", null); } set { Set("DisplayMember", value); } }
        public string CellType { get { return Get("CellType", "TextBox"); } set { Set("CellType", value); } }
        public StringCollection ChoiceList { get { return Get<StringCollection>("ChoiceList", null); } set { Set("ChoiceList", value); } }
        public GridDropDownStyle DropDownStyle { get { return Get("DropDownStyle", GridDropDownStyle.Editable); } set { Set("DropDownStyle", value); } }
        public Color BackColor { get { return Get("BackColor", Color.Empty); } set { Set("BackColor", value); } }
        public string CellTipText { get { return Get("CellTipText", string.Empty); } set { Set("CellTipText", value); } }
        public GridHorizontalAlignment HorizontalAlignment { get { return Get("Align", GridHorizontalAlignment.Left); } set { Set("Align", value); } }
        public GridFontInfo Font { get { return font; } }

        /// <summary>Cells of this grid host no controls of their own.</summary>
        public bool HasControl { get { return false; } }
        public System.Windows.Forms.Control Control { get { return null; } }

        internal bool IsList
        {
            get { return DataSource != null || ChoiceList != null || CellType == GridCellTypeName.GridListControl || CellType == "ComboBox"; }
        }

        /// <summary>The texts the drop-down offers: each DataSource item's DisplayMember, or the ChoiceList.</summary>
        internal List<string> Choices()
        {
            List<string> list = new List<string>();
            if (DataSource is IEnumerable items)
            {
                foreach (object item in items)
                {
                    object shown = item;
                    if (item != null && !string.IsNullOrEmpty(DisplayMember))
                    {
                        var prop = item.GetType().GetProperty(DisplayMember);
                        if (prop != null)
                            shown = prop.GetValue(item, null);
                    }
                    list.Add(shown == null ? string.Empty : shown.ToString());
                }
            }
            else if (ChoiceList != null)
            {
                foreach (string s in ChoiceList)
                    list.Add(s);
            }
            return list;
        }
    }

    public class GridCellInfo
    {
        public int Col { get; set; }
        public int Row { get; set; }
        public GridStyleInfo StyleInfo { get; } = new GridStyleInfo(null);
    }

    public class GridColWidth
    {
        public GridColWidth(int index, int size) { Index = index; Size = size; }
        public int Index { get; }
        public int Size { get; }
    }

    public class GridRowHeight
    {
        public GridRowHeight(int index, int size) { Index = index; Size = size; }
        public int Index { get; }
        public int Size { get; }
    }

    public class GridRangeInfo
    {
        public int Top { get; private set; }
        public int Bottom { get; private set; }

        /// <summary>Only the rows are read.</summary>
        public static GridRangeInfo Cells(int top, int left, int bottom, int right)
        {
            // Only the rows are kept here, while a Syncfusion GridRangeInfo also keeps its Left
            // and Right columns.
            return new GridRangeInfo { Top = top, Bottom = bottom };
        }
    }

    public class GridRangeInfoList : List<GridRangeInfo>
    {
        public GridRangeInfo ActiveRange { get { return Count > 0 ? this[Count - 1] : null; } }
    }

    public class GridCellClickEventArgs : EventArgs
    {
        public GridCellClickEventArgs(int rowIndex) { RowIndex = rowIndex; }
        public int RowIndex { get; }
    }

    public delegate void GridCellClickEventHandler(object sender, GridCellClickEventArgs e);

    public class GridCurrentCellMovingEventArgs : System.ComponentModel.CancelEventArgs
    {
        public int RowIndex { get; }
    }

    public delegate void GridCurrentCellMovingEventHandler(object sender, GridCurrentCellMovingEventArgs e);

    public class GridCutPasteEventArgs : EventArgs
    {
        public bool Handled { get; set; }
        public bool Result { get; set; }
        public GridRangeInfoList RangeList { get; }
    }

    public delegate void GridCutPasteEventHandler(object sender, GridCutPasteEventArgs e);

    public class GridTextBoxControl : System.Windows.Forms.TextBox
    {
    }
}
