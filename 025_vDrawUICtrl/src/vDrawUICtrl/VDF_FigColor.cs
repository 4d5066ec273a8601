/*
 * Describes a color as a mode encoded in m_ColorIndex, plus separately stored RGB values and a
 * transparency value. The Set* methods change the mode and the Is* methods test it, while the Get*
 * methods return stored values whatever the mode is. A new color is by layer, with RGB all 255 and
 * transparency 255, and the copy constructor copies all five fields.
 */
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.vdPrimaries;

namespace vDrawUICtrl
{
    /// <summary>
    /// 颜色定义类
    /// </summary>
    public class VDF_FigColor
    {

        #region 成员变量
        /// <summary>
        /// -1 means by layer, -2 by block, -3 by RGB, and zero or more a color index; SetByIndex
        /// does not check its argument, so SetByIndex(-3) makes IsByRGB true and SetByIndex(-4)
        /// makes every Is* test false.
        /// </summary>
        int m_ColorIndex; // 颜色索引

        uint m_nTransParent; //Argb透视

        int m_nRVal; // R

        int m_nGVal; // G

        int m_nBVal; // B
        #endregion
        public VDF_FigColor()
        {
            SetByLayer();
            m_nTransParent = 255;
            m_nRVal = 255;
            m_nGVal = 255;
            m_nBVal = 255;
        }

        public VDF_FigColor(VDF_FigColor color)
        {
            m_ColorIndex = color.m_ColorIndex;
            m_nTransParent = color.m_nTransParent;
            m_nRVal = color.m_nRVal;
            m_nGVal = color.m_nGVal;
            m_nBVal = color.m_nBVal;
        }


        public bool IsByIndex()
        {
            return m_ColorIndex >= 0;
        }


        public bool IsByRGB()
        {
            return m_ColorIndex == -3;
        }


        public int GetRVal()
        {
            return m_nRVal;
        }


        public int GetGVal()
        {
            return m_nGVal;
        }


        public int GetBVal()
        {
            return m_nBVal;
        }


        public int GetColorIndex()
        {
            return m_ColorIndex;
        }


        public void SetByIndex(int nColor)
        {
            m_ColorIndex = nColor;
        }


        public void SetByRGBVal(int nRVal, int nGVal, int nBVal)
        {
            m_ColorIndex = -3;
            m_nRVal = nRVal;
            m_nGVal = nGVal;
            m_nBVal = nBVal;
        }


        /// <summary>
        /// Unlike SetByRGBVal this keeps the current mode: after SetByIndex(5) and SetRGBVal(10,
        /// 20, 30), IsByIndex is still true while GetRVal returns 10.
        /// </summary>
        public void SetRGBVal(int nRVal, int nGVal, int nBVal)
        {
            m_nRVal = nRVal;
            m_nGVal = nGVal;
            m_nBVal = nBVal;
        }


        public void SetByLayer()
        {
            m_ColorIndex = -1;
        }


        public void SetByBlock()
        {
            m_ColorIndex = -2;
        }


        public bool IsByLayer()
        {
            return m_ColorIndex == -1;
        }


        public bool IsByBlock()
        {
            return m_ColorIndex == -2;
        }


        public uint GetTransParent()
        {
            return m_nTransParent;
        }


        public void SetTransParent(uint nTrans)
        {
            m_nTransParent = nTrans;
        }
    }
}
