/*
 * Wraps a native selection-set object so that a caller holding a raw CMITC_FigSelect pointer can
 * drive the drawing control's selector. FigSelectCtor stores the owning CMITC_FigUtil pointer in
 * the object's first pointer-sized slot. Every other method reads that slot back, hands it to
 * GetUICtrl to reach the VDFUICtrl, and calls the matching method on FigUtil().Selector(). The
 * constructor must therefore run before any other call on the same object. Integer flags count as
 * true when nonzero, native strings are copied into managed strings, and most boolean results come
 * back as 1 or 0.
 */
using System.Collections.Generic;
using vDrawUICtrl;

/// <summary>
/// 选择集接口类
/// 注:当前类对象的地址与内存结构能兼容C++中的原类对象
/// </summary>
partial class Module1
{
    #region 构造函数

    /// <summary>
    ///  构造函数
    /// </summary>
    internal unsafe static CMITC_FigSelect* FigSelectCtor        (CMITC_FigSelect* o, CMITC_FigUtil* pFigUtil)
    {
        *(CMITC_FigUtil**)o = pFigUtil;
        // Returns the same pointer it was given, so the native caller can use the result as the
        // constructed object; nothing else in the object is written.
        return o;
    }

    #endregion 构造函数

    #region 成员函数

    /// <summary>
    /// 增加选择集
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <param name="bClear">是否删除原有同名选择集</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int AddSelection             (CMITC_FigSelect* o, char* strName, int bClear)
    {
        // Any nonzero value counts as true, so 2 or -1 behave like 1.
        bool clear = bClear != 0;
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().AddSelection(new string(strName), clear) ? 1 : 0;
    }

    /// <summary>
    /// 删除选择集
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <param name="bFreeHigh">是否释放高亮显示对象</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int DelSelection             (CMITC_FigSelect* o, char* strName, int bFreeHigh)
    {
        bool freeHigh = bFreeHigh != 0;
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().DelSelection(new string(strName), freeHigh) ? 1 : 0;
    }

    /// <summary>
    /// 删除全部选择集
    /// </summary>
    /// <param name="bFreeHigh">是否释放高亮显示对象</param>
    internal unsafe static void DelAllSelect             (CMITC_FigSelect* o, int bFreeHigh)
    {
        bool freeHigh = bFreeHigh != 0;
        GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().DelAllSelect(freeHigh);
    }

    /// <summary>
    /// 判断选择集是否存在
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <returns>非0:存在;0:不存在</returns>
    internal unsafe static int ExistSelect              (CMITC_FigSelect* o, char* strName)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().ExistSelect(new string(strName)) ? 1 : 0;
    }

    /// <summary>
    /// 将图形加入选择集
    /// </summary>
    /// <param name="arrFig">图形列表</param>
    /// <param name="strName">选择集名称</param>
    /// <param name="bHighLight">是否亮显</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int SelectFig                (CMITC_FigSelect* o, CMITC_FigIDList* arrFig, char* strName, int bHighLight)
    {
        // aym converts the native ID list into a managed List<int> before the selector sees it.
        List<int> figs = aym(arrFig);
        bool highLight = bHighLight != 0;
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().SelectFig(figs, new string(strName), highLight) ? 1 : 0;
    }

    /// <summary>
    /// 将图形从选择集取消
    /// </summary>
    /// <param name="arrFig">图形列表</param>
    /// <param name="strName">选择集名称</param>
    /// <param name="bHighLight">是否取消亮显</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int UnSelectFig              (CMITC_FigSelect* o, CMITC_FigIDList* arrFig, char* strName, int bHighLight)
    {
        List<int> figs = aym(arrFig);
        bool highLight = bHighLight != 0;
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().UnSelectFig(figs, new string(strName), highLight) ? 1 : 0;
    }

    /// <summary>
    /// 释放选择集，不释放选择集内容
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <param name="bFreeHigh">是否释放高亮显示对象</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int FreeSelect               (CMITC_FigSelect* o, char* strName, int bFreeHigh)
    {
        bool freeHigh = bFreeHigh != 0;
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().FreeSelect(new string(strName), freeHigh) ? 1 : 0;
    }

    /// <summary>
    /// 释放全部选择集，不释放选择集内容
    /// </summary>
    /// <param name="bFreeHigh">是否释放高亮显示对象</param>
    internal unsafe static int FreeAllSelect            (CMITC_FigSelect* o, int bFreeHigh)
    {
        bool freeHigh = bFreeHigh != 0;
        // Unlike DelAllSelect, this returns the selector's success as 1 or 0.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().FreeAllSelect(freeHigh) ? 1 : 0;
    }

    /// <summary>
    /// 联合选择集
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <param name="dtol">连接误差</param>
    /// <returns>图形对象ID</returns>
    internal unsafe static int JoinSelection            (CMITC_FigSelect* o, char* strName, double dtol)
    {
        // The selector's integer result is passed back unchanged rather than mapped to 1 or 0.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().JoinSelection(new string(strName), dtol);
    }

    /// <summary>
    /// 得到选择集的边界
    /// </summary>
    /// <param name="strName">选择集名称</param>
    /// <param name="Limits">边界值(6个)</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int GetBoundry               (CMITC_FigSelect* o, char* strName, double* Limits)
    {
        // bounds stays null until the selector fills it through the ref argument, and it is read
        // only when the call reports success.
        double[] bounds = null;
        if (GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().GetBoundry(new string(strName), ref bounds))
        {
            // Limits must point to room for at least six doubles. Exactly six values are copied,
            // and on failure Limits is left untouched.
            for (int i = 0; i < 6; i++)
            {
                Limits[i] = bounds[i];
            }
            return 1;
        }
        return 0;
    }

    /// <summary>
    /// 判断图形是否在选择集中
    /// </summary>
    /// <param name="FigID">图形ID</param>
    /// <param name="strName">选择集名称</param>
    /// <returns>非0:在;0:不在</returns>
    internal unsafe static int FigIsInSelect            (CMITC_FigSelect* o, uint FigID, char* strName)
    {
        // In an unchecked context the cast wraps IDs above int.MaxValue to negative values; for
        // example, 4294967295 becomes -1.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Selector().FigIsInSelect((int)FigID, new string(strName)) ? 1 : 0;
    }

    #endregion 成员函数
}
