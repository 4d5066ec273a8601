/*
 * Forwards calls from native code to the operator object of a drawing control. Each method takes a
 * pointer to a native CMITC_FigOperator record, finds the hosting VDFUICtrl through
 * FigOperator_GetCtrl, and calls the matching member on FigUtil().Operator(). Native char pointers
 * become managed strings through new string(char*), which reads up to the first null character.
 * Native int flags become bool, with any nonzero value meaning true, and bool results go back as 1
 * or 0. Point results are written into a CMITC_FigPoint3D the caller supplies, which is zeroed,
 * filled by FigPoint3d and returned. No state is kept here, and every call looks up the control
 * again.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using vDrawUICtrl;
  
internal partial class Module1
{
    //************************************************************
    //Purpose   : 取得图形所在的绘图控件
    //Inputs    : 图形操作对象
    //Outputs   : 绘图控件
    //************************************************************
    unsafe private static VDFUICtrl FigOperator_GetCtrl(CMITC_FigOperator* o)
    {
        // Reads the first int of the operator record as a handle and passes it through GetFigUtil,
        // MFCCtrl_pwnd and GetCtrlWnd in that order to reach a native address. It then reads the
        // 32-bit value stored 108 bytes past that address and uses it as the site pointer.
        IntPtr site = new IntPtr(Marshal.ReadInt32((IntPtr)GetCtrlWnd(MFCCtrl_pwnd(GetFigUtil(*(int*)o))), 108));
        // Stays null unless a nonzero site is found, so the lookup below runs only when there is
        // something to look up.
        Control ctrl = null;
        // With a zero site the method returns null, and each caller's chained FigUtil() call would
        // then throw NullReferenceException.
        if (site != IntPtr.Zero)
        {
            // GetUICFromEvent maps the native site pointer back to the managed Control that owns
            // it.
            ctrl = GetUICFromEvent(site);
        }
        // The explicit cast lets null through unchanged, but throws InvalidCastException if the
        // control found is not a VDFUICtrl.
        return (VDFUICtrl)ctrl;
    }

    //************************************************************
    //Purpose   : 三维试题
    //Inputs    : 试图角度
    //************************************************************
    unsafe internal static void FigOperator_View3D(CMITC_FigOperator* o, char* viewAngle)
    {
        // The view-angle text is passed on unchanged; how it is read is up to View3D. Nothing is
        // returned to the native caller.
        FigOperator_GetCtrl(o).FigUtil().Operator().View3D(new string(viewAngle));
    }

    //************************************************************
    //Purpose   : 模拟鼠标执行命令
    //Inputs    : 命令行
    //************************************************************
    unsafe internal static int FigOperator_CmdSelect(CMITC_FigOperator* o, char* CmdPara)
    {
        // Gives 1 when CmdSelect returns true and 0 when it returns false, because native callers
        // expect an int flag.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdSelect(new string(CmdPara)) == true ? (int)1 : (int)0;
    }

    //************************************************************
    //Purpose   : 选择图块
    //Inputs    : 选择方式
    //************************************************************
    unsafe internal static int FigOperator_CmdClipCut(CMITC_FigOperator* o, char* strSelectName)
    {
        // The selection-name text goes to CmdClipCut as is, and its bool result is reduced to 1 or
        // 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdClipCut(new string(strSelectName))==true?(int)1:0;
    }

    //************************************************************
    //Purpose   : 插入图块
    //Inputs    : 块名,坐标,dScaleX,dScaleY,dRotRad
    //************************************************************
    unsafe internal static int FigOperator_CmdInsert(CMITC_FigOperator* o, char* strBlockName, char* strPtPara, double dScaleX, double dScaleY, double dRotRad)
    {
        // In this overload the insertion point arrives as text, not as a native point. The int
        // that CmdInsert returns is passed back unchanged.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdInsert(new string(strBlockName), new string(strPtPara), dScaleX, dScaleY, dRotRad);
    }

    //************************************************************
    //Purpose   : 插入图块
    //Inputs    : 块名,坐标,dScaleX,dScaleY,dRotRad
    //************************************************************
    unsafe internal static int FigOperator_CmdInsert(CMITC_FigOperator* o, char* strBlockName, CMITC_FigPoint3D* Pos, double dScaleX, double dScaleY, double dRotRad)
    {
        // Copies the native point into a CVDFPoint first, because the point overload of CmdInsert
        // takes a managed point.
        CVDFPoint cVpos =No_ToCVDFPoint(Pos);

        // The scale factors and the rotation are forwarded without checks, so a zero scale reaches
        // the control as zero.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdInsert(new string(strBlockName), cVpos, dScaleX, dScaleY, dRotRad);
    }

    //************************************************************
    //Purpose   : 标注
    //Inputs    : 标注类型,标注点数组,标注文字坐标,标注角度
    //************************************************************
    unsafe internal static int FigOperator_CmdDim(CMITC_FigOperator* o, int dimType, CMITC_FigPointList* arPt, CMITC_FigPoint3D* Pos, double dRotation)
    {
        // Converts the text position first. The point list is converted separately below, so both
        // arguments are managed before the control is reached.
        CVDFPoint cVpos = No_ToCVDFPoint(Pos);
        // No_ToPointList turns the native point list into a List<CVDFPoint>, which keeps the order
        // the points have in the list.
        List<CVDFPoint> cVArPt = No_ToPointList(arPt);
        // Casting an int to VdConstDimType does not check the value, so an int that matches no
        // member of the enum still reaches CmdDim.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdDim((VdConstDimType)dimType, cVArPt, cVpos, dRotation);
    }

    //************************************************************
    //Purpose   : 标注二
    //************************************************************
    unsafe internal static int FigOperator_CmdDim(CMITC_FigOperator* o, int dimType, CMITC_FigPointList* arPt, char* strPos, double dRotation)
    {
        // Same as the overload above, except that the text position arrives as a string and only
        // the point list needs converting.
        List<CVDFPoint> cVArPt = No_ToPointList(arPt);
        // The int that CmdDim returns is passed back unchanged.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CmdDim((VdConstDimType)dimType, cVArPt, new string(strPos), dRotation);
    }


    //************************************************************
    //Purpose   : MISXStartUndo
    //************************************************************
    unsafe internal static void FigOperator_StartUndo(CMITC_FigOperator* o)
    {
        // Each undo wrapper forwards exactly one call. Nothing here makes sure that StartUndo is
        // later matched by EndUndo.
        FigOperator_GetCtrl(o).FigUtil().Operator().StartUndo();
    }

    //************************************************************
    //Purpose   : MISXEndUndo
    //************************************************************
    unsafe internal static void FigOperator_EndUndo(CMITC_FigOperator* o)
    {
        // Has to come after a StartUndo call on the same control for the two calls to form a pair;
        // this wrapper does not check that order.
        FigOperator_GetCtrl(o).FigUtil().Operator().EndUndo();
    }

    //************************************************************
    //Purpose   : MISXClearUnDoMem
    //************************************************************
    unsafe internal static void FigOperator_ClearUnDoMem(CMITC_FigOperator* o)
    {
        // Forwarded as is, with no flag or return value.
        FigOperator_GetCtrl(o).FigUtil().Operator().ClearUnDoMem();
    }

    //************************************************************
    //Purpose   : MISXUndo
    //************************************************************
    unsafe internal static void FigOperator_Undo(CMITC_FigOperator* o)
    {
        // Forwarded as is; nothing is returned, so the native caller cannot see whether a step was
        // undone.
        FigOperator_GetCtrl(o).FigUtil().Operator().Undo();
    }

    //************************************************************
    //Purpose   : MISXRedo
    //************************************************************
    unsafe internal static void FigOperator_Redo(CMITC_FigOperator* o)
    {
        // Forwarded as is, like Undo above.
        FigOperator_GetCtrl(o).FigUtil().Operator().Redo();
    }

    //************************************************************
    //Purpose   : MISXDisableUndo
    //************************************************************
    unsafe internal static void FigOperator_DisableUndo(CMITC_FigOperator* o, int bDisable)
    {
       // Any nonzero bDisable, such as 1, -1 or 2, becomes true; only 0 becomes false.
       FigOperator_GetCtrl(o).FigUtil().Operator().DisableUndo(((bDisable == 0) ? false : true));
    }

    //************************************************************
    //Purpose   : MISXIsDisableUndo
    //************************************************************
    unsafe internal static int FigOperator_IsDisableUndo(CMITC_FigOperator* o)
    {
        // Reverses the conversion used by DisableUndo: a true result gives 1 and a false result
        // gives 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().IsDisableUndo()==true?1:0;
    }

    //************************************************************
    //Purpose   : MISXSetEnableToolTip
    //************************************************************
    unsafe internal static void FigOperator_SetEnableToolTip(CMITC_FigOperator* o, int bEnable)
    {
        // The same nonzero test turns the native int into the bool flag.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetEnableToolTip(((bEnable == 0) ? false : true));
    }

    //************************************************************
    //Purpose   : MISXIsEnableToolTip
    //************************************************************
    unsafe internal static int FigOperator_IsEnableToolTip(CMITC_FigOperator* o)
    {
        // Written as a test against false, but it gives the same mapping as the others: false
        // becomes 0 and true becomes 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().IsEnableToolTip() == false ? (int)0 : (int)1;
    }

    //************************************************************
    //Purpose   : MISXSetEnableProgressBar
    //************************************************************
    unsafe internal static int FigOperator_SetEnableProgressBar(CMITC_FigOperator* o, int bShow)
    {
        // Applies the flag, then returns the control's resulting progress-bar setting as 1 or 0.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetProgressBar(((bShow == 0) ? false : true));
        // The setter above is the same SetProgressBar that FigOperator_SetProgressBar calls, so
        // the two wrappers differ only in this read-back. The control is looked up a second time
        // for it.
        return FigOperator_GetCtrl(o).FigUtil().Operator().IsEnableProgressBar() == false ? (int)0 : (int)1;
    }

    //************************************************************
    //Purpose   : MISXSetProgressBar
    //************************************************************
    unsafe internal static void FigOperator_SetProgressBar(CMITC_FigOperator* o, int bShow)
    {
        // Same nonzero-to-true conversion, without the read-back.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetProgressBar(((bShow == 0) ? false : true));
    }

    //************************************************************
    //Purpose   : MISXSetProgressBarPercent
    //************************************************************
    unsafe internal static void FigOperator_SetProgressBarPercent(CMITC_FigOperator* o, double dPercent)
    {
        // dPercent is forwarded without being clamped, so values below zero or above any upper
        // limit reach the control unchanged.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetProgressBarPercent(dPercent);
    }

    //************************************************************
    //Purpose   : MISXGetColorDlg
    //************************************************************
    unsafe internal static int FigOperator_GetColorDlg(CMITC_FigOperator* o, int exButtonFlag, int nSrcColoeIndex, char* ButtonCaption)
    {
        // The flag, the starting color index and the caption text are forwarded as is. The int the
        // dialog returns goes straight back to the caller.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetColorDlg(exButtonFlag, nSrcColoeIndex,new string(ButtonCaption));
    }

    //************************************************************
    //Purpose   : MISXGetLineTypeDlg
    //************************************************************
    unsafe internal static int FigOperator_GetLineTypeDlg(CMITC_FigOperator* o, int lValue)
    {
        // The starting value goes in and the dialog's int result comes out, with no conversion in
        // between.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetLineTypeDlg(lValue); ;
    }

    //************************************************************
    //Purpose   : MISXGetLineWeightDlg
    //************************************************************
    unsafe internal static VdConstLineWeight FigOperator_GetLineWeightDlg(CMITC_FigOperator* o, VdConstLineWeight lValue)
    {
        // Takes and returns VdConstLineWeight directly, so no int conversion is needed on either
        // side.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetLineWeightDlg(lValue);
    }

    //************************************************************
    //Purpose   : MISXCopyEntities
    //************************************************************
    unsafe internal static int FigOperator_CopyEntities(CMITC_FigOperator* o, CMITC_FigIDList* lstIDs, char* strLayout1, char* strLayout2)
    {
        // Converts the native ID list into a List<int> before the call.
        List<int> cIDs = No_ToIDList(lstIDs);
        // The two layout names are turned into managed strings, and the bool result of
        // CopyEntities is returned as 1 or 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().CopyEntities(cIDs, new string(strLayout1), new string(strLayout2)) ? 1 : 0;
    }

    //************************************************************
    //Purpose   : MISXRGBToColorIndex
    //************************************************************
    unsafe internal static int FigOperator_RGBToColorIndex(CMITC_FigOperator* o, int nTrueColor)
    {
        // Both the input and the result are plain ints, so the value passes through with no
        // conversion here.
        return FigOperator_GetCtrl(o).FigUtil().Operator().RGBToColorIndex(nTrueColor);
    }

    //************************************************************
    //Purpose   : MISXColorIndex2RGB
    //************************************************************
    unsafe internal static int FigOperator_ColorIndex2RGB(CMITC_FigOperator* o, int nColorIndex)
    {
        // Works the other way from RGBToColorIndex; again the int passes through both ways.
        return FigOperator_GetCtrl(o).FigUtil().Operator().ColorIndex2RGB(nColorIndex);
    }

    //************************************************************
    //Purpose   : MISXSetOSnapMode
    //************************************************************
    unsafe internal static void FigOperator_SetOSnapMode(CMITC_FigOperator* o, int nSnap)
    {
        // nSnap is passed as a raw int, so whatever combination the caller builds reaches
        // SetOSnapMode unchanged.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetOSnapMode(nSnap);
    }

    //************************************************************
    //Purpose   : MISXGetOSnapMode
    //************************************************************
    unsafe internal static int FigOperator_GetOSnapMode(CMITC_FigOperator* o)
    {
        // Returns the raw int mode that GetOSnapMode reports.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetOSnapMode();
    }

    //************************************************************
    //Purpose   : MISXSetOsnapModePreserve
    //************************************************************
    unsafe internal static void FigOperator_SetOsnapModePreserve(CMITC_FigOperator* o, int bPreserve)
    {
        // Any nonzero bPreserve becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetOsnapModePreserve(((bPreserve == 0) ? false : true));
    }

    //************************************************************
    //Purpose   : MISXGetOsnapModePreserve
    //************************************************************
    unsafe internal static int FigOperator_GetOsnapModePreserve(CMITC_FigOperator* o)
    {
        // A true result gives 1 and a false result gives 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetOsnapModePreserve()==false?(int)0:(int)1;
    }

    //************************************************************
    //Purpose   : MIGetEntityFromPT
    //************************************************************
    unsafe internal static int FigOperator_GetEntityFromPT(CMITC_FigOperator* o, CMITC_FigPoint3D* pt1)
    {
        // The native point is converted first, because GetEntityFromPT takes a CVDFPoint.
        CVDFPoint cVpt1 = No_ToCVDFPoint(pt1);
        // The int that GetEntityFromPT returns is passed back unchanged.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetEntityFromPT(cVpt1);
    }

    //************************************************************
    //Purpose   : MISUCSWorld
    //************************************************************
    unsafe internal static int FigOperator_UCSWorld(CMITC_FigOperator* o)
    {
        // UCSWorld returns a bool here, which is reported back as 1 or 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().UCSWorld() == false ? (int)0 : (int)1;
    }

    //************************************************************
    //Purpose   : MISXUCS
    //************************************************************
    unsafe internal static void FigOperator_UCS(CMITC_FigOperator* o, char* strType)
    {
        // The type text is passed on unchanged, and no result is returned.
        FigOperator_GetCtrl(o).FigUtil().Operator().UCS(new string(strType));
    }

    //************************************************************
    //Purpose   : CGetMouseOverEntity
    //************************************************************
    unsafe internal static int FigOperator_GetMouseOverEntity(CMITC_FigOperator* o)
    {
        // Returns the int that GetMouseOverEntity reports, with no conversion.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetMouseOverEntity();
    }

    //************************************************************
    //Purpose   : CGetMousePos
    //************************************************************
    unsafe internal static CMITC_FigPoint3D* FigOperator_GetMousePos(CMITC_FigOperator* o, CMITC_FigPoint3D* p)
    {
        // The position is read before p is touched.
        CVDFPoint ctlMouse = FigOperator_GetCtrl(o).FigUtil().Operator().GetMousePos();
        // Clears all three coordinates first, so any coordinate that FigPoint3d does not set reads
        // 0.
        p->Pos_X = p->Pos_Y = p->Pos_Z = 0;
        // FigPoint3d copies the managed point into the caller's native buffer.
        FigPoint3d(p, ctlMouse);
        // Returns the same pointer it was given, so a caller can use the result inline.
        return p;
    }

    //************************************************************
    //Purpose   : CGetCursorInf
    //************************************************************
    unsafe internal static CMITC_FigPoint3D* FigOperator_GetCursorInf(CMITC_FigOperator* o, CMITC_FigPoint3D* p, int* nShift, int* nButton)
    {
        // p has to be a valid, writable buffer; it is written through directly.
        p->Pos_X = p->Pos_Y = p->Pos_Z = 0;

        // Each of these five reads looks up the control and reads MouseInfo again. The coordinates
        // and flags are therefore taken at five separate moments, not copied from one snapshot.
        p->Pos_X = FigOperator_GetCtrl(o).FigUtil().Operator().MouseInfo.PPos.Pos_X;
        // Y is read through the same chain as X.
        p->Pos_Y = FigOperator_GetCtrl(o).FigUtil().Operator().MouseInfo.PPos.Pos_Y;
        // Z is read through the same chain as X and Y.
        p->Pos_Z = FigOperator_GetCtrl(o).FigUtil().Operator().MouseInfo.PPos.Pos_Z;
        *nShift = FigOperator_GetCtrl(o).FigUtil().Operator().MouseInfo.PShiftFlag;
        *nButton = FigOperator_GetCtrl(o).FigUtil().Operator().MouseInfo.PButtonFlag;
        // nShift and nButton are written through the caller's pointers before this point, so the
        // caller must pass valid addresses for both.
        return p;

    }

    //************************************************************
    //Purpose   : MISXWCS2CCS
    //************************************************************
    unsafe internal static CMITC_FigPoint3D* FigOperator_WCS2CCS(CMITC_FigOperator* o, CMITC_FigPoint3D* p, CMITC_FigPoint3D* pt1)
    {
        // Starts at null and is assigned from the converted input on the next line.
        CVDFPoint cVpt1 =null;
        // pt1 is read in full here, before p is cleared. The caller can therefore pass the same
        // buffer for p and pt1 and convert a point in place.
        cVpt1 = No_ToCVDFPoint(pt1);
        // WCS2CCS converts through ref, so cVpt1 holds the converted point after the call, and
        // that value is what gets copied out.
        FigOperator_GetCtrl(o).FigUtil().Operator().WCS2CCS(ref cVpt1);
        // Clears the output buffer so any coordinate FigPoint3d does not set reads 0.
        p->Pos_X = p->Pos_Y = p->Pos_Z = 0;
        // Copies the converted point into p.
        FigPoint3d(p, cVpt1);
        
        // Returns p, the buffer the caller supplied.
        return p;
    }

    //************************************************************
    //Purpose   : MISXCCS2WCS
    //************************************************************
    unsafe internal static CMITC_FigPoint3D* FigOperator_CCS2WCS(CMITC_FigOperator* o, CMITC_FigPoint3D* p, CMITC_FigPoint3D* pt1)
    {
        // Same pattern as WCS2CCS above, but converting in the opposite direction.
        CVDFPoint cVpt1 = null;
        // pt1 is read before p is cleared, so p and pt1 may be the same buffer.
        cVpt1 = No_ToCVDFPoint(pt1);
        // CCS2WCS also converts through ref, replacing cVpt1 with the result.
        FigOperator_GetCtrl(o).FigUtil().Operator().CCS2WCS(ref cVpt1);
        // Clears p before it is filled.
        p->Pos_X = p->Pos_Y = p->Pos_Z = 0;
        // Copies the result into p.
        FigPoint3d(p, cVpt1);
        // Returns the caller's buffer.
        return p;
    }

    //************************************************************
    //Purpose   : MISXTranPtLayout
    //************************************************************
    unsafe internal static CMITC_FigPoint3D* FigOperator_TranPtLayout(CMITC_FigOperator* o, CMITC_FigPoint3D* p,CMITC_FigPoint3D* pt1, int nFrom, int nTo)
    {
        // pt1 is read first, so passing the same buffer for p and pt1 still works.
        CVDFPoint cVpt1 = No_ToCVDFPoint(pt1);
        // Unlike the ref-based converters, TranPtLayout returns a new point, which replaces cVpt1.
        // nFrom and nTo are forwarded as raw ints.
        cVpt1 = FigOperator_GetCtrl(o).FigUtil().Operator().TranPtLayout(cVpt1, nFrom, nTo);
        // Clears p before it is filled.
        p->Pos_X = p->Pos_Y = p->Pos_Z = 0;
        // Copies the translated point into the caller's buffer.
        FigPoint3d(p,cVpt1);
        // Returns the caller's buffer.
        return p;
    }

    //************************************************************
    //Purpose   : MISXPixelSize
    //************************************************************
    unsafe internal static double FigOperator_PixelSize(CMITC_FigOperator* o)
    {
        // Returns the double from PixelSize unchanged.
        return FigOperator_GetCtrl(o).FigUtil().Operator().PixelSize();
    }

    //************************************************************
    //Purpose   : MISXSetSnapMode
    //************************************************************
    unsafe internal static void FigOperator_SetSnapMode(CMITC_FigOperator* o, int bSnap)
    {
        // Any nonzero bSnap turns the mode on; 0 turns it off.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetSnapMode((bSnap == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetSnapMode
    //************************************************************
    unsafe internal static int FigOperator_GetSnapMode(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetSnapMode()==false?(int)0:(int)1;
    }

    //************************************************************
    //Purpose   : MISXSetGridMode
    //************************************************************
    unsafe internal static void FigOperator_SetGridMode(CMITC_FigOperator* o, int bGrid)
    {
        // Same int-to-bool rule: nonzero means true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetGridMode((bGrid == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetGridMode
    //************************************************************
    unsafe internal static int FigOperator_GetGridMode(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetGridMode()==false?(int)0:(int)1;
    }

    //************************************************************
    //Purpose   : MISXSetOrthoMode
    //************************************************************
    unsafe internal static void FigOperator_SetOrthoMode(CMITC_FigOperator* o, int bVal)
    {
        // Any nonzero bVal becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetOrthoMode((bVal == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetOrthoMode
    //************************************************************
    unsafe internal static int FigOperator_GetOrthoMode(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetOrthoMode()==false?(int)0:(int)1;
    }

    //************************************************************
    //Purpose   : MISXSetOrgPt
    //************************************************************
    unsafe internal static void FigOperator_SetOrgPt(CMITC_FigOperator* o, double dx,double dy)
    {
        // Only X and Y are passed; this call takes no Z value.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetOrgPt(dx, dy);
    }


    //************************************************************
    //Purpose   : MISXGetPolarTrack
    //************************************************************
    unsafe internal static int FigOperator_GetPolarTrack(CMITC_FigOperator* o)
    {
        // Tested against true: a true result gives 1 and anything else gives 0.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetPolarTrack()==true?1:0 ;
    }

    //************************************************************
    //Purpose   : MISXSetPolarTrack
    //************************************************************
    unsafe internal static void FigOperator_SetPolarTrack(CMITC_FigOperator* o, int bPolarTrack)
    {
        // Any nonzero bPolarTrack becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetPolarTrack((bPolarTrack == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : CGetPolarTrackAngle
    //************************************************************
    unsafe internal static double FigOperator_GetPolarTrackAngle(CMITC_FigOperator* o)
    {
        // Returns the angle as a double, exactly as the control reports it.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetPolarTrackAngle();
    }

    //************************************************************
    //Purpose   : MISXSetPolarTrackAngle
    //************************************************************
    unsafe internal static void FigOperator_SetPolarTrackAngle(CMITC_FigOperator* o, double dTrackAngle)
    {
        // The angle is forwarded without being normalized or range-checked.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetPolarTrackAngle(dTrackAngle);
    }

    //************************************************************
    //Purpose   : MISXSetMirrorText
    //************************************************************
    unsafe internal static void FigOperator_SetMirrorText(CMITC_FigOperator* o, int bMirror)
    {
        // Any nonzero bMirror becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetMirrorText((bMirror == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetMirrorText
    //************************************************************
    unsafe internal static int FigOperator_GetMirrorText(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetMirrorText()==false?(int)0:(int)1;
    }

    //************************************************************
    //Purpose   : MISXSetEnableAutoGripOn
    //************************************************************
    unsafe internal static void FigOperator_SetEnableAutoGripOn(CMITC_FigOperator* o,int bOn)
    {
        // Any nonzero bOn becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetEnableAutoGripOn((bOn == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetEnableAutoGripOn
    //************************************************************
    unsafe internal static int FigOperator_GetEnableAutoGripOn(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetEnableAutoGripOn()==false?0:1 ;
    }

    //************************************************************
    //Purpose   : MISXSetEnableAutoFocus
    //************************************************************
    unsafe internal static void FigOperator_SetEnableAutoFocus(CMITC_FigOperator* o, int bEnable)
    {
        // Any nonzero bEnable becomes true.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetEnableAutoFocus((bEnable == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXGetEnableAutoFocus
    //************************************************************
    unsafe internal static int FigOperator_GetEnableAutoFocus(CMITC_FigOperator* o)
    {
        // false gives 0 and true gives 1.
        return FigOperator_GetCtrl(o).FigUtil().Operator().GetEnableAutoFocus() == false? 0: 1 ;
    }

    //************************************************************
    //Purpose   : MISXSetAngdir
    //************************************************************
    unsafe internal static void FigOperator_SetAngdir(CMITC_FigOperator* o, int bCCW)
    {
        // Any nonzero bCCW passes true to SetAngdir; 0 passes false.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetAngdir((bCCW == 0) ? false : true);
    }

    //************************************************************
    //Purpose   : MISXSetAngBase
    //************************************************************
    unsafe internal static void FigOperator_SetAngBase(CMITC_FigOperator* o, double dBaseRad)
    {
        // dBaseRad is forwarded unchanged, with no getter paired with it here.
        FigOperator_GetCtrl(o).FigUtil().Operator().SetAngBase(dBaseRad);
    }



}
