/*
 * Gives native callers that hold a CMITC_FigUtil pointer access to the drawing control and its
 * helper objects. The helper getters read pointers stored at fixed byte offsets inside the native
 * object. GetUICtrl walks from the drawing-window pointer through bcf and bck to a WinForms
 * control site and obtains the hosted VDFUICtrl from it. File operations, display settings and
 * redraw calls then forward to that control's FigUtil(), copying native strings into managed ones
 * and turning boolean results into 1 or 0. The selection and editing wrappers reach the control
 * through this same GetUICtrl.
 */
using System.Windows.Forms;
using vDrawUICtrl;

/// <summary>
/// 公用接口类
/// 注:当前类对象的地址与内存结构能兼容C++中的原类对象
/// </summary>
partial class Module1
{
    #region 辅助函数

    /// <summary>
    /// 得到图形显示窗口中承载的图形控件
    /// </summary>
    private unsafe static VDFUICtrl GetUICtrl                  (CMITC_FigUtil* o)
    {
        // GetDrawWnd takes the window pointer from offset 12, the pointer passes through bcf and
        // bck, and the control-site pointer is read at byte offset 108 of the result. These
        // offsets must match the native object layout exactly.
        Microsoft.VisualC.MFC.CWinFormsControlSite* site = *(Microsoft.VisualC.MFC.CWinFormsControlSite**)((byte*)bck(bcf(GetDrawWnd(o))) + 108);
        // A null site leaves ctrl null, and casting null yields a null VDFUICtrl. A non-null
        // control of another type makes the cast throw InvalidCastException.
        Control ctrl = null;
        if (site != null)
        {
            ctrl = adc(site);
        }
        return (VDFUICtrl)ctrl;
    }

    #endregion 辅助函数

    #region 成员函数

    //***********三个实用的辅助对象**************************
    /// <summary>
    /// 得到选择集管理对象
    /// </summary>
    internal unsafe static CMITC_FigSelect* GetSelect                  (CMITC_FigUtil* o)
    {
        // Each getter returns the pointer stored in the object itself at a fixed byte offset (4
        // here, and 8, 12 and 16 in the others). No null check is made, and nothing is allocated.
        return *(CMITC_FigSelect**)((byte*)o + 4);
    }

    /// <summary>
    /// 得到图形编辑操作对象
    /// </summary>
    internal unsafe static CMITC_FigOperator* GetOperator               (CMITC_FigUtil* o)
    {
        return *(CMITC_FigOperator**)((byte*)o + 8);
    }

    /// <summary>
    /// 得到填充操作对象
    /// </summary>
    internal unsafe static CMITC_FigHatchMgr* GetHatchMgr                (CMITC_FigUtil* o)
    {
        return *(CMITC_FigHatchMgr**)((byte*)o + 16);
    }

    /// <summary>
    /// 得到图形显示窗口对象
    /// </summary>
    internal unsafe static CMITC_2DFigDrawWnd* GetDrawWnd                 (CMITC_FigUtil* o)
    {
        return *(CMITC_2DFigDrawWnd**)((byte*)o + 12);
    }

    /// <summary>
    /// 图形显示窗口是否存在
    /// </summary>
    internal unsafe static int IsDrawWndValid               (CMITC_FigUtil* o)
    {
        // Returns 0 when either the window pointer or bcf's result is null. Otherwise it returns
        // whatever bci yields, without mapping it to 1 or 0.
        CMITC_2DFigDrawWnd* drawWnd = GetDrawWnd(o);
        if (drawWnd == null)
        {
            return 0;
        }
        if (bcf(drawWnd) == null)
        {
            return 0;
        }
        return bci(bcf(drawWnd));
    }

    //************基本操作*************************************
    /// <summary>
    /// 新建文件
    /// </summary>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int New                          (CMITC_FigUtil* o)
    {
        // The control's boolean result becomes 1 for success and 0 for failure, as in the other
        // boolean wrappers here.
        return GetUICtrl(o).FigUtil().New() ? 1 : 0;
    }

    /// <summary>
    /// 图形窗是否可见；当前仅支持一个图形窗，如果有多个的话只能应用于窗口1
    /// </summary>
    internal unsafe static int IsVisible                    (CMITC_FigUtil* o)
    {
        return GetUICtrl(o).FigUtil().IsVisible() ? 1 : 0;
    }

    /// <summary>
    /// 设置图形窗口是否可见
    /// 当前仅支持一个图形窗，如果有多个的话只能应用于窗口1
    /// </summary>
    /// <param name="bVisible">是否可见</param>
    internal unsafe static void SetVisible                  (CMITC_FigUtil* o, int bVisible)
    {
        bool visible = bVisible != 0;
        GetUICtrl(o).FigUtil().SetVisible(visible);
    }

    /// <summary>
    /// 打开文件
    /// </summary>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int FileOpen                     (CMITC_FigUtil* o, char* lpszFileName, ATL.m* strOpenedFileName)
    {
        // The current text of strOpenedFileName, read through bfz, is copied into a managed string
        // that the control receives by ref.
        string openedFileName = new string(bfz((ATL.ai*)strOpenedFileName));
        return GetUICtrl(o).FigUtil().FileOpen(new string(lpszFileName), ref openedFileName) ? 1 : 0;
    }

    /// <summary>
    /// 保存文件
    /// </summary>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int Save                         (CMITC_FigUtil* o)
    {
        return GetUICtrl(o).FigUtil().Save() ? 1 : 0;
    }

