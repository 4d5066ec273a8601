using System.Collections.Generic;
using vDrawUICtrl;

/// <summary>
/// 图形编辑操作接口类
/// </summary>
/// 注记:当前类对象的地址与内存结构能兼容C++中的原类对象
partial class Module1
{
    #region 实用函数

    /// <summary>
    /// 得到角度计算基准
    /// </summary>
    internal unsafe static double GetAngBase               (CMITC_FigOperator* o)
    {
        // The operator object also stores the CMITC_FigUtil pointer in its first field, like the
        // selection object.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().GetAngBase();
    }

    /// <summary>
    /// 角度方向是否为逆时针
    /// </summary>
    /// <returns>非0:逆时针;0:顺时针</returns>
    internal unsafe static int AngdirIsCCW                 (CMITC_FigOperator* o)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().AngdirIsCCW() ? 1 : 0;
    }

    /// <summary>
    /// 字符串单位转换实数
    /// 不进行角度方向修正与基准修正
    /// </summary>
    /// <param name="sVal">数值字符串</param>
    /// <param name="unit">单位枚举值
    /// 长度:
    ///        AUnits_Scientific,
    ///        AUnits_Decimal,
    ///        AUnits_Engineering,
    ///        AUnits_Architectural,
    ///        AUnits_Fractional
    /// 角度:
    ///        VdConstAunitDecimalDegrees,
    ///        VdConstAunitDegreesMinutesSeconds,
    ///        VdConstAunitGradians,
    ///        VdConstAunitRadians
    /// </param>
    /// <param name="precision">精度</param>
    /// <returns>对应的实数值</returns>
    internal unsafe static double LStringUnits2Real       (CMITC_FigOperator* o, char* sVal, VdConstLunits unit, int precision)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().LStringUnits2Real(new string(sVal), unit, precision);
    }

    /// <summary>
    /// 执行图形显示窗口支持的任意命令
    /// </summary>
    /// <param name="strCmd">命令，详见集成商文档</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int PostCommandString            (CMITC_FigOperator* o, char* strCmd)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().PostCommandString(new string(strCmd)) ? 1 : 0;
    }

    /// <summary>
    /// 字符串角度转换实数
    /// </summary>
    /// <param name="sVal">字符串值</param>
    /// <param name="unit">角度单位枚举值
    /// AUnits_DecimalDegrees,
    /// AUnits_DegreesMinutesSeconds,
    /// AUnits_Gradians,
    /// AUnits_Radians,
    /// AUnits_Surveyor
    /// </param>
    /// <param name="precision">精度</param>
    /// <param name="dBase">基准值</param>
    /// <param name="nDirect">方向控制 0,逆时针;1,顺时针</param>
    /// <returns>对应的实数值</returns>
    internal unsafe static double AStringUnits2Real         (CMITC_FigOperator* o, char* sVal, VdConstAunits unit, int precision, double dBase, int nDirect)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().AStringUnits2Real(new string(sVal), unit, precision, dBase, nDirect);
    }

    //根据全局设置
    /// <summary>
    /// 根据全局配置进行角度的字符串与数值间的转换
    /// </summary>
    /// <param name="sVal">字符串值</param>
    /// <returns>对应的实数值</returns>
    internal unsafe static double AStringUnits2Real         (CMITC_FigOperator* o, char* sVal)
    {
        double dBase = GetAngBase(o);
        // nDirect follows the drawing engine: 0 for counter-clockwise and 1 for clockwise, so a
        // counter-clockwise setting sends 0 here.
        int nDirect = AngdirIsCCW(o) == 0 ? 1 : 0;
        // Unit and precision come from the global settings held by CMITC_FigUtil, so results
        // change when those settings change.
        VdConstAunits unit = avn(*(CMITC_FigUtil**)o);
        int precision = avp(*(CMITC_FigUtil**)o);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().AStringUnits2Real(new string(sVal), unit, precision, dBase, nDirect);
    }

    /// <summary>
    /// 根据全局配置进行长度的字符串与数值间的转换
    /// </summary>
    /// <param name="sVal">字符串值</param>
    /// <returns>对应的实数值</returns>
    internal unsafe static double LStringUnits2Real         (CMITC_FigOperator* o, char* sVal)
    {
        // Global length unit and precision are read on each call, never cached.
        VdConstLunits unit = avj(*(CMITC_FigUtil**)o);
        int precision = avl(*(CMITC_FigUtil**)o);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().LStringUnits2Real(new string(sVal), unit, precision);
    }

    //************图形操作命令*******************
    /// <summary>
    /// 圆弧命令:采用三点方式做圆弧
    /// </summary>
    /// <param name="Pos1">第一点 弧的起点</param>
    /// <param name="Pos2">第二点 弧上的点</param>
    /// <param name="Pos3">第三点 弧的起点</param>
    /// <returns>图形对象ID，-1为失败</returns>
    internal unsafe static int CmdArc3P                    (CMITC_FigOperator* o, CMITC_FigPoint3D* Pos1, CMITC_FigPoint3D* Pos2, CMITC_FigPoint3D* Pos3)
    {
        // Each native point is converted to a CVDFPoint before the call, so the control does not
        // work on the caller's memory.
        CVDFPoint pt1 = bhe(Pos1);
        CVDFPoint pt2 = bhe(Pos2);
        CVDFPoint pt3 = bhe(Pos3);
        // The control's result is returned unchanged; the summary gives -1 for failure.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdArc3P(pt1, pt2, pt3);
    }

    /// <summary>
    /// 圆弧命令：采用一点二角度的方式做圆弧
    /// </summary>
    /// <param name="Pos1">基准点 圆心点</param>
    /// <param name="dRadius">半径</param>
    /// <param name="dStartAngle">起始角</param>
    /// <param name="dEndAngle">终止角 弧的起点到圆弧 的角度</param>
    /// <returns>图形对象ID，-1为失败</returns>
    internal unsafe static int CmdArc                      (CMITC_FigOperator* o, CMITC_FigPoint3D* Pos1, double dRadius, double dStartAngle, double dEndAngle)
    {
        CVDFPoint center = bhe(Pos1);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdArc(center, dRadius, dStartAngle, dEndAngle);
    }

    /// <summary>
    /// 圆弧命令：采用一点二角度的方式做圆弧, 终止角用光标在屏幕拾取采集
    /// </summary>
    /// <param name="Pos1">基准点 圆心点</param>
    /// <param name="dRadius">半径</param>
    /// <param name="dStartAngle">起始角</param>
    /// <returns>图形对象ID，-1为失败</returns>
    internal unsafe static int CmdArc                      (CMITC_FigOperator* o, CMITC_FigPoint3D* Pos1, double dRadius, double dStartAngle)
    {
        CVDFPoint center = bhe(Pos1);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdArc(center, dRadius, dStartAngle);
    }

    /// <summary>
    /// 圆命令：采用已知圆心与半径绘制圆
    /// </summary>
    /// <param name="Pos1">圆心点 圆心点</param>
    /// <param name="dRadius">圆半径</param>
    /// <returns>图形对象ID，-1为失败</returns>
    internal unsafe static int CmdCircle                   (CMITC_FigOperator* o, CMITC_FigPoint3D* Pos1, double dRadius)
    {
        CVDFPoint center = bhe(Pos1);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdCircle(center, dRadius);
    }

    /// <summary>
    /// 圆命令：采用已知圆心绘制圆 半径用光标拾取确定
    /// </summary>
    /// <param name="Pos1">圆心点 圆心点</param>
    /// <returns>图形对象ID，-1为失败</returns>
    internal unsafe static int CmdCircle                   (CMITC_FigOperator* o, CMITC_FigPoint3D* Pos1)
    {
        CVDFPoint center = bhe(Pos1);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdCircle(center);
    }

    /// <summary>
    /// 图形剪切命令
    /// </summary>
    /// <param name="strSelect">选择集名称</param>
    /// <param name="lstTrim">被剪切边</param>
    /// <param name="ptFlag">保留侧的特征点</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdTrim                     (CMITC_FigOperator* o, char* strSelect, CMITC_FigIDList* lstTrim, CMITC_FigPoint3D* ptFlag)
    {
        // The trim edges are copied into a managed list; the select-set name is passed on as a
        // string.
        List<int> trimList = aym(lstTrim);
        CVDFPoint flag = bhe(ptFlag);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdTrim(new string(strSelect), trimList, flag) ? 1 : 0;
    }

    /// <summary>
    /// 图形延伸命令
    /// </summary>
    /// <param name="strSelect">被延伸边</param>
    /// <param name="Para">参照边</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdExtend                   (CMITC_FigOperator* o, char* strSelect, char* Para)
    {
        // Both arguments are plain strings that the control interprets, so nothing is validated
        // here.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdExtend(new string(strSelect), new string(Para)) ? 1 : 0;
    }

    /// <summary>
    /// 图形处理命令：倒圆角图形处理
    /// </summary>
    /// <param name="nFig1ID">图形1的ID为 被圆角线1</param>
    /// <param name="pt1">Fig1的特征点 被圆角线1的特征点，保留侧</param>
    /// <param name="nFig2ID">图形2的ID为 被圆角线2</param>
    /// <param name="pt2">Fig2的特征点 被圆角线2的特征点，保留侧</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdFillet                   (CMITC_FigOperator* o, int nFig1ID, CMITC_FigPoint3D* pt1, int nFig2ID, CMITC_FigPoint3D* pt2)
    {
        CVDFPoint point1 = bhe(pt1);
        CVDFPoint point2 = bhe(pt2);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdFillet(nFig1ID, point1, nFig2ID, point2) ? 1 : 0;
    }

    /// <summary>
    /// 擦除定制图形
    /// </summary>
    /// <param name="Para">保留参数</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdErase                    (CMITC_FigOperator* o, char* Para)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdErase(new string(Para)) ? 1 : 0;
    }

    /// <summary>
    /// 复制图形
    /// </summary>
    /// <param name="SelectName">被复制图形的选择集名称</param>
    /// <param name="PtFrom">基准点，（可用基准点取点）</param>
    /// <param name="PtTo">释放点的坐标，如果为空则在程序运行期间，光标提示并采集（可用基准点采集）</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdCopy                     (CMITC_FigOperator* o, char* SelectName, CMITC_FigPoint3D* PtFrom, CMITC_FigPoint3D* PtTo)
    {
        CVDFPoint from = bhe(PtFrom);
        // The doc allows PtTo to be empty so the cursor collects the point, and bhe receives that
        // pointer as given; behaviour on null rests on bhe.
        CVDFPoint to = bhe(PtTo);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdCopy(new string(SelectName), from, to) ? 1 : 0;
    }

    /// <summary>
    /// 移动图形
    /// </summary>
    /// <param name="SelectName">被移动图形的选择集名称</param>
    /// <param name="PtFrom">基准点，（可用基准点取点）</param>
    /// <param name="PtTo">释放点的坐标，如果为空则在程序运行期间，光标提示并采集（可用基准点采集）</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdMove                     (CMITC_FigOperator* o, char* SelectName, CMITC_FigPoint3D* PtFrom, CMITC_FigPoint3D* PtTo)
    {
        CVDFPoint from = bhe(PtFrom);
        CVDFPoint to = bhe(PtTo);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdMove(new string(SelectName), from, to) ? 1 : 0;
    }

    /// <summary>
    /// 图形旋转
    /// </summary>
    /// <param name="SelectName">被旋转图形的选择集名称</param>
    /// <param name="PtFrom">基准点，（可用基准点取点）</param>
    /// <param name="Para">旋转偏角，末端用微分符表示具体单位（支持属性窗输入、用鼠标指定两点输入、指定起始角与终止角输入）</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdRotate                   (CMITC_FigOperator* o, char* SelectName, CMITC_FigPoint3D* PtFrom, char* Para)
    {
        CVDFPoint from = bhe(PtFrom);
        // The rotation angle is passed as text with its unit suffix; no numeric parsing happens in
        // this wrapper.
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdRotate(new string(SelectName), from, new string(Para)) ? 1 : 0;
    }

    /// <summary>
    /// 图形镜像
    /// </summary>
    /// <param name="SelectName">被镜像图形的选择集名称</param>
    /// <param name="BasePt">镜像基准一</param>
    /// <param name="secondPt">镜像基准二</param>
    /// <param name="Para">可定制参数</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdMirror                    (CMITC_FigOperator* o, char* SelectName, CMITC_FigPoint3D* BasePt, CMITC_FigPoint3D* secondPt, char* Para)
    {
        CVDFPoint basePoint = bhe(BasePt);
        CVDFPoint second = bhe(secondPt);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdMirror(new string(SelectName), basePoint, second, new string(Para)) ? 1 : 0;
    }

    /// <summary>
    /// 图形剪贴板复制 copy屏剪板
    /// </summary>
    /// <param name="SelectName">被剪贴的选择集名称,（screen)</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdClipCopy                 (CMITC_FigOperator* o, char* SelectName)
    {
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdClipCopy(new string(SelectName)) ? 1 : 0;
    }

    /// <summary>
    /// 图形剪贴返回 paste
    /// </summary>
    /// <param name="BasePt">为粘贴基准点.(null则用光标获取点)</param>
    /// <returns>非0:成功;0:失败</returns>
    internal unsafe static int CmdClipPaste                (CMITC_FigOperator* o, CMITC_FigPoint3D* BasePt)
    {
        // BasePt may be null so the cursor picks the point; it goes straight to bhe, as in
        // CmdCopy.
        CVDFPoint basePoint = bhe(BasePt);
        return GetUICtrl(*(CMITC_FigUtil**)o).FigUtil().Operator().CmdClipPaste(basePoint) ? 1 : 0;
    }
    #endregion 实用函数
}
