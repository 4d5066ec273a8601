/*
 * Exposes a UI control's layout/style manager and figure manager as flat entry points, each taking
 * a receiver pointer o plus native arguments. Each method converts its inputs into managed values,
 * such as char* to string, int flag to bool, ID-list pointer to List<int>, and color or point
 * pointer to a managed object. It then calls the matching method on
 * m_pUIControl.FigUtil().StyleMgr() or FigMgr() and converts the answer back, with bool results
 * returned as 1 or 0. The native type names are all aliased to System.Int32, so every such pointer
 * is an int* here. State lives in the shared m_pUIControl rather than in o, which FigMgr_Construct
 * only stamps with pUtil's address.
 */
using System;
using System.Collections.Generic;

using vDrawUICtrl;

using CMITC_FigStyleMgr = System.Int32;
using CStringArray = System.Int32;
using CMITC_FigIDList = System.Int32;
using CMITC_FigMgr = System.Int32;
using CMITC_FigUtil = System.Int32;
using CMITC_FigBase = System.Int32;
using CMITC_FigSet = System.Int32;
using CMITC_FigPoint3D = System.Int32;
using BELSAZO_FigColor = System.Int32;

/// <summary>
/// 图元样式管理
/// </summary>
partial class Module1
{
    /// <summary>
    /// 删除布局
    /// </summary>
    /// <param name="strName">布局名称</param>
    /// <returns>操作是否成功</returns>
    internal static unsafe int FigStyleMgr_DeleteLayout(CMITC_FigStyleMgr * o,char * strName)
    {
        // new string(char*) copies characters up to the first null char, so strName must be
        // null-terminated; the manager's true or false is then turned into 1 or 0 for the native
        // caller, a pattern the other bool-returning wrappers below repeat.
        return m_pUIControl.FigUtil().StyleMgr().DeleteLayout(
                      new string(strName)) ? (int)1 : (int)0;
    }
    internal static unsafe void FigStyleMgr_RemoveAllEntity(CMITC_FigStyleMgr * o,char * strName)
    {
        // Void on this side, so the caller gets no success flag here, unlike the RemoveEntity
        // wrapper that follows.
        m_pUIControl.FigUtil().StyleMgr().RemoveAllEntity(new string(strName));
    }

    internal static unsafe int FigStyleMgr_RemoveEntity(CMITC_FigStyleMgr * o,char * strName,int nID)
    {
        // Both the layout name and the entity ID nID go to the manager; a false result, for
        // whatever reason the manager reports it, comes back as 0.
        return m_pUIControl.FigUtil().StyleMgr().RemoveEntity(new string(strName), nID) ? (int)1 : (int)0;
    }
    internal static unsafe int FigStyleMgr_GetAllLayout(CMITC_FigStyleMgr * o,CStringArray * lstLayout)
    {
        // Holds the manager's own int result, which is returned unchanged rather than folded into
        // 1 or 0.
        int nReturn = 0;
        // Passed by ref, so GetAllLayout may fill this list or replace it with another instance;
        // the list read afterwards is whatever the call left behind.
        List<string> lstLyaout = new List<string>();

        nReturn = m_pUIControl.FigUtil().StyleMgr().GetAllLayout(ref lstLyaout);

        // Copies the names into the caller's string array even when nReturn signals nothing found,
        // so lstLayout is written on every call.
        ToCStringArray(lstLyaout, lstLayout);

        return nReturn;
    }
}



/// <summary>
/// 图元管理类
/// </summary>
partial class Module1
{
    internal static unsafe void FigIDList_Destruct(CMITC_FigIDList * o)
    {
        // Teardown consists only of clearing the list's contents through ClearCMITC_FigIDList; o
        // itself is left for the caller to release.
        ClearCMITC_FigIDList(o);
    }

    /// <summary>
    /// Writes pUtil's address, cast to int, into the first int slot of o; the wrappers in this
    /// class reach the manager through m_pUIControl and not through that slot.
    /// </summary>
    internal static unsafe CMITC_FigMgr * FigMgr_Construct(CMITC_FigMgr * o,CMITC_FigUtil * pUtil)
    {
        *(int *)o = (int)pUtil;        
        // Returning o lets the caller use the result of construction directly, the way a
        // constructor call would be used.
        return o;
    }
    