    /// <summary>
    /// 导出文件
    /// 按CAD版本输出的导出文件
    /// </summary>
    /// <param name="strFileName">文件名称</param>
    /// <param name="nCadVer">CAD版本序号，0-R12,1-R13,2-R14,3-2000,4-2004,5-2007,6-2010</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int Export                       (CMITC_FigUtil* o, char* strFileName, int nCadVer)
    {
        // nCadVer is passed to the control unchanged, with no range check here.
        return GetUICtrl(o).FigUtil().Export(new string(strFileName), nCadVer) ? 1 : 0;
    }

    /// <summary>
    /// 另存为文件
    /// 按CAD版本输出的保存文件
    /// </summary>
    /// <param name="strName">文件名称</param>
    /// <param name="nCadVer">CAD版本序号，0-R12,1-R13,2-R14,3-2000,4-2004,5-2007,6-2010</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int SaveAs                       (CMITC_FigUtil* o, char* strName, int nCadVer)
    {
        return GetUICtrl(o).FigUtil().SaveAs(new string(strName), nCadVer) ? 1 : 0;
    }

    //*******资源管理********************************************
    /// <summary>
    /// 清除资源中的无用数据
    /// </summary>
    /// <param name="strClassName">类名称</param>
    internal unsafe static void Purge                        (CMITC_FigUtil* o, char* strClassName)
    {
        // strClassName is copied into a managed string and passed on; the control decides what is
        // purged.
        GetUICtrl(o).FigUtil().Purge(new string(strClassName));
    }

    //***********调用工具条与菜单命令****************************
    /// <summary>
    /// 刷新图形显示
    /// </summary>
    internal unsafe static void ReDraw                       (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().ReDraw();
    }

    /// <summary>
    /// 重新计算图形并刷新显示
    /// </summary>
    internal unsafe static void RegenAll                     (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().RegenAll();
    }

    /// <summary>
    /// 取消
    /// </summary>
    internal unsafe static void Cancel                       (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().Cancel();
    }

    /// <summary>
    /// 刷新
    /// </summary>
    internal unsafe static void Refresh                      (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().Refresh();
    }

    /// <summary>
    /// 设置支持库路径
    /// </summary>
    /// <param name="strPath">路径</param>
    internal unsafe static void SetSupportPath               (CMITC_FigUtil* o, char* strPath)
    {
        GetUICtrl(o).FigUtil().SetSupportPath(new string(strPath));
    }

    //**************垃圾收集与优化******************************
    /// <summary>
    /// 垃圾收集
    /// </summary>
    internal unsafe static void GarbageCollector             (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().GarbageCollector();
    }

    //***************系统数据********************************
    //图形编辑区
    /// <summary>
    /// 设置显示区大小
    /// </summary>
    /// <param name="nX">X方向大小</param>
    /// <param name="nY">Y方向大小</param>
    internal unsafe static void SetViewSize                  (CMITC_FigUtil* o, int nX, int nY)
    {
        // Only this method checks IsDrawWndValid before reaching the control. When the window is
        // missing, the size request is dropped without any signal.
        if (IsDrawWndValid(o) != 0)
        {
            GetUICtrl(o).FigUtil().SetViewSize(nX, nY);
        }
    }

    //打印预览
    /// <summary>
    /// 打印预览
    /// </summary>
    internal unsafe static void PrintPreview                 (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().PrintPreview();
    }

    //打印
    /// <summary>
    /// 打印
    /// </summary>
    internal unsafe static void PrintNonPreview              (CMITC_FigUtil* o)
    {
        GetUICtrl(o).FigUtil().PrintNonPreview();
    }

    //十字光标大小
    /// <summary>
    /// 设置十字光标大小
    /// </summary>
    /// <param name="nSize">大小</param>
    internal unsafe static void SetCrossSize                 (CMITC_FigUtil* o, int nSize)
    {
        // nSize goes to the control unchanged, and CrossSize reads it back.
        GetUICtrl(o).FigUtil().SetCrossSize(nSize);
    }

    /// <summary>
    /// 得到十字光标大小
    /// </summary>
    internal unsafe static int CrossSize                    (CMITC_FigUtil* o)
    {
        // The size is returned exactly as the control reports it, with no conversion.
        return GetUICtrl(o).FigUtil().CrossSize();
    }

    //拾取框大小
    /// <summary>
    /// 设置拾取框大小
    /// </summary>
    /// <param name="nSize">大小</param>
    internal unsafe static void SetPickSize                  (CMITC_FigUtil* o, int nSize)
    {
        GetUICtrl(o).FigUtil().SetPickSize(nSize);
    }

    /// <summary>
    /// 得到拾取框大小
    /// </summary>
    internal unsafe static int PickSize                     (CMITC_FigUtil* o)
    {
        return GetUICtrl(o).FigUtil().PickSize();
    }

    //世界坐标显示
    /// <summary>
    /// 设置世界坐标轴显示（图标）
    /// </summary>
    /// <param name="showType">显示类型</param>
    internal unsafe static void ShowWCSAxis                  (CMITC_FigUtil* o, VdConstUCSIcon showType)
    {
        // showType is passed through unchanged, and WcsAxisShowType reads the setting back from
        // the control.
        GetUICtrl(o).FigUtil().ShowWCSAxis(showType);
    }

    /// <summary>
    /// 世界坐标显示类型
    /// </summary>
    internal unsafe static VdConstUCSIcon WcsAxisShowType    (CMITC_FigUtil* o)
    {
        return GetUICtrl(o).FigUtil().WcsAxisShowType();
    }

    //显示外边框
    /// <summary>
    /// 是否显示外边框
    /// </summary>
    /// <param name="disPlay">显示类型</param>
    internal unsafe static void DisplayFrame                 (CMITC_FigUtil* o, VdFrameDisplay disPlay)
    {
        // The frame setting is forwarded unchanged, and there is no matching getter here.
        GetUICtrl(o).FigUtil().DisplayFrame(disPlay);
    }

    #endregion 成员函数
}
