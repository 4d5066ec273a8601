/*
 * Forwards calls that arrive with a raw native pointer to the managed drawing control that owns
 * that object. Each method first resolves the control through GetUICtrl, then calls
 * FigUtil().FigMgr() for figure editing and queries, or FigUtil().Operator() for interactive
 * picking and zooming. Before the call, native points, ID lists, point lists, string arrays and
 * null-terminated strings are converted to managed values. Afterwards, bool results come back as 1
 * or 0, and point results are written into a structure the caller supplies. The control is looked
 * up again on every call, so no managed state is kept here between calls.
 */
using Microsoft.VisualC.MFC;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using vDrawUICtrl;
internal partial class Module1
{
    // Methods
    private static unsafe VDFUICtrl GetUICtrl(void* o)
    {
        // Reads the int stored at the start of o and passes it through atr, bcf and bck in turn.
        // It then takes the site pointer at byte offset 108 of that result. Every wrapper below
        // depends on this chain to reach its control.
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(atr(*(int*)o))) + 108);
        Control ctrl = null;
        // A null site leaves ctrl null, so null is returned. Callers call FigUtil() on the result
        // without checking, so in that case the failure shows up in the caller as a
        // NullReferenceException.
        if (site != null)
        {
            ctrl = adc(site);
        }
        // This is a direct cast, not "as". A control that is not a VDFUICtrl throws
        // InvalidCastException here, while null passes through unchanged.
        return (VDFUICtrl)ctrl;
    }

    internal static unsafe int FigMgrSetFigLable(CMITC_FigMgr* o, int nFigID, char* strLable)
    {
        // strLable is read up to its null terminator into a new managed string. The bool result is
        // mapped to 1 for true and 0 for false, the same mapping every int-returning setter in
        // this file uses.
        return (GetUICtrl(o).FigUtil().FigMgr().SetFigLable(nFigID, new string(strLable)) ? 1 : 0);
    }

    internal static unsafe void FigMgrRotateFigure(CMITC_FigMgr* o, int nFigureID, double dRotRad, CMITC_FigPoint3D* basePt)
    {
        // The native base point is converted with aww before the call. RotateFigure receives the
        // angle unchanged, and the name dRotRad indicates radians.
        CVDFPoint data = aww(basePt);
        GetUICtrl(o).FigUtil().FigMgr().RotateFigure(nFigureID, dRotRad, data);
    }

    internal static unsafe void FigMgrScale(CMITC_FigMgr* o, int nID, double dScaleRat, CMITC_FigPoint3D* basePt)
    {
        CVDFPoint data = aww(basePt);
        // Scale takes its arguments in a different order from this wrapper: ID, base point, then
        // ratio.
        GetUICtrl(o).FigUtil().FigMgr().Scale(nID, data, dScaleRat);
    }

    internal static unsafe void FigMgrSetExtrusionVector(CMITC_FigMgr* o, int nFigureID, double x, double y, double z)
    {
        GetUICtrl(o).FigUtil().FigMgr().SetExtrusionVector(nFigureID, x, y, z);
    }

    internal static unsafe void FigMgrGetExtrusionVector(CMITC_FigMgr* o, int nFigureID, double* vect)
    {
        // The default (0, 0, 1) is written before the lookup, so vect always ends up holding three
        // values, even when the figure has no vector. vect must have room for three doubles.
        vect[0] = 0.0;
        vect[1] = 0.0;
        vect[2] = 1.0;
        double[] eLayer = GetUICtrl(o).FigUtil().FigMgr().GetExtrusionVector(nFigureID);
        // The result is copied only when the array has at least three entries, and any entries
        // past the third are ignored. For example, a two-element array leaves vect at (0, 0, 1).
        if (((eLayer != null) && (eLayer.Length >= 3)))
        {
            vect[0] = eLayer[0];
            vect[1] = eLayer[1];
            vect[2] = eLayer[2];
        }
    }

    internal static unsafe void FigMgrSetTextHorAlign(CMITC_FigMgr* o, int nID, VdConstHorJust hJust)
    {
        GetUICtrl(o).FigUtil().FigMgr().SetTextHorAlign(nID, hJust);
    }

    internal static unsafe void FigMgrSetTextVerAlign(CMITC_FigMgr* o, int nID, VdConstVerJust vJust)
    {
        GetUICtrl(o).FigUtil().FigMgr().SetTextVerAlign(nID, vJust);
    }

    internal static unsafe VdConstHorJust FigMgrGetTextHorAlign(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetTextHorAlign(nID);
    }

    internal static unsafe VdConstVerJust FigMgrGetTextVerAlign(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetTextVerAlign(nID);
    }

    internal static unsafe int FigMgrSetLineStartPt(CMITC_FigMgr* o, int nID, CMITC_FigPoint3D* pt)
    {
        CVDFPoint data = aww(pt);
        return (GetUICtrl(o).FigUtil().FigMgr().SetLineStartPt(nID, data) ? 1 : 0);
    }

    internal static unsafe int FigMgrSetLineEndPt(CMITC_FigMgr* o, int nID, CMITC_FigPoint3D* pt)
    {
        CVDFPoint data = aww(pt);
        return (GetUICtrl(o).FigUtil().FigMgr().SetLineEndPt(nID, data) ? 1 : 0);
    }

    internal static unsafe int FigMgrSetArcCenter(CMITC_FigMgr* o, int nID, CMITC_FigPoint3D* pt)
    {
        CVDFPoint data = aww(pt);
        return (GetUICtrl(o).FigUtil().FigMgr().SetArcCenter(nID, data) ? 1 : 0);
    }

    internal static unsafe CMITC_FigPoint3D* FigMgrGetLineStartPt(CMITC_FigMgr* o, CMITC_FigPoint3D* p, int nID)
    {
        // p is passed to tq with three zeros before the query. The same pattern repeats in each
        // point getter below.
        tq(p, 0.0, 0.0, 0.0);
        CVDFPoint pt = (GetUICtrl(o).FigUtil().FigMgr().GetLineStartPt(nID));
        // ays runs only when the lookup returned a point. Either way, the same pointer p is
        // returned, so the caller can chain on it.
        if (((object)pt != null))
        {
            ays(p, pt);
        }
        return p;
    }

    internal static unsafe CMITC_FigPoint3D* FigMgrGetLineEndPt(CMITC_FigMgr* o, CMITC_FigPoint3D* p, int nID)
    {
        tq(p, 0.0, 0.0, 0.0);
        CVDFPoint pt = (GetUICtrl(o).FigUtil().FigMgr().GetLineEndPt(nID));
        if (((object)pt != null))
        {
            ays(p, pt);
        }
        return p;
    }

    internal static unsafe CMITC_FigPoint3D* FigMgrGetArcCenter(CMITC_FigMgr* o, CMITC_FigPoint3D* p, int nID)
    {
        tq(p, 0.0, 0.0, 0.0);
        CVDFPoint pt = (GetUICtrl(o).FigUtil().FigMgr().GetArcCenter(nID));
        if (((object)pt != null))
        {
            ays(p, pt);
        }
        return p;
    }

    internal static unsafe CMITC_FigPoint3D* FigMgrGetDimTextPt(CMITC_FigMgr* o, CMITC_FigPoint3D* p, int nID)
    {
        tq(p, 0.0, 0.0, 0.0);
        CVDFPoint pt = (GetUICtrl(o).FigUtil().FigMgr().GetDimTextPt(nID));
        if (((object)pt != null))
        {
            ays(p, pt);
        }
        return p;
    }

    internal static unsafe void FigMgrSetDimTextPt(CMITC_FigMgr* o, int nID, CMITC_FigPoint3D* pt)
    {
        CVDFPoint pt2 = aww(pt);
        GetUICtrl(o).FigUtil().FigMgr().SetDimTextPt(nID, pt2);
    }

    internal static unsafe double FigMgrGetArcRadius(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetArcRadius(nID);
    }

    internal static unsafe double FigMgrGetArcStartAngle(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetArcStartAngle(nID);
    }

    internal static unsafe double FigMgrGetArcEndAngle(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetArcEndAngle(nID);
    }

    /// <summary>
    /// Behaves like the arc and line getters: p goes through tq first and ays is called only when
    /// GetCircleCenter returns a point.
    /// </summary>
    internal static unsafe CMITC_FigPoint3D* FigMgrGetCircleCenter(CMITC_FigMgr* o, CMITC_FigPoint3D* p, int nID)
    {
        tq(p, 0.0, 0.0, 0.0);
        CVDFPoint pt = (GetUICtrl(o).FigUtil().FigMgr().GetCircleCenter(nID));
        if (((object)pt != null))
        {
            ays(p, pt);
        }
        return p;
    }

    internal static unsafe double FigMgrGetCircleRadius(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetCircleRadius(nID);
    }

    internal static unsafe int FigMgrSetArcRadius(CMITC_FigMgr* o, int nID, double dRadius)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetArcRadius(nID, dRadius) ? 1 : 0);
    }

    internal static unsafe int FigMgrSetArcStartAngle(CMITC_FigMgr* o, int nID, double dRadAngle)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetArcStartAngle(nID, dRadAngle) ? 1 : 0);
    }

    internal static unsafe int FigMgrSetArcEndAngle(CMITC_FigMgr* o, int nID, double dRadAngle)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetArcEndAngle(nID, dRadAngle) ? 1 : 0);
    }

    internal static unsafe int FigMgrSetTextString(CMITC_FigMgr* o, int nID, char* strText)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetTextString(nID, new string(strText)) ? 1 : 0);
    }

    internal static unsafe int FigMgrTrim(CMITC_FigMgr* o, CMITC_FigIDList* lstBound, CMITC_FigIDList* lstTrim, CMITC_FigPoint3D* PtFlag)
    {
        // Both native ID lists become List<int> through aym. PtFlag, converted by aww, is passed
        // to Trim as the point that picks the side.
        List<int> lstBoundIds = aym(lstBound);
        List<int> lstTrimIds = aym(lstTrim);
        CVDFPoint ptOnSide = aww(PtFlag);
        return (GetUICtrl(o).FigUtil().FigMgr().Trim(lstBoundIds, lstTrimIds, ptOnSide) ? 1 : 0);
    }

    internal static unsafe void FigMgrMoveFig(CMITC_FigMgr* o, CMITC_FigIDList* KeyList, CMITC_FigPoint3D* pt1, CMITC_FigPoint3D* ptNew)
    {
        // pt1 and ptNew are converted separately and passed to MoveFig in that order, together
        // with the IDs of every figure to move.
        CVDFPoint data = aww(pt1);
        CVDFPoint pt2 = aww(ptNew);
        List<int> keyIDs = aym(KeyList);
        GetUICtrl(o).FigUtil().FigMgr().MoveFig(keyIDs, data, pt2);
    }

    internal static unsafe int FigMgrMoveGrips(CMITC_FigMgr* o, int FigID, int nIndex, CMITC_FigPoint3D* pt1, CMITC_FigPoint3D* ptNew)
    {
        CVDFPoint data = aww(pt1);
        CVDFPoint pt2 = aww(ptNew);
        // nIndex selects which grip of figure FigID is moved, going from pt1 to ptNew. The success
        // flag becomes 1 or 0.
        return (GetUICtrl(o).FigUtil().FigMgr().MoveGrips(FigID, nIndex, data, pt2) ? 1 : 0);
    }

    internal static unsafe void FigMgrShowGrips(CMITC_FigMgr* o, CMITC_FigIDList* IDList, int bShow)
    {
        List<int> items = aym(IDList);
        // Any nonzero bShow counts as true. For example, bShow = 2 gives num = 1, and visibility
        // becomes true.
        int num = 0;
        if ((bShow != 0))
        {
            num = 1;
        }
        bool visibility = num != 0;
        GetUICtrl(o).FigUtil().FigMgr().ShowGrips(items, visibility);
    }

    internal static unsafe void FigMgrHighlight(CMITC_FigMgr* o, CMITC_FigIDList* IDList, int bHigh)
    {
        List<int> nIds = aym(IDList);
        // Uses the same rule as ShowGrips: any nonzero bHigh turns highlighting on for all listed
        // IDs, and zero turns it off.
        int num = 0;
        if ((bHigh != 0))
        {
            num = 1;
        }
        bool flag = num != 0;
        GetUICtrl(o).FigUtil().FigMgr().Highlight(nIds, flag);
    }

    internal static unsafe int FigMgrPolylineUnion(CMITC_FigMgr* o, int nBaseID, CMITC_FigIDList* NextIDList)
    {
        List<int> nextIds = aym(NextIDList);
        // The figures in NextIDList are passed along with nBaseID in a single call. The result is
        // 1 only when PolylineUnion reports success.
        return (GetUICtrl(o).FigUtil().FigMgr().PolylineUnion(nBaseID, nextIds) ? 1 : 0);
    }

    internal static unsafe BELSAZO_FigType FigMgrGetFigType(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetFigType(nID);
    }

    internal static unsafe int FigMgrSetDimOverWriteVal(CMITC_FigMgr* o, int nID, VdConstDimOverWrite type, double dVal)
    {
        // The type value tells the dimension which part to override with dVal. The value is passed
        // through as received.
        return (GetUICtrl(o).FigUtil().FigMgr().SetDimOverWirteVal(nID, type, dVal) ? 1 : 0);
    }

    internal static unsafe double FigMgrGetDimOverWriteVal(CMITC_FigMgr* o, int nID, VdConstDimOverWrite type)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetDimOverWirteVal(nID, type);
    }

    internal static unsafe int FigMgrSetDimOverWriteStr(CMITC_FigMgr* o, int nID, VdConstDimOverWrite type, char* strVal)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetDimOverWirteStr(nID, type, new string(strVal)) ? 1 : 0);
    }

    internal static unsafe double FigMgrGetDimLength(CMITC_FigMgr* o, int nID)
    {
        return GetUICtrl(o).FigUtil().FigMgr().GetDimLength(nID);
    }

    internal static unsafe int FigMgrSetDimText(CMITC_FigMgr* o, int nID, char* dimText)
    {
        return (GetUICtrl(o).FigUtil().FigMgr().SetDimText(nID, new string(dimText)) ? 1 : 0);
    }

    internal static unsafe void FigMgrSetTextHeight(CMITC_FigMgr* o, int nID, double dHeight)
    {
        GetUICtrl(o).FigUtil().FigMgr().SetTextHeiht(nID, dHeight);
    }

    internal static unsafe void FigMgrSetCircleCenter(CMITC_FigMgr* o, int nID, CMITC_FigPoint3D* pt)
    {
        CVDFPoint center = aww(pt);
        GetUICtrl(o).FigUtil().FigMgr().SetCircleCenter(nID, center);
    }

    internal static unsafe void FigMgrSetCircleRadius(CMITC_FigMgr* o, int nID, double dRadius)
    {
        GetUICtrl(o).FigUtil().FigMgr().SetCircleRadius(nID, dRadius);
    }

    internal static unsafe void FigMgrSetDimScale(CMITC_FigMgr* o, double dScaleFactor, CStringArray* arStyles)
    {
        // When arStyles is null, ayp is skipped and SetDimScale receives a null list instead of an
        // empty one.
        List<string> list = null;
        if (arStyles != null)
        {
            list = ayp(arStyles);
        }
        GetUICtrl(o).FigUtil().FigMgr().SetDimScale(dScaleFactor, list);
    }

    /// <summary>
    /// Writes zero into the int at byte offset 4 of o and does nothing else. flags is not read.
    /// </summary>
    internal static unsafe void FigIDListReset(CMITC_FigIDList* o, uint flags)
    {
        *(int*)((byte*)o + 4) = 0;
    }

    internal static unsafe CMITC_FigOperator* FigOperatorInit(CMITC_FigOperator* o, CMITC_FigUtil* pFigUtil)
    {
        *(int*)o = (int)pFigUtil;
        return o;
    }

    internal static unsafe int FigOperatorGetPoint(CMITC_FigOperator* o, CMITC_FigPoint3D* PtNew)
    {
        // data starts as null and is filled only through the ref argument. When GetPoint fails,
        // the method returns 0 before PtNew is touched.
        CVDFPoint data = null;
        if (!GetUICtrl(o).FigUtil().Operator().GetPoint(ref data))
        {
            return 0;
        }
        ays(PtNew, data);
        return 1;
    }

    internal static unsafe int FigOperatorGetLine(CMITC_FigOperator* o, CMITC_FigPoint3D* pt1, CMITC_FigPoint3D* ptNew)
    {
        CVDFPoint data = aww(pt1);
        CVDFPoint pt2 = null;
        if (!GetUICtrl(o).FigUtil().Operator().GetLine(data, ref pt2))
        {
            return 0;
        }
        // On success, the method returns whatever ays returns, rather than a fixed 1. Failure of
        // GetLine returns 0 and leaves ptNew as it was.
        return ays(ptNew, pt2);
    }

    internal static unsafe int FigOperatorGetEntity(CMITC_FigOperator* o, CMITC_FigPoint3D* ptPick)
    {
        CVDFPoint pt = null;
        // The int from GetEntity is returned whether or not a point came back. num is not mapped
        // to 0 or 1.
        int num = GetUICtrl(o).FigUtil().Operator().GetEntity(ref pt);
        // ptPick is written only when both the picked point and ptPick are non-null, so callers
        // may pass null when they only need the returned value.
        if ((((object)pt != null) && (ptPick != null)))
        {
            ays(ptPick, pt);
        }
        return num;
    }

    internal static unsafe int FigOperatorGetCorner(CMITC_FigOperator* o, CMITC_FigPoint3D* pt1, CMITC_FigPoint3D* ptNew)
    {
        CVDFPoint data = aww(pt1);
        CVDFPoint pt = null;
        // Follows the same pattern as FigOperatorGetLine, but calls GetConner: pt1 is the first
        // corner and ptNew receives the second.
        if (!GetUICtrl(o).FigUtil().Operator().GetConner(data, ref pt))
        {
            return 0;
        }
        return ays(ptNew, pt);
    }

    internal static unsafe int FigOperatorOffsetPts(CMITC_FigOperator* o, CMITC_FigPointList* lstPt, CMITC_FigPoint3D* PtPos, double dOffDist)
    {
        List<CVDFPoint> list = null;
        CVDFPoint offset = aww(PtPos);
        // The points are copied from lstPt, and the list is passed by ref, so OffsetPts may
        // replace it. PtPos and dOffDist control the offset.
        list = ayn(lstPt);
        if (!GetUICtrl(o).FigUtil().Operator().OffsetPts(ref list, offset, dOffDist))
        {
            return 0;
        }
        // Only on success is the offset list written back into lstPt through ayo, and ayo's return
        // value becomes the result. A failed offset returns 0 and leaves lstPt unchanged here.
        return ayo(lstPt, list);
    }

    internal static unsafe int FigOperatorGetLoops(CMITC_FigOperator* o)
    {
        return GetUICtrl(o).FigUtil().Operator().GetLoops();
    }

    internal static unsafe double FigOperatorGeomAngle(CMITC_FigOperator* o, CMITC_FigPoint3D* PtCur, CMITC_FigPoint3D* PtNew, int bRad)
    {
        CVDFPoint pt = aww(PtCur);
        CVDFPoint data = aww(PtNew);
        int num = 0;
        // Any nonzero bRad becomes true. That value is passed to geomAngle as its bRad argument.
        if ((bRad != 0))
        {
            num = 1;
        }
        bool is_rad = num != 0;
        return GetUICtrl(o).FigUtil().Operator().geomAngle(pt, data, is_rad);
    }

    internal static unsafe void FigOperatorZoomAll(CMITC_FigOperator* o)
    {
        GetUICtrl(o).FigUtil().Operator().ZoomAll();
    }

    internal static unsafe void FigOperatorZoomWindow(CMITC_FigOperator* o)
    {
        // This overload passes no points to ZoomWindow. The overload below passes the two window
        // corners.
        GetUICtrl(o).FigUtil().Operator().ZoomWindow();
    }

    internal static unsafe void FigOperatorZoomWindow(CMITC_FigOperator* o, CMITC_FigPoint3D* Pt1, CMITC_FigPoint3D* Pt2)
    {
        CVDFPoint data = aww(Pt1);
        CVDFPoint pt = aww(Pt2);
        GetUICtrl(o).FigUtil().Operator().ZoomWindow(data, pt);
    }

    internal static unsafe void FigOperatorZoomScale(CMITC_FigOperator* o, double dScale)
    {
        GetUICtrl(o).FigUtil().Operator().ZoomScale(dScale);
    }

    internal static unsafe void FigOperatorZoom(CMITC_FigOperator* o, char* strType, double dScale, char* para)
    {
        // strType and para are each copied up to their null terminator. dScale is passed between
        // them, as the Zoom overload expects.
        GetUICtrl(o).FigUtil().Operator().Zoom(new string(strType), dScale, new string(para));
    }

    internal static unsafe void FigOperatorZoom(CMITC_FigOperator* o, char* strType, char* para1, char* para2)
    {
        // Matches the overload above, except that both parameters are strings, so all three
        // pointers are converted to managed strings.
        GetUICtrl(o).FigUtil().Operator().Zoom(new string(strType), new string(para1), new string(para2));
    }
}
