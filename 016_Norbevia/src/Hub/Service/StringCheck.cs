/*
 * Static helpers check that a control's text parses as a double or int, or matches a ComboBox
 * item. On failure they set an ErrorProvider message, focus the control and return false; on
 * success they clear the provider and return true. A separate pair of static fields remembers one
 * TabControl and a tab index so a caller can switch the selection back. Callers set UsedTabControl
 * and OldTabSelect before calling TabSelectReturn. IconDesc is a small holder of shape, standard,
 * name and image index strings.
 */
using System;
using System.Windows.Forms;

namespace Norbevia.Hub.Service
{
    public class StringCheck
    {
        /// <summary>
        /// Static, so the whole program shares one saved tab index and one tab control.
        /// </summary>
        static int nOldTabSelect;
        public static int OldTabSelect
        {
            set { nOldTabSelect = value; }
            get { return nOldTabSelect; }
        }

        static TabControl tabcontrol;
        public static TabControl UsedTabControl
        {
            set { tabcontrol = value; }
            get { return tabcontrol; }
        }

        /// <summary>
        /// Does nothing until UsedTabControl is set, and only moves the selection when it differs
        /// from the saved index: saved 1, selected 3, then tab 1 is selected.
        /// </summary>
        public static void TabSelectReturn()
        {
            if (tabcontrol != null && tabcontrol.SelectedIndex != nOldTabSelect)
                tabcontrol.SelectedIndex = nOldTabSelect;
        }


        public static bool IsPositiveDouble(string str, Control control, ErrorProvider errorShow)
        {
            double result = 0;
            try
            {
                result = System.Convert.ToDouble(str);

                // Clear removes every error on this ErrorProvider, not just this control's. It
                // runs before the sign check, so a negative value shows only its own message.
                errorShow.Clear();

                // Zero passes here: "0" returns true, while "-0.5" returns false.
                if (result < 0)
                {
                    errorShow.SetError(control, "不能为负数，请输入正数值");
                    control.Focus();
                    return false;
                }

                return true;
            }
            catch (System.Exception)
            {
                // result is still 0 when the conversion throws, so bad text such as "abc" is
                // replaced by "0".
                control.Text = result.ToString();
                errorShow.SetError(control, "请输入正数值");
                control.Focus();
                return false;
            }
        }


        public static bool IsDouble(string str, Control control, ErrorProvider errorShow)
        {
            double result = 0;
            try
            {
                result = System.Convert.ToDouble(str);

                errorShow.Clear();

                return true;
            }
            catch (System.Exception)
            {
                control.Text = result.ToString();
                errorShow.SetError(control, "请输入正确的数值");
                control.Focus();
                return false;
            }
        }

        public static bool IsPositiveInt(string str, Control control, ErrorProvider errorShow)
        {
            int result = 0;
            try
            {
                result = System.Convert.ToInt32(str);

                errorShow.Clear();

                // Unlike IsPositiveDouble, zero is rejected here: "0" returns false.
                if (result <= 0)
                {
                    errorShow.SetError(control, "不能为负数，请输入正整数值");
                    control.Focus();
                    return false;
                }

                return true;
            }
            catch (System.Exception)
            {
                // Decimals such as "2.5" and out-of-range values such as "3000000000" also throw
                // and end up here, and the control's text becomes "0".
                control.Text = result.ToString();
                errorShow.SetError(control, "请输入正整数值");
                control.Focus();
                return false;
            }
        }


        public static bool IsInt(string str, Control control, ErrorProvider errorShow)
        {
            int result = 0;
            try
            {
                result = System.Convert.ToInt32(str);

                errorShow.Clear();

                return true;
            }
            catch (System.Exception)
            {
                control.Text = result.ToString();
                errorShow.SetError(control, "请输入正确的整数值");
                control.Focus();
                return false;
            }
        }

        /// <summary>
        /// Compares the whole string with each item's ToString, exactly and case-sensitively, and
        /// stops at the first match. An empty item list always fails.
        /// </summary>
        public static bool CheckComboBoxData(string str, ComboBox control, ErrorProvider errorShow)
        {
            bool bCheck = false;
            for (int i = 0; i < control.Items.Count; i++)
            {
                if (str == control.Items[i].ToString())
                {
                    bCheck = true;
                    break;
                }
            }

            if (bCheck)
            {
                errorShow.Clear();
                return bCheck;
            }

            errorShow.SetError(control, "请输入已设定好的选项");
            control.Focus();
            return bCheck;
        }
    }

    #region IconDesc

    /// <summary>
    /// Shape, Standard and Name are fixed at construction; only ImageIndex can change afterwards.
    /// </summary>
    public class IconDesc
    {
        public IconDesc(string strShape, string strStandard, string strName, int _imageIndex)
        {
            shape = strShape;
            standard = strStandard;
            name = strName;
            this._imageIndex = _imageIndex;
        }

        private string shape;
        public string Shape
        {
            get { return shape; }
        }

        private string standard;
        public string Standard
        {
            get { return standard; }
        }

        private string name;
        public string Name
        {
            get { return name; }
        }

        private int _imageIndex;
        public int ImageIndex
        {
            get { return _imageIndex; }
            set { this._imageIndex = value; }
        }

        /// <summary>
        /// Returns an empty string, so an IconDesc shown in a list control without a DisplayMember
        /// has blank text.
        /// </summary>
        public override string ToString()
        {
            return "";
        }
    }

    #endregion

}