    /// <summary>
    /// 析构
    /// </summary>
    internal static unsafe void FigMgr_Destruct(CMITC_FigMgr * o)
    {  
    }
                        
    /// <summary>
    /// 绘制一个图元到当前界面
    /// </summary>
    internal static unsafe int FigMgr_DrawEntity(CMITC_FigMgr * o,CMITC_FigBase * FigData)
    {  
        // The native figure data is rebuilt as a managed VDF_FigBase using the Creater() of the
        // same FigUtil, so the conversion and the drawing share one context.
        VDF_FigBase pFigData = FigBaseFromUnidrawCOM(FigData, m_pUIControl.FigUtil().Creater() );

        // DrawEntity's int result is passed back as-is, not mapped to 1 or 0.
        return m_pUIControl.FigUtil().FigMgr().DrawEntity(pFigData);
    }  

    /// <summary>
    /// 删除一个图元
    /// </summary>
    /// <param name="ID">唯一标识符</param>
    internal static unsafe int FigMgr_DeleteFigure(CMITC_FigMgr * o,int ID)
    {
        return m_pUIControl.FigUtil().FigMgr().DeleteFigure(ID) ? (int)1 : (int)0;
    }
    
    /// <summary>
    /// 删除列表中的图元到队列
    /// </summary>
    internal static unsafe int FigMgr_DeleteFigure(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs)
    {
        // The whole native ID list is converted once so the deletion happens in a single batch
        // call rather than one call per ID.
        List<int> lst = CMITC_FigIDListToList(lstIDs);

        return m_pUIControl.FigUtil().FigMgr().DeleteFigure(lst) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 修改图元的数据
    /// </summary>
    /// <param name="nID">要修改的实体的图元ID</param>
    /// <param name="FigData">是需要修改的实体数据，包括需要更改的值，可采用函数ReadFigData()获取临时的副本用于修改，然后进行本函数更新数据;且数据中图元号也需对应，才能定位实体</param>
    internal static unsafe int FigMgr_UpDataEntity(CMITC_FigMgr * o,int nID,CMITC_FigBase * FigData)
    {
        VDF_FigBase pFigData;
        // A fresh managed copy is built from FigData on every call; changes the caller makes to
        // FigData after this call do not reach the manager.
        pFigData = FigBaseFromUnidrawCOM(FigData, m_pUIControl.FigUtil().Creater());

        // nID and the ID inside FigData are handed over separately; matching them is left to
        // UpDataEntity.
        return m_pUIControl.FigUtil().FigMgr().UpDataEntity(nID, pFigData) ? (int)1 : (int)0;
    }
    
    /// <summary>
    /// 读取一个指定的图元
    /// </summary>
    /// <param name="bGetDeleted">是否要查找已经删除的图元</param>
    /// <param name="bGetInvisible">是否要查找当前模型界面不可见的图元</param>
    internal static unsafe CMITC_FigBase * FigMgr_ReadFigData(CMITC_FigMgr* o, int nID, int bGetDeleted, int bGetInvisible)
    {
        VDF_FigBase pFigData;
        // Any nonzero flag counts as true, so 1, 2 or -1 all enable the option and only 0 disables
        // it.
        bool bInvisible = bGetInvisible == 0 ? false : true;
        bool bDeleted = bGetDeleted == 0 ? false : true;
        
        pFigData = m_pUIControl.FigUtil().FigMgr().ReadFigData(nID, bDeleted, bInvisible);
        // The manager returns null when no figure matches nID under the chosen filters; a null
        // pointer then goes back, and the caller must test for it before use.
        if (pFigData == null)
            return null;

        // Only a found figure is converted back to the native form, and the converter's pointer is
        // returned directly.
        return FigBaseToUnidrawCOM(pFigData);
    }

    /// <summary>
    /// 读图元集
    /// </summary>
    /// <param name="bGetDeleted">是否要查找已经删除的图元</param>
    /// <param name="bGetInvisible">是否要查找当前模型界面不可见的图元</param>
    internal static unsafe int FigMgr_ReadFigSet(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs,CMITC_FigSet * figSet, int bGetDeleted, int bGetInvisible)
    {
        VDF_FigSet vdSet;

        // IDs are converted before the flags so a single ReadFigSet call receives the list and
        // both filters at once.
        List<int> fids = CMITC_FigIDListToList(lstIDs);
        bool bInvisible = bGetInvisible == 0 ? false : true;
        bool bDeleted = bGetDeleted == 0 ? false : true;


        vdSet = m_pUIControl.FigUtil().FigMgr().ReadFigSet(fids, bDeleted, bInvisible);
        // A null set yields 0 and leaves figSet unwritten.
        if (vdSet == null)
            return 0;

        // FigSetToUnidrawCOM fills the caller's figSet and its int result becomes this method's
        // result.
        return FigSetToUnidrawCOM(figSet, vdSet);
    }
                    
    /// <summary>
    /// 清除所有图元
    /// </summary>
    internal static unsafe void FigMgr_RemoveAllEntity(CMITC_FigMgr * o)
    {
        m_pUIControl.FigUtil().FigMgr().RemoveAllEntity();
    }

    /// <summary>
    /// 重新绘制图元
    /// </summary>
    /// <param name="ID">图元号</param>
    /// <param name="bUpDataNow">是否调用update刷新图元界面显示</param>
    internal static unsafe void FigMgr_ReDrawFig(CMITC_FigMgr * o,int ID,int bUpDataNow)
    {            
        // Nonzero bUpDataNow asks for an immediate refresh; 0 redraws without it.
        m_pUIControl.FigUtil().FigMgr().ReDrawFig(
            ID, bUpDataNow == 0 ? false : true);
    }

    /// <summary>
    /// 重新绘制图元
    /// </summary>
    /// <param name="bUpDataNow">是否调用update刷新图元界面显示</param>
    internal static unsafe void FigMgr_ReDrawFig(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs,int bUpDataNow)
    { 
        // Same as the single-ID redraw, but for every ID in the converted list in one call.
        List<int> lst = CMITC_FigIDListToList(lstIDs);

        m_pUIControl.FigUtil().FigMgr().ReDrawFig(
                      lst,
                      bUpDataNow == 0 ? false : true);
    }
       
    /// <summary>
    /// 设置图元的显示
    /// </summary>
    /// <param name="lstIDs">图元ID列表</param>
    /// <param name="bVisible">显示设置，TRUE为显示，FALSE为隐藏</param> 
    internal static unsafe void FigMgr_SetFigVisible(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs,int bVisible)
    {            
        // Visibility is applied to the whole converted list in one call, with nonzero bVisible
        // meaning show and 0 meaning hide.
        List<int> lst = CMITC_FigIDListToList(lstIDs);
    
        m_pUIControl.FigUtil().FigMgr().SetFigVisible(
                      lst,
                      bVisible == 0 ? false : true);
    }

    /// <summary>
    /// 图元是否可见
    /// </summary>
    /// <param name="nID">图元ID</param>
    /// <returns>图元是否可见</returns>
    internal static unsafe int FigMgr_FigIsVisible(CMITC_FigMgr * o,int nID)
    {           
        // Returns 1 only when the manager reports the figure visible.
        return m_pUIControl.FigUtil().FigMgr().FigIsVisible(nID) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 图元是否已删除
    /// </summary>
    /// <param name="nID">图元ID</param>
    /// <returns>图元是否已删除</returns>
    internal static unsafe int FigMgr_FigIsDelete(CMITC_FigMgr * o,int nID)
    {
        // Returns 1 only when the manager reports the figure deleted.
        return m_pUIControl.FigUtil().FigMgr().FigIsDelete(nID) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 将某图元移至顶层
    /// </summary>
    /// <param name="nFigureID">图元ID</param>  
    internal static unsafe int FigMgr_BringTop(CMITC_FigMgr * o,int nFigureID)
    {
        // The manager's bool success becomes 1 or 0; BringBottom below follows the same rule.
        return m_pUIControl.FigUtil().FigMgr().BringTop(nFigureID) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 获取最后一个添加的图元ID
    /// </summary>
    /// <returns>图元ID</returns>
    internal static unsafe int FigMgr_GetLastFigID(CMITC_FigMgr * o)
    {
        // The manager's ID is passed straight through with no success flag, so no distinct failure
        // value is produced here.
        return m_pUIControl.FigUtil().FigMgr().GetLastFigID();
    }

    /// <summary>
    /// 将某图元移至底层
    /// </summary>
    /// <param name="nFigureID">图元ID</param>   
    internal static unsafe int FigMgr_BringBottom(CMITC_FigMgr * o,int nFigureID)
    {
        return m_pUIControl.FigUtil().FigMgr().BringBottom(nFigureID) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 图元是否高亮，根据图元对象判断
    /// </summary>
    /// <returns>图元是否高亮</returns>
    internal static unsafe int FigMgr_IsHighlight(CMITC_FigMgr * o,int nID)
    {
        return m_pUIControl.FigUtil().FigMgr().IsHighlight(nID) ? (int)1 : (int)0;
    }

    /// <summary>
    /// 图元是什么高亮显示
    /// </summary>
    /// <param name="nID">图元ID</param> 
    /// <returns>高亮类型，0表示不高亮、1表示高亮，2表示正常选中的待编辑图元</returns>
    internal static unsafe int FigMgr_GetFigHighLightType(CMITC_FigMgr * o,int nID)
    {  
        // The highlight type is returned unchecked; values outside 0, 1 or 2 would pass through
        // unchanged.
        return m_pUIControl.FigUtil().FigMgr().GetFigHighLightType(nID);
    }

    /// <summary>
    /// 设置图元是什么高亮显示
    /// </summary>
    /// <param name="nID">图元ID</param> 
    /// <param name="nType">nType=0表示不高亮、nType=1表示高亮，nType=2表示正常选中的待编辑图元</param>
    internal static unsafe void FigMgr_SetFigHighLightType(CMITC_FigMgr * o,int nID, int nType)
    {       
        // nType is forwarded without range checking.
        m_pUIControl.FigUtil().FigMgr().SetFigHighLightType(nID, nType);
    }

    /// <summary>
    /// 修改图元的颜色
    /// </summary>
    internal static unsafe void FigMgr_ChangeColor(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs, BELSAZO_FigColor * color)
    {
        List<int> lst = CMITC_FigIDListToList(lstIDs);

        // The native color is converted once and the same managed color is applied to every ID in
        // the list.
        VDF_FigColor figColor = ToFigColorFromCOM(color);
        m_pUIControl.FigUtil().FigMgr().ChangeColor(lst, figColor);
    }

    /// <summary>
    /// 修改图元的文字高度
    /// </summary>
    /// <param name="dHeight">高度</param>
    /// <param name="strTextStyle">特定的文字类型列表</param>
    internal static unsafe void FigMgr_UpDataTextHeight(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, double dHeight, CStringArray * strTextStyle)
    {
        List<int> lstFigures = CMITC_FigIDListToList(lstIDS);
        List<string> lstStyle = new List<string>();
        
        // The freshly built list is replaced by the converter's result, which is what reaches
        // UpDataTextHeight together with the IDs and height.
        lstStyle = ToListFromCStringArray(strTextStyle);

        m_pUIControl.FigUtil().FigMgr().UpDataTextHeight(lstFigures, dHeight, lstStyle);
    }

    /// <summary>
    /// 修改图元的字体尺寸
    /// </summary>
    /// <param name="lstIDS">注释图元的列表</param>
    /// <param name="dHeight">高度</param>
    internal static unsafe void FigMgr_UpDataTextHAll(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, double dHeight)
    {
        List<int> lLstIDS = CMITC_FigIDListToList(lstIDS);
        
        // Unlike UpDataTextHeight, no style filter is passed, only the IDs and the height.
        m_pUIControl.FigUtil().FigMgr().UpDataTextHAll(lLstIDS, dHeight);
    }

    /// <summary>
    /// 获取一组图元的显示范围
    /// </summary>
    /// <param name="lstIDS">图元ID列表，为空表示获取当前界面所有可见的非删除图元的范围</param>
    /// <param name="Limits">用[0~7]存储返回的坐标点</param>
    internal static unsafe int FigMgr_GetFigBoundary(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, double* Limits)
    {
        // Starts as null and is filled through ref by the manager, which decides the array's size.
        double[] limits = null;
        List<int> lstIDs = CMITC_FigIDListToList(lstIDS);

        // On failure 0 is returned before anything is written, so Limits keeps its earlier
        // contents.
        if (!m_pUIControl.FigUtil().FigMgr().GetFigBoundary(lstIDs, ref limits))
        {
            return 0;
        }

        // ToVD3dPointF copies the managed limits into the caller's buffer and its int result is
        // returned; the caller's buffer must be large enough for what the manager produces.
        return ToVD3dPointF(limits, Limits);
    }

    /// <summary>
    /// 获取一组图元的显示范围
    /// </summary>
    /// <param name="nFigID">图元id</param>
    /// <param name="Limits">用[0~7]存储返回的坐标点</param>
    internal static unsafe int FigMgr_GetFigBoundary(CMITC_FigMgr * o,int nFigID, double* Limits)
    {
        double[] limits = null;
 
        // Single-figure form of the same query, with the same early return that leaves Limits
        // unwritten on failure.
        if (!m_pUIControl.FigUtil().FigMgr().GetFigBoundary(nFigID, ref limits))
        {
            return 0;
        }

        return ToVD3dPointF(limits, Limits);
    }

    /// <summary>
    /// 获取图元的显示范围
    /// </summary>
    internal static unsafe int FigMgr_GetTextBox(CMITC_FigMgr * o,int nID, double* limits)
    {
        double[] f = null;

        // Same pattern for the text box: failure returns 0 with limits untouched, success copies
        // through ToVD3dPointF.
        if (!m_pUIControl.FigUtil().FigMgr().GetTextBox(nID, ref f))
            return 0;

        return ToVD3dPointF(f, limits);
    }

    /// <summary>
    /// 读取图元高度
    /// </summary>
    /// <param name="nID">图元ID</param>
    internal static unsafe double FigMgr_GetTextHeight(CMITC_FigMgr * o,int nID)
    {
        // The height comes back as a raw double with no separate success flag.
        return m_pUIControl.FigUtil().FigMgr().GetTextHeight(nID);
    }

    /// <summary>
    /// 设置文字图元的插入点
    /// </summary>
    /// <param name="nID">图元ID</param>
    /// <param name="pt">插入点</param>
    internal static unsafe void FigMgr_SetTextInsertPt(CMITC_FigMgr * o,int nID, CMITC_FigPoint3D * pt)
    {     
        // The native point is converted to a managed CVDFPoint before being handed to the manager.
        CVDFPoint pPt = ToVDFPointFromCOM(pt);
        m_pUIControl.FigUtil().FigMgr().SetTextInsertPt(nID, pPt);            
    }

    /// <summary>
    /// 获取文字图元的插入点
    /// </summary>
    /// <param name="nID">图元ID</param>
    /// <param name="pt">插入点</param>
    internal static unsafe int FigMgr_GetTextInsertPt(CMITC_FigMgr * o,int nID, CMITC_FigPoint3D * pt)
    {
        CVDFPoint point = m_pUIControl.FigUtil().FigMgr().GetTextInsertPt(nID);
        // A null point means no insertion point was obtained; 0 is returned and pt is left as it
        // was.
        if (point == null)
            return 0;

        // Only on success is pt overwritten with the managed point's values, and 1 is returned.
        ToCOMPointFromVDFPoint(pt, point);
        return 1;
    }

    /// <summary>
    /// 设置文字图元的转角
    /// </summary>
    /// <param name="nID">图元ID</param>
    /// <param name="dRad">转角</param>
    internal static unsafe void FigMgr_SetTextRotate(CMITC_FigMgr * o,int nID, double dRad)
    {
        // dRad is forwarded unchanged, with no normalization of the angle.
        m_pUIControl.FigUtil().FigMgr().SetTextRotate(nID, dRad);
    }

    /// <summary>
    /// 读取文字图元的转角
    /// </summary>
    /// <param name="nID">图元ID</param>
    internal static unsafe double FigMgr_GetTextRotate(CMITC_FigMgr * o,int nID)
    {
        return m_pUIControl.FigUtil().FigMgr().GetTextRotate(nID);
    }
    /// <summary>
    /// 获取组图元的显示范围
    /// </summary>
    /// <param name="Limits">用[0~7]存储返回的坐标点</param>
    internal static unsafe int FigMgr_GetAllBoundary(CMITC_FigMgr * o,double* Limits)
    {
        double[] limits = null;

        // Covers all figures with no ID list, using the same 0-on-failure rule as the other
        // boundary queries.
        if (!m_pUIControl.FigUtil().FigMgr().GetAllBoundary(ref limits))
        {
            return 0;
        }

        return ToVD3dPointF(limits, Limits);
    }

    /// <summary>
    /// 设置图元的线宽
    /// </summary>
    /// <param name="nFigureID">图元ID</param>
    /// <param name="lineWeight">线宽值</param>
    internal static unsafe void FigMgr_SetLineWeight(CMITC_FigMgr* o, int nFigureID, VdConstLineWeight lineWeight)
    {
        // The line-weight enum value passes straight through without conversion.
        m_pUIControl.FigUtil().FigMgr().SetLineWeight(nFigureID, lineWeight);
    }

    /// <summary>
    /// 获取图元的线型
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <returns>线类型</returns>
    internal static unsafe VdConstPen FigMgr_GetPenStyle(CMITC_FigMgr * o,int nFigID)
    {
        // The pen style enum is returned exactly as the manager gives it.
        return m_pUIControl.FigUtil().FigMgr().GetPenStyle(nFigID);
    }

    /// <summary>
    /// 取得图元的线宽度
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <returns>线宽度</returns>
    internal static unsafe VdConstLineWeight FigMgr_GetLineWeight(CMITC_FigMgr * o,int nFigID)
    {
        return m_pUIControl.FigUtil().FigMgr().GetLineWeight(nFigID);
    }

    /// <summary>
    /// 取得图元非组件自身的笔粗
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <returns>线宽度</returns>
    internal static unsafe double FigMgr_GetFigPenWidth(CMITC_FigMgr * o,int nFigID)
    {
        // Reads a plain double width with no failure indication.
        return m_pUIControl.FigUtil().FigMgr().GetFigPenWidth(nFigID);
    }

    /// <summary>
    /// 设置图元非组件自身的笔粗
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    internal static unsafe void FigMgr_SetFigPenWidth(CMITC_FigMgr*o, int nFigID, double dWidth)
    {
        // dWidth is forwarded without validation.
        m_pUIControl.FigUtil().FigMgr().SetFigPenWidth(nFigID, dWidth);
    }

    /// <summary>
    /// 设置图元的线宽
    /// </summary>
    /// <param name="lstIDS">图元ID列表</param>
    /// <param name="lineWeight">线宽值</param>
    internal static unsafe void FigMgr_SetLineWeight(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, VdConstLineWeight lineWeight)
    {
        List<int> lst = CMITC_FigIDListToList(lstIDS);

        // List form: one call sets the same line weight on every converted ID.
        m_pUIControl.FigUtil().FigMgr().SetLineWeight(lst, lineWeight);
    }

    /// <summary>
    /// 设置图元的颜色
    /// </summary>
    /// <param name="lstIDs">图元ID列表</param>
    /// <param name="color">颜色</param>   
    internal static unsafe void FigMgr_SetFigColor(CMITC_FigMgr * o,CMITC_FigIDList * lstIDs, BELSAZO_FigColor * color)
    {
        List<int> lst = CMITC_FigIDListToList(lstIDs);

        // One converted color is applied to the whole ID list.
        VDF_FigColor figColor = ToFigColorFromCOM(color);
        m_pUIControl.FigUtil().FigMgr().SetFigColor(lst, figColor);
    }

    /// <summary>
    /// 设置图元的颜色
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <param name="color">颜色</param>   
    internal static unsafe void FigMgr_SetFigColor(CMITC_FigMgr * o,int nFigID, BELSAZO_FigColor * color)
    {
        // Single-ID form using the same color conversion.
        VDF_FigColor colors = ToFigColorFromCOM(color);
        m_pUIControl.FigUtil().FigMgr().SetFigColor(nFigID, colors);
    }

    /// <summary>
    /// 获取图元的颜色
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <returns>颜色</returns>
    internal static unsafe BELSAZO_FigColor * FigMgr_GetFigColor(CMITC_FigMgr * o,BELSAZO_FigColor * p, int nFigID)
    {
        VDF_FigColor color = m_pUIControl.FigUtil().FigMgr().GetFigColor(nFigID);
        // p is cleared first so that when the manager returns null the caller receives a cleared
        // color rather than stale data.
        Clear_BELSAZO_FigColor(p);
        if (color != null)//可能为空，表示无颜色，只显示边框
            FigColorToBELSAZO_FigColor(p, color);

        // The same buffer the caller passed in is returned, so the result can be used inline.
        return p;
    }

    /// <summary>
    /// 获取图元RGB颜色
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <returns>含颜色信息的RGB值</returns>
    internal static unsafe int FigMgr_GetFigColorRGB(CMITC_FigMgr * o,int nFigID)
    {
        // The RGB int is returned exactly as the manager packs it.
        return m_pUIControl.FigUtil().FigMgr().GetFigColorRGB(nFigID);
    }

    /// <summary>
    /// 设置图元RGB颜色
    /// </summary>
    /// <param name="nFigID">图元ID</param>
    /// <param name="nRGB">颜色</param>
    internal static unsafe void FigMgr_SetFigColorRGB(CMITC_FigMgr * o,int nFigID, int nRGB)
    {
        // nRGB is forwarded unchanged.
        m_pUIControl.FigUtil().FigMgr().SetFigColorRGB(nFigID, nRGB);
    }

    /// <summary>
    /// 设置图元的填充属性
    /// </summary>
    /// <param name="penStyle">枚举类型，取值将决定图元的填充属性</param>
    internal static unsafe void FigMgr_SetPenStyle(CMITC_FigMgr * o,int nFigureID, VdConstPen penStyle)
    {
        // The pen style is forwarded as-is for a single figure.
        m_pUIControl.FigUtil().FigMgr().SetPenStyle(nFigureID, penStyle);
    }

    /// <summary>
    /// 设置图元的填充属性
    /// </summary>
    /// <param name="penStyle">枚举类型，取值将决定图元的填充属性</param>
    internal static unsafe void FigMgr_SetPenStyle(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, VdConstPen penStyle)
    {
        List<int> lst = CMITC_FigIDListToList(lstIDS);

        // List form applies the same pen style to every converted ID.
        m_pUIControl.FigUtil().FigMgr().SetPenStyle(lst, penStyle);
    }

    /// <summary>
    /// 设置图元的提示文字
    /// </summary>
    internal static unsafe void FigMgr_SetTooltip(CMITC_FigMgr * o,int nFigureID, char* strTooltip)
    {
        // The tooltip text is copied into a managed string up to its null terminator before the
        // call.
        string str = new string(strTooltip);
        m_pUIControl.FigUtil().FigMgr().SetTooltip(nFigureID, str);
    }

    /// <summary>
    /// 设置图元的变量值:double类型变量
    /// </summary>  
    /// <param name="XDataName">名称</param>
    /// <param name="dVal">double变量值</param>
    internal static unsafe void FigMgr_SetXDataDouble(CMITC_FigMgr * o,int nFigID, char* XDataName, double dVal)
    {
        // XDataName is copied to a managed string and serves as the key under which dVal is stored
        // for nFigID.
        m_pUIControl.FigUtil().FigMgr().SetXDataDouble(nFigID, new string(XDataName), dVal);
    }

    /// <summary>
    /// 设置图元的变量值:int类型变量
    /// </summary>   
    /// <param name="XDataName">名称</param>    
    /// <param name="nVal">int变量值</param>
    internal static unsafe void FigMgr_SetXDataInt(CMITC_FigMgr * o,int nFigID, char* XDataName, int nVal)
    {
        // Same keyed form as the double setter, storing an int value.
        m_pUIControl.FigUtil().FigMgr().SetXDataInt(nFigID, new string(XDataName), nVal);
    }    

    /// <summary>
    /// 设置图元的变量值:string类型
    /// </summary>   
    /// <param name="XData">字符串类型变量值</param>
    internal static unsafe void FigMgr_SetXDataString(CMITC_FigMgr * o,int nFigID, char* XDataName, char* XData)
    {
        // Both the key and the value are copied from null-terminated native strings.
        m_pUIControl.FigUtil().FigMgr().SetXDataString(nFigID, new string(XDataName), new string(XData));
    }

    /// <summary>
    /// 删除图元的变量值
    /// </summary>  
    /// <param name="XDataName">图元的关联变量，指向关联值的键值</param>
    internal static unsafe void FigMgr_RemoveXData(CMITC_FigMgr * o,int nFigID, char* XDataName)
    {
        // Removes only the entry under this key; ClearXData below removes them all.
        m_pUIControl.FigUtil().FigMgr().RemoveXData(nFigID, new string(XDataName));
    }

    /// <summary>
    /// 清除图元的所有关联
    /// </summary>   
    internal static unsafe void FigMgr_ClearXData(CMITC_FigMgr * o,int nID)
    {
        // Takes only the figure ID, so no key string is needed.
        m_pUIControl.FigUtil().FigMgr().ClearXData(nID);
    }

    /// <summary>
    /// 将图元的图层更換
    /// </summary>  
    /// <param name="strNewLayer">指向图层名称字符串</param>
    internal static unsafe int FigMgr_SetFigLayer(CMITC_FigMgr * o,int nFigID, char* strNewLayer)
    {
        // The layer name is copied from native memory and the bool result becomes 1 or 0.
        return m_pUIControl.FigUtil().FigMgr().SetFigLayer(nFigID, new string(strNewLayer)) ? 1 : 0;
    }

    internal static unsafe int FigMgr_SetFigLayer(CMITC_FigMgr * o,CMITC_FigIDList * lstIDS, char* strNewLayer)
    {
        List<int> lstID = CMITC_FigIDListToList(lstIDS);

        // Every ID in the converted list is moved to the same layer in one call, with 1 or 0
        // reporting the outcome.
        return m_pUIControl.FigUtil().FigMgr().SetFigLayer(lstID, new string(strNewLayer)) ? 1 : 0;
    }

    /// <summary>
    /// 设置图元的填充信息
    /// </summary>  
    internal static unsafe int FigMgr_SetFigFillInfo(CMITC_FigMgr * o,int nFigID, VdConstFill nMode, int Solid2dTransparency, BELSAZO_FigColor * FillColor, BELSAZO_FigColor * PenColor)
    {
        VDF_FigColor fillColor;
        VDF_FigColor penColor;
                   
        // Both colors start as null so that an omitted native color reaches the manager as null
        // rather than as a converted value.
        fillColor=null;
        penColor = null;

        // A null FillColor or PenColor pointer is allowed and simply skips conversion for that
        // color.
        if (FillColor != null)
            fillColor = ToFigColorFromCOM(FillColor);
        if (PenColor != null)
            penColor = ToFigColorFromCOM(PenColor);      
        
        // The fill mode and Solid2dTransparency are forwarded unchanged alongside the
        // possibly-null colors, and the result becomes 1 or 0.
        return m_pUIControl.FigUtil().FigMgr().SetFigFillInfo(nFigID, nMode, Solid2dTransparency, fillColor, penColor) ? 1 : 0;
    }
}
