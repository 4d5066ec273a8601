/*
 * Routes left-button clicks from the drawing view to the operator, selector and figure manager
 * held by the shared CVDFUtil. It checks cases in a fixed order and stops at the first that
 * applies, so a grip hit wins over a figure hit and a figure hit wins over box selection.
 * Interactive picks supply the second point for moves and the opposite corner for box selection,
 * and all selection work targets the SELECT_NAME_USER set.
 */
using System.Windows.Forms;
using System.Collections.Generic;
using VDrawI5;

namespace vDrawUICtrl
{
    /// <summary>
    /// 控件默认的鼠标事件处理类，处理图形的选择、反选及夹点和图形的移动。
    /// </summary>
    public class CViewEventHandle
    {
        /// <summary>
        /// 包含绘图类对象，用于获取绘图的基本数据，执行基本操作时获取坐标点。
        /// </summary>
        private CVDFUtil m_VDFCtrl = null;
        public CViewEventHandle(CVDFUtil pCtrl)
        {
            m_VDFCtrl = pCtrl;
        }
        /// <summary>
        /// 处理鼠标左键事件：按Ctrl键时移动已选择的图形，点在夹点上时移动夹点，
        /// 点在图形上时切换该图形的选择状态，否则按附近的角点框选图形。
        /// </summary>
        /// <param name="MouseData"></param>
        /// <returns>已处理返回1，否则返回0</returns>
        public int DoMouseEvent(CVDrawMouseData MouseData)
        {
            // Non-left buttons, and any click while the operator reports a loop count above zero,
            // are left unhandled with 0.
            if (MouseData.PButtonFlag != 1 || m_VDFCtrl.Operator().GetLoops() > 0)
            {
                return 0;
            }
            if (MouseData.PShiftFlag == 2)
            {
                List<int> lstIDs = null;
                // GetSelectKeys replaces the null list, so lstIDs holds the current non-deleted
                // user selection.
                m_VDFCtrl.Selector().GetSelectKeys(ref lstIDs, CVDFSelector.SELECT_NAME_USER);
                CVDFPoint jd = new CVDFPoint(MouseData.PPos);
                CVDFPoint js = new CVDFPoint();
                if (m_VDFCtrl.Operator().GetLine(jd, out js))
                {
                    m_VDFCtrl.FigMgr().MoveFig(lstIDs, jd, js);
                }
                // This returns 1 even when GetLine yields no line, so a cancelled pick still
                // consumes the click.
                return 1;
            }
            vdFigure pHotFig = null;
            //屏幕坐标转换为图形坐标
            object pt = CVDFDataTool.PointToObject(MouseData.PPos);
            short nGripNub = 0;
            // The grip test runs before the figure test on the same double[3] point; a click on a
            // grip therefore moves the grip instead of toggling the figure's selection.
            if (((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).GetGripFromPOINT(pt, out pHotFig, out nGripNub))
            {
                CVDFPoint jd = new CVDFPoint(MouseData.PPos);
                CVDFPoint js = new CVDFPoint();
                if (m_VDFCtrl.Operator().GetLine(jd, out js))
                {
                    m_VDFCtrl.FigMgr().MoveGrips(CVDF_DraweAdapt.GetIDFromObject(pHotFig), nGripNub, jd, js);
                }
                return 1;
            }
            vdFigure pFig = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).GetEntityFromPOINT(pt);
            if (pFig != null)
            {
                // Passing false keeps the set's current members, so each click adds to or removes
                // from the existing selection.
                if (m_VDFCtrl.Selector().AddSelection(CVDFSelector.SELECT_NAME_USER, false))//查找选择集合，不存在则创建
                {
                    int nFigID = CVDF_DraweAdapt.GetIDFromObject(pFig);
                    List<int> lstFigIDs = new List<int>();
                    lstFigIDs.Add(nFigID);
                    //如果选择集合中已经包括了该图形则反选，否则添加进选择集合中。
                    if (m_VDFCtrl.Selector().FigIsInSelect(nFigID, CVDFSelector.SELECT_NAME_USER))
                    {
                        m_VDFCtrl.Selector().UnSelectFig(lstFigIDs, CVDFSelector.SELECT_NAME_USER, true);
                    }
                    else
                    {
                        m_VDFCtrl.Selector().SelectFig(lstFigIDs, CVDFSelector.SELECT_NAME_USER, true);
                    }
                }
                return 1;
            }
            //没有点在图形上，查找是否有图形的角在指定范围内
            CVDFPoint ptCorner = null;
            CVDFPoint ptFirst = new CVDFPoint(MouseData.PPos);
            if (m_VDFCtrl.Operator().GetConner(ptFirst, out ptCorner))
            {
                List<int> lstFigIDs = new List<int>();
                // MakeSelect picks window or crossing mode from the X order of the click point and
                // the found corner.
                m_VDFCtrl.Selector().MakeSelect(CVDFSelector.SELECT_NAME_USER, ptFirst, ptCorner, out lstFigIDs, true);
                return 1;
            }
            return 0;
        }
    }



}
