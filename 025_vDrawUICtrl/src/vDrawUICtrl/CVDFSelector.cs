/*
 * Manages named selection sets in the active document. It finds or creates sets by name, adds and
 * removes figures by integer ID, lists members, builds sets from layer and type filters or from
 * two corners, joins a set's segments and reports a set's bounding box. Every call reaches the
 * document through the shared CVDFUtil, so the sets live in the document and not in this object.
 * After membership changes, one private helper updates grips and highlighting through the figure
 * manager. Freeing a set reads its member IDs before emptying it so that those highlights can
 * still be cleared.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;
using VDrawI5;

namespace vDrawUICtrl
{
    /// <summary>
    /// 图形选择类
    /// </summary>
    public class CVDFSelector
    {
        /// <summary>
        /// Set name the default mouse handler uses for the user's interactive selection.
        /// </summary>
        public const string SELECT_NAME_USER = "SELECT_NAME_USER";
        public const string SELECT_NAME_TMP = "SELECT_NAME_TMP";

        #region IVDFSelector Impl

        /// <summary>
        /// This is the only link to the drawing control; each method asks it for the active
        /// document at call time, so switching documents changes which sets these methods see.
        /// </summary>
        CVDFUtil m_VDFCtrl = null;

        public CVDFSelector(CVDFUtil pCtrl)
        {
            m_VDFCtrl = pCtrl;
            Initial();
        }

        public void Initial()
        {
        }

        /// <summary>
        /// 获取当前已选择的图形ID集合
        /// </summary>
        /// <param name="lstFigIDs">图形ID集合</param>
        /// <param name="strName">选择集合的名称</param>
        /// <returns>返回图形数量</returns>
        public int GetSelectKeys(ref List<int> lstFigIDs, string strName)
        {
            // The output is always replaced by a new list, so a caller may pass null; when no set
            // has this name, the list stays empty and 0 is returned.
            lstFigIDs = new List<int>();
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel != null)
            {
                // The set is walked with its Start/Next cursor until it yields null; figures
                // flagged Deleted are skipped, so the returned count can be less than the set's
                // item count.
                vdFigure pFig = pSel.Start;
                while (pFig != null)
                {
                    if (!pFig.Deleted)
                    {
                        lstFigIDs.Add(CVDF_DraweAdapt.GetIDFromObject(pFig));
                    }
                    pFig = pSel.Next;
                }
            }
            return lstFigIDs.Count;
        }

        /// <summary>
        /// 创建一个选择集合（屏幕图层）
        /// </summary>
        /// <param name="strName">集合的命名</param>
        /// <param name="bClear">是否清除该命名集合中的图形</param>
        /// <returns>是否添加成功</returns>
        public bool AddSelection(string strName, bool bClear)
        {
            // Find-or-create: an existing set of this name is reused, and its members are kept
            // unless bClear is true.
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.Add(strName);
            }
            if (pSel == null)
            {
                return false;
            }

            if (bClear)
            {
                // Clearing here removes membership only and leaves grips and highlights as they
                // are, whereas FreeSelect updates them before clearing.
                pSel.RemoveAll();
            }
            return true;
        }

        /// <summary>
        /// 选择指定图形ID集合到命名集合中
        /// </summary>
        /// <param name="lstID">所有要选择的图形ID</param>
        /// <param name="strName">命名集合</param>
        /// <param name="bHighlight">是否绘制该集合在屏幕上</param>
        /// <returns></returns>
        public bool SelectFig(List<int> lstID, string strName, bool bHighlight)
        {
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.Add(strName);
            }
            if (pSel == null)
            {
                return false;
            }
            foreach (int nID in lstID)
            {
                // IDs that resolve to no figure are skipped, but the whole lstID, unresolved IDs
                // included, is still handed to _AfterSelUnSel.
                vdFigure pFig = CVDF_DraweAdapt.GetFromID(nID, m_VDFCtrl.PVDFCtrl().ActiveDocument);
                if (pFig != null)
                {
                    pSel.AddItem(pFig);
                }
            }
            _AfterSelUnSel(lstID, true, bHighlight);
            return true;
        }

        /// <summary>
        /// 从命名集合中反选指定的图形ID，并清除其在屏幕上的绘制
        /// </summary>
        /// <param name="lstID">指定的图形ID</param>
        /// <param name="strName">命名空间</param>
        /// <param name="bHighlight">高亮标志</param>
        /// <returns></returns>
        public bool UnSelectFig(List<int> lstID, string strName, bool bHighlight)
        {
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            // Unlike SelectFig, this does not create a missing set; it returns false and touches
            // no highlights.
            if (pSel == null)
            {
                return false;
            }
            foreach (int nID in lstID)
            {
                vdFigure pFig = CVDF_DraweAdapt.GetFromID(nID, m_VDFCtrl.PVDFCtrl().ActiveDocument);
                if (pFig != null)
                {
                    pSel.RemoveItem(pFig);
                }
            }
            _AfterSelUnSel(lstID, false, bHighlight);
            return true;
        }

        /// <summary>
        /// 查询指定ID的图形是否在选择集合中
        /// </summary>
        /// <param name="nID">查询ID</param>
        /// <param name="strName">命名集合的名称</param>
        /// <returns>是否位于该集合中</returns>
        public bool FigIsInSelect(int nID, string strName)
        {
            List<int> lstIDs = new List<int>();
            GetSelectKeys(ref lstIDs, strName);
            // Membership is tested on the ID list from GetSelectKeys, so a deleted figure still
            // held by the set reports false, as does any ID when the set does not exist.
            return lstIDs.IndexOf(nID) >= 0;
        }

        /// <summary>
        /// 获取当前所有创建的选择集合的名称
        /// 选择集合是存在于图形中的用于辅助操作涉及图形的标记
        /// </summary>
        /// <param name="arNames">集合名称</param>
        /// <returns>所有选择集合的数量</returns>
        public int GetAllSelectsion(out List<string> arNames)
        {
            arNames = new List<string>();
            // The count is captured once in the loop initializer as i, with j as the index; null
            // entries are skipped, so the returned count can be below the document's set count.
            for (int i = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.Count, j = 0; j < i; j++)
            {
                vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections[j];
                if (pSel != null)
                {
                    arNames.Add(pSel.Name);
                }
            }
            return arNames.Count;
        }

        /// <summary>
        /// 清除指定集合中的所有选择，并清除该集合在屏幕上绘制的选择部分
        /// </summary>
        /// <param name="strName"></param>
        /// <param name="bFreeHigh"></param>
        /// <returns></returns>
        public bool FreeSelect(string strName, bool bFreeHigh)
        {
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                // A missing set counts as success, so FreeAllSelect and DelSelection can call this
                // without checking first.
                return true;
            }
            List<int> arrFigIDs = new List<int>();
            // IDs are collected before RemoveAll because, after emptying, GetSelectKeys would
            // return nothing and the grips and highlights of the former members could not be
            // cleared.
            GetSelectKeys(ref arrFigIDs, strName);
            // With bSelect false, the helper clears grips and highlights whatever bFreeHigh says.
            _AfterSelUnSel(arrFigIDs, false, bFreeHigh);
            pSel.RemoveAll();
            return true;
        }

        /// <summary>
        /// 确认指定的集合名称是否已经创建
        /// </summary>
        /// <param name="strName"></param>
        /// <returns></returns>
        public bool ExistSelect(string strName)
        {
            return ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName) != null;
        }

        /// <summary>
        /// 将指定集中的线段对象执行连接操作
        /// </summary>
        /// <param name="strName">指定集合的名称</param>
        /// <param name="dtol">精度参数</param>
        /// <returns>返回连接后的图形ID，如果是一个多线段则该ID有效，否则为0</returns>
        public int JoinSelection(string strName, double dtol)
        {
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                return 0;
            }
            // The control's utility object joins the whole set within tolerance dtol, and the
            // resulting polyline is turned back into an ID.
            vdPolyline polyL = ((vdUtility)m_VDFCtrl.PVDFCtrl().Utility).JoinSelection(pSel, dtol);
            return CVDF_DraweAdapt.GetIDFromObject(polyL);
        }

        /// <summary>
        /// 清除所有已经创建的集合中的图形
        /// </summary>
        /// <param name="bFreeHigh"></param>
        /// <returns></returns>
        public bool FreeAllSelect(bool bFreeHigh)
        {
            List<string> arrNames = null;
            int nCount = GetAllSelectsion(out arrNames);
            for (int i = 0; i < nCount; i++)
            {
                // Names are gathered first and then freed one by one, and each FreeSelect looks
                // its set up again by name.
                FreeSelect(arrNames[i], bFreeHigh);
            }
            return true;
        }

        /// <summary>
        /// 从图形中删除指定集合，删除前先清除其选择
        /// </summary>
        /// <param name="strName"></param>
        /// <param name="bFreeHigh"></param>
        /// <returns></returns>
        public bool DelSelection(string strName, bool bFreeHigh)
        {
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                return true;
            }
            // Freeing before removal clears the members' grips and highlights while the set can
            // still be enumerated; the result then depends only on whether the document removed
            // the set.
            FreeSelect(strName, bFreeHigh);
            bool bRet = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.RemoveItem(pSel);
            return bRet;
        }

        /// <summary>
        /// 清除所有创建的集合
        /// </summary>
        /// <param name="bFreeHigh">高亮标志</param>
        /// <returns></returns>
        public bool DelAllSelect(bool bFreeHigh)
        {
            // Every set is emptied and its highlights are cleared before FreeAll drops the sets
            // themselves from the document.
            FreeAllSelect(bFreeHigh);
            ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FreeAll();
            return true;
        }

        /// <summary>
        /// 获取指定集合的包围盒范围
        /// </summary>
        /// <param name="strName">指定集合名称</param>
        /// <param name="arSize">范围数据</param>
        /// <returns>是否成功获取</returns>
        public bool GetBoundry(string strName, out double[] arSize)
        {
            arSize = null;
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                return false;
            }
            // Success needs at least six extent values; on a false return, arSize may still hold
            // the shorter array.
            arSize = (double[])pSel.GetBoundExtends();
            if (arSize == null || arSize.Length < 6)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 使用过滤条件创建一个新的选择集合
        /// </summary>
        /// <param name="aLayerName">指定的图层名称，数组为空则不考虑图层过滤</param>
        /// <param name="figtype">指定图形类型，数组为空则不考虑图形类型过滤</param>
        /// <param name="arrIDs">返回符合过滤条件的图形ID集合</param>
        /// <param name="strName">创建的集合的名称</param>
        /// <param name="bHight">是否在屏幕上同步绘制该集合的图形</param>
        /// <returns>是否成功</returns>
        public bool MakeSelect(List<string> aLayerName, List<string> figtype, out List<int> arrIDs, string strName, bool bHight)
        {
            arrIDs = new List<int>();
            // A null or empty list becomes null here, which is how no layer restriction or no
            // figure-type restriction is passed to CreateFilter.
            object aLayName = CVDFDataTool.StringToObject(aLayerName);
            object figType = CVDFDataTool.StringToObject(figtype);
            vdFilterObject filter = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.CreateFilter(figType, aLayName);
            // FilterSelect creates the set by name, and its members are then read with the same
            // Start/Next walk as GetSelectKeys, skipping deleted figures.
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FilterSelect(strName, filter);
            vdFigure pFig = pSel.Start;
            while (pFig != null)
            {
                if (!pFig.Deleted)
                {
                    arrIDs.Add(CVDF_DraweAdapt.GetIDFromObject(pFig));
                }
                pFig = pSel.Next;
            }
            _AfterSelUnSel(arrIDs, true, bHight);
            return true;
        }

        /// <summary>
        /// 使用两个角点作为过滤条件创建一个选择集合
        /// </summary>
        /// <param name="strName">新创建的选择集合名称</param>
        /// <param name="pt1">第一个角点</param>
        /// <param name="pt2">第二个角点</param>
        /// <param name="arrIDs">返回创建的选择集合中的图形ID</param>
        /// <param name="bHight">是否在屏幕上绘制该集合</param>
        /// <returns>选择集合中的图形数量</returns>
        public int MakeSelect(string strName, CVDFPoint pt1, CVDFPoint pt2, out List<int> arrIDs, bool bHight)
        {
            // A first corner to the right of the second picks crossing ("C"), otherwise window
            // ("W"): with pt1.X = 10 and pt2.X = 5 the mode is C, and with equal X values it is W.
            bool bC = pt1.Pos_X > pt2.Pos_X;
            string strSelType = bC ? "C" : "W";
            return MakeSelect(strName, pt1, pt2, strSelType, out arrIDs, bHight);
        }

        /// <summary>
        /// 使用给定了过滤类型的两个角点作为过滤条件创建一个选择集合
        /// </summary>
        /// <param name="strName">新创建的选择集合名称</param>
        /// <param name="pt1">第一个角点</param>
        /// <param name="pt2">第二个角点</param>
        ///<param name="strSelType">选择类型，W为窗口，C为交叉</param>
        /// <param name="arrIDs">返回创建的选择集合中的图形ID</param>
        /// <param name="bHight">是否在屏幕上绘制该集合</param>
        /// <returns>选择集合中的图形数量，创建失败返回0</returns>
        public int MakeSelect(string strName, CVDFPoint pt1, CVDFPoint pt2, string strSelType, out List<int> arrIDs, bool bHight)
        {
            arrIDs = new List<int>();
            // As in AddSelection, an existing set of that name is reused, so the name lookup in
            // GetSelectKeys finds this set and not an older one of the same name.
            vdSelection pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.FindName(strName);
            if (pSel == null)
            {
                pSel = ((vdDocument)m_VDFCtrl.PVDFCtrl().ActiveDocument).Selections.Add(strName);//直接创建，重名的也不建议使用(除了临时选择集合);
            }
            if (pSel == null)
            {
                return 0;
            }
            // The mode string and both corners are converted to the object forms the set's Select
            // call takes, with each corner becoming a double[3].
            object vType = strSelType;
            object vP1 = CVDFDataTool.PointToObject(pt1);
            object vP2 = CVDFDataTool.PointToObject(pt2);
            pSel.Select(vType, vP1, vP2);
            // Membership is read back by name after Select, so the returned count and IDs exclude
            // deleted figures.
            int nRet = GetSelectKeys(ref arrIDs, strName);
            _AfterSelUnSel(arrIDs, true, bHight);
            return nRet;
        }

        /// <summary>
        /// Grips and highlights change when bHightLight is true or when unselecting. Selecting with
        /// the flag shows them, selecting without it leaves them alone, and unselecting always
        /// hides them, so UnSelectFig(ids, name, false) still clears them.
        /// </summary>
        private void _AfterSelUnSel(List<int> lstID, bool bSelect, bool bHightLight)
        {
            if (bHightLight || !bSelect)
            {
                m_VDFCtrl.FigMgr().ShowGrips(lstID, bSelect);
                m_VDFCtrl.FigMgr().Highlight(lstID, bSelect);
            }
        }

        #endregion
    }

}
