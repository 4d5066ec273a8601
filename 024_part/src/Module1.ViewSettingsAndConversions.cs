/*
 * Connects native figure-utility objects to a managed WinForms drawing control, and converts
 * native figure structs into managed figure objects. Most methods find the control the same way
 * and then call FigUtil() on it, passing values through. Native int flags become bools (nonzero is
 * true), and bools go back to native code as 1 or 0. The Reset helpers clear raw fields at fixed
 * byte offsets. The conversion helpers copy struct fields into objects made by CFigdataCreater or
 * passed in by the caller, and they return 1 on success or 0 when the target is null.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualC;
using Microsoft.VisualC.MFC;

using vDrawUICtrl;
internal partial class Module1
{
    /// <summary>
    /// Returns the frame display type that the control's FigUtil reports. Every method in this file
    /// that forwards to the control repeats the lookup below word for word, so a change to the
    /// native layout must be made in all of them.
    /// </summary>
    internal unsafe static VdFrameDisplay GetDisplayFrameType(CMITC_FigUtil* o)
    {
        Control control = null;
        // Walks the native chain: it takes the pointer stored 12 bytes into o, passes it through
        // bcf and then bck, and reads the site pointer 108 bytes into the result. Both offsets
        // depend on the native object layout.
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        // control is set only when a site pointer was found; otherwise it is still null when it
        // reaches the cast.
        if(null != site)
        {
            control = adc(site);
        }
        // The hosted control must be a VDFUICtrl, because an explicit cast from another Control
        // type throws InvalidCastException.
        return ((VDFUICtrl)control).FigUtil().DisplayFrameType();
    }
    /// <summary>
    /// Copies the control's four view-limit values into the caller's buffer, which must have room
    /// for four doubles.
    /// </summary>
    internal unsafe static int GetViewLimits(CMITC_FigUtil* o, double* dlimits)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        // The array comes from the control as it is, and its length is checked before any write to
        // native memory.
        double[] limits = ((VDFUICtrl)control).FigUtil().ViewLimits();
        // Only an array of exactly four elements is copied. A null array or any other length
        // leaves dlimits untouched and returns 0.
        if(null != limits && 4 == limits.Length)
        {
            for(int i = 0; i < 4; i++)
            {
                *(dlimits + i) = limits[i];
            }
            // 1 signals that all four values were written.
            return 1;
        }
        return 0;
    }
    /// <summary>
    /// Forwards the new view size to the control unchanged.
    /// </summary>
    internal unsafe static void SetViewSize(CMITC_FigUtil* o,double dSize)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetViewSize(dSize);
    }
    /// <summary>
    /// Reads the current view size back from the control.
    /// </summary>
    internal unsafe static double GetViewSize(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetViewSize();
    }

    /// <summary>
    /// The snap and grid spacing setters pass the x and y values through unchanged, with no range
    /// check.
    /// </summary>
    internal unsafe static void SetSnapSpace(CMITC_FigUtil* o, double dx, double dy)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetSnapSpace(dx, dy);
    }
    internal unsafe static void SetGridSpace(CMITC_FigUtil* o, double dx, double dy)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetGridSpace(dx, dy);
    }
    /// <summary>
    /// Reads four doubles from dlimits into a managed array before it looks up the control, so the
    /// caller's buffer must hold four valid values. For example, {0, 0, 100, 50} becomes limits[0]
    /// to limits[3] in the same order.
    /// </summary>
    internal unsafe static void SetViewLimits(CMITC_FigUtil* o, double* dlimits)
    {
        double[] limits = new double[4];
        for(int i = 0; i < 4; i++)
        {
            limits[i] = *(dlimits + i);
        }
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetViewLimits(limits);
    }
    /// <summary>
    /// The native int flag becomes a bool: any nonzero value, such as 1 or -1, shows line weights,
    /// and only 0 hides them.
    /// </summary>
    internal unsafe static void SetLineWeightDisplay(CMITC_FigUtil* o, int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetLineWeightDisplay(bShow != 0);
    }
    /// <summary>
    /// The timer id and its data are forwarded as they are; KillTime takes the same id.
    /// </summary>
    internal unsafe static void SetTime(CMITC_FigUtil* o,int nTimeID, int ndata)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetTime(nTimeID, ndata);
    }
    internal unsafe static void KillTime(CMITC_FigUtil* o, int nTimID)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().KillTime(nTimID);
    }
    /// <summary>
    /// Unlike the forwarding methods, this reads the style manager pointer stored 20 bytes into o
    /// directly, without looking up the control.
    /// </summary>
    internal unsafe static CMITC_FigStyleMgr* GetFigStyleMgr(CMITC_FigUtil* o)
    {
        return *(CMITC_FigStyleMgr**)((byte*)o + 20);
    }
    /// <summary>
    /// Reads the figure manager pointer stored 24 bytes into o, again without looking up the
    /// control.
    /// </summary>
    internal unsafe static CMITC_FigMgr* GetFigMgr(CMITC_FigUtil* o)
    {
        return *(CMITC_FigMgr**)((byte*)o + 24);
    }
    /// <summary>
    /// The color goes to the control as a single int; this method does no packing or unpacking of
    /// it.
    /// </summary>
    internal unsafe static void SetBackColor(CMITC_FigUtil* o,int nColor)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetBackColor(nColor);
    }
    internal unsafe static int GetBackColor(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetBackColor();
    }
    /// <summary>
    /// The unit and precision setters and getters below pass their enum and short values through
    /// with no range checks.
    /// </summary>
    internal unsafe static void SetLunits(CMITC_FigUtil* o,VdConstLunits unit)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetLunits(unit);
    }
    internal unsafe static VdConstLunits GetLunits(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetLunits();
    }
    internal unsafe static void SetLuprec(CMITC_FigUtil* o,short prec)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetLuprec(prec);
    }
    internal unsafe static short GetLuprec(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetLuprec();
    }
    internal unsafe static void SetAunits(CMITC_FigUtil* o,VdConstAunits unit)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetAunits(unit);
    }
    internal unsafe static VdConstAunits GetAunits(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetAunits();
    }
    internal unsafe static void SetAuprec(CMITC_FigUtil* o,short prec)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetAuprec(prec);
    }
    internal unsafe static short GetAuprec(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetAuprec();
    }
    /// <summary>
    /// Forwards the 3D draw mode as a VdConstDrawMode value.
    /// </summary>
    internal unsafe static void SetView3DMode(CMITC_FigUtil* o,VdConstDrawMode mode)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetView3DMode(mode);
    }
    internal unsafe static VdConstDrawMode GetView3DMode(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetView3DMode();
    }
    /// <summary>
    /// A nonzero bShow shows the status bar and 0 hides it.
    /// </summary>
    internal unsafe static void ShowStatusBar(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow != 0);
    }
    /// <summary>
    /// Converts the control's bool to the native convention of 1 or 0.
    /// </summary>
    internal unsafe static int IsShowStatusBar(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return (((VDFUICtrl)control).FigUtil().IsShowStatusBar() ? 1 : 0);
    }
    /// <summary>
    /// Variants 2 to 6 call the same ShowStatusBar and IsShowStatusBar as the unnumbered pair, so
    /// all of them read and write one shared setting.
    /// </summary>
    internal unsafe static void ShowStatusBar2(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow !=0);
    }
    internal unsafe static int IsShowStatusBar2(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().IsShowStatusBar()?1:0;
    }
    internal unsafe static void ShowStatusBar3(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow !=0);
    }
    internal unsafe static int IsShowStatusBar3(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().IsShowStatusBar() ? 1 : 0;
    }
    internal unsafe static void ShowStatusBar4(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow != 0);
    }
    internal unsafe static int IsShowStatusBar4(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().IsShowStatusBar() ? 1 : 0;
    }
    internal unsafe static void ShowStatusBar5(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow != 0);
    }
    internal unsafe static int IsShowStatusBar5(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().IsShowStatusBar() ? 1 : 0;
    }
    internal unsafe static void ShowStatusBar6(CMITC_FigUtil* o,int bShow)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().ShowStatusBar(bShow != 0);
    }
    internal unsafe static int IsShowStatusBar6(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().IsShowStatusBar() ? 1 : 0;
    }
    /// <summary>
    /// new string(char*) copies UTF-16 characters up to the first null character, so PrinterName
    /// must be null-terminated. The managed string does not depend on the native buffer after the
    /// call.
    /// </summary>
    internal unsafe static void SetPrinterName(CMITC_FigUtil* o,char* PrinterName)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetPrinterName(new string(PrinterName));
    }
    /// <summary>
    /// Printer resolution, paper height and paper width are plain ints forwarded unchanged.
    /// </summary>
    internal unsafe static void SetPrinterResolution(CMITC_FigUtil* o,int nResolution)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetPrinterResolution(nResolution);
    }
    internal unsafe static int GetPrinterResolution(CMITC_FigUtil* o)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        return ((VDFUICtrl)control).FigUtil().GetPrinterResolution();
    }
    internal unsafe static void SetPrinterActivePaperHeight(CMITC_FigUtil* o,int nHeight)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetPrinterActivePaperHeight(nHeight);
    }
    internal unsafe static void SetPrinterActivePaperWidth(CMITC_FigUtil* o,int nWidth)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetPrinterActivePaperWidth(nWidth);
    }
    /// <summary>
    /// Forwards to SetCurveReSolution, which is spelled differently from this method's name.
    /// </summary>
    internal unsafe static void SetCurveResolution(CMITC_FigUtil* o,int nResolution)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetCurveReSolution(nResolution);
    }
    /// <summary>
    /// Forwards the short scroll bar setting as it is.
    /// </summary>
    internal unsafe static void SetScrollBar(CMITC_FigUtil* o,short ScrollbarSetting)
    {
        Control control = null;
        CWinFormsControlSite* site = *(CWinFormsControlSite**)((byte*)bck(bcf(*(void**)((byte*)o + 12))) + 108);
        if(null != site)
        {
            control = adc(site);
        }
        ((VDFUICtrl)control).FigUtil().SetScrollBar(ScrollbarSetting);
    }
    internal unsafe static void DeleteFigStyleMgr(CMITC_FigStyleMgr* o)
    {
    }
    /// <summary>
    /// Sets the first pointer-sized slot of the native object to null.
    /// </summary>
    internal unsafe static void ResetFigMgr(CMITC_FigMgr* o, uint A_0)
    {
        *(void**)o = null;
    }
    internal unsafe static void ResetFigStyleMgr(CMITC_FigStyleMgr* o, uint A_0)
    {
        *(void**)o = null;
    }
    /// <summary>
    /// Zeroes the int at offset 4 and sets the pointers at offsets 16 and 20 to null; all other
    /// fields keep their values.
    /// </summary>
    internal unsafe static void ResetHPattenMap(CMITC_FigHPattenMap* o, uint A_0)
    {
        *(int*)((byte*)o + 4) = 0;
        *(void**)((byte*)o + 16) = null;
        *(void**)((byte*)o + 20) = null;
    }
    /// <summary>
    /// Zeroes the ints at offsets 4, 16 and 20 and sets the pointer at offset 28 to null.
    /// </summary>
    internal unsafe static void ResetHatchMgr(CMITC_FigHatchMgr* o, uint A_0)
    {
        *(int*)((byte*)o + 4)= 0;
        *(int*)((byte*)o + 16) = 0;
        *(int*)((byte*)o + 20) = 0;
        *(void**)((byte*)o + 28) = null;
    }
    /// <summary>
    /// Clears only the int at offset 4.
    /// </summary>
    internal unsafe static void ResetDrawWnd(CMITC_2DFigDrawWnd* o, uint A_0)
    {
        *(int*)((byte*)o + 4) = 0;
    }
    /// <summary>
    /// Like ResetFigMgr, ResetFigOperator and ResetFigSelect set only the first pointer-sized slot
    /// of the native object to null.
    /// </summary>
    internal unsafe static void ResetFigOperator(CMITC_FigOperator* o, uint A_0)
    {
        *(void**)o = null;
    }
    internal unsafe static void ResetFigSelect(CMITC_FigSelect* o, uint A_0)
    {
        *(void**)o = null;
    }
    //////////////////////////////////////////////////////////////////////////
    ///结构体数据转换函数
    internal unsafe static int ConvertColor(BELSAZO_FigColor* data, VDF_FigColor pData)
    {
        // A null target returns 0 before data is read at all.
        if(null == pData)
        {
            return 0;
        }
        // By-layer takes precedence over by-block; the RGB value is used only when both agp and
        // agq return 0.
        if(0 != agp(data))
        {
            pData.SetByLayer();
        }
        else if(0 != agq(data))
        {
            pData.SetByBlock();
        }
        else
        {
            // Splits the packed value by bytes: bits 0 to 7 go first, bits 8 to 15 second and bits
            // 16 to 23 third, and the top byte is dropped. For example, 0x00336699 gives 153, 102
            // and 51.
            uint rgb = agm(data);
            pData.SetByRGBVal((Int32)((byte)rgb),
                (Int32)((byte)(rgb>> 8)),
                (Int32)((byte)(rgb>> 16)));
        }
        // Transparency is copied in every branch, after the color mode has been chosen.
        pData.SetTransParent(agr(data));
        return 1;
    }
    /// <summary>
    /// Creates a new color object and fills it. The inner call's null check cannot fail here,
    /// because pData was just created.
    /// </summary>
    internal unsafe static VDF_FigColor ConvertColor(BELSAZO_FigColor* data)
    {
        VDF_FigColor pData = new VDF_FigColor();
        ConvertColor(data, pData);
        return pData;
    }
    /// <summary>
    /// Copies x, y and z into a new point. data must not be null here, unlike in
    /// ConvertPointOrNull.
    /// </summary>
    internal unsafe static CVDFPoint ConvertPoint(CMITC_FigPoint3D* data)
    {
        CVDFPoint pPoint = new CVDFPoint();
        pPoint.Pos_X = data->x;
        pPoint.Pos_Y = data->y;
        pPoint.Pos_Z = data->z;
        return pPoint;
    }
    internal unsafe static CVDFPoint ConvertPointOrNull(CMITC_FigPoint3D* data)
    {
        // A null pointer gives a null managed point, and nothing is dereferenced.
        if(null == data)
        {
            return null;
        }
        CVDFPoint pPoint = new CVDFPoint();
        pPoint.Pos_X = data->x;
        pPoint.Pos_Y = data->y;
        pPoint.Pos_Z = data->z;
        return pPoint;
    }
    internal unsafe static int ConvertHatch(CMITC_FigHatch* data, VDF_FigHatch pData)
    {
        if(null == pData)
        {
            return 0;
        }
        // Native int flags become bools, with nonzero meaning true.
        pData.m_bDrawBound = (0 != data->m_bDrawBound);
        // The three colors are written into color objects that pData already holds. If one of them
        // is null, ConvertColor returns 0 and leaves it unset.
        ConvertColor(&data->m_BackColor, pData.m_BackColor);
        ConvertColor(&data->m_FillColor, pData.m_FillColor);
        ConvertColor(&data->m_FillColor2, pData.m_FillColor2);
        // C# enum casts do not validate, so any int from the native struct passes through even
        // when no named member matches it.
        pData.m_FillMode = (VdConstFill)(data->m_FillMode);
        pData.m_dGradienAngle = data->m_dGradienAngle;
        pData.m_GradienType = (vdGradientType)(data->m_GradienType);
        pData.m_dHatchAngle = data->m_dHatchAngle;
        // Each native string field is passed by address through bfz, and new string copies the
        // characters into a managed string.
        pData.m_strHatchBlock = new string(bfz((ATL.ai*)&data->m_strHatchBlock));
        pData.m_strHatchImage = new string(bfz((ATL.ai*)&data->m_strHatchImage));
        pData.m_strHatchPatten = new string(bfz((ATL.ai*)&data->m_strHatchPatten));
        pData.m_dHatchScale = data->m_dHatchScale;
        pData.m_Soild2dTransparence = data->m_Soild2dTransparence;
        return 1;
    }
    /// <summary>
    /// pData must be a VDF_FigPoint because of the cast. The base point is copied only when that
    /// point exists, and the method returns 1 either way.
    /// </summary>
    internal unsafe static int ConvertBasePoint(CMITC_FigBase* data, VDF_FigBase pData)
    {
        CVDFPoint pMyPoint = ((VDF_FigPoint)pData).m_Point;
        if(null != pMyPoint)
        {
            pMyPoint.Pos_X = data->m_ptBase.x;
            pMyPoint.Pos_Y = data->m_ptBase.y;
            pMyPoint.Pos_Z = data->m_ptBase.z;
        }
        return 1;
    }
    internal unsafe static VDF_FigGroup ConvertGroup(CMITC_FigGroup* data, CFigdataCreater pCreat)
    {
        // The creator supplies the group object. Its name and description come from native
        // strings, and its select flag comes from a native int.
        VDF_FigGroup pData = pCreat.CreatGroup();
        pData.m_strName = new string(bfz((ATL.ai*)&data->m_strName));
        pData.m_SelectEnable = (0 != data->m_SelectEnable);
        pData.m_strDes = new string(bfz((ATL.ai*)&data->m_strDes));
        // axn converts the entity list with the same creator, so nested figures are created
        // through pCreat as well.
        pData.m_Entitys = axn(&data->m_Entitys, pCreat);
        return pData;
    }
    internal unsafe static VDF_FigBlock ConvertBlock(CMITC_FigBlock* data, CFigdataCreater pCreat)
    {
        VDF_FigBlock pData = pCreat.CreatBlock();
        pData.m_strName = new string(bfz((ATL.ai*)&data->m_strName));
        pData.m_Entitys = axn(&data->m_Entitys, pCreat);
        if(null != pData)
        {
            // The insert point is filled in place on the point object the new block already holds,
            // if there is one.
            CVDFPoint pPoint = pData.m_InsertPt;
            if(null != pPoint)
            {
                pPoint.Pos_X = data->m_ptInt.x;
                pPoint.Pos_Y = data->m_ptInt.y;
                pPoint.Pos_Z = data->m_ptInt.z;
            }
            return pData;
        }
        return null;
    }
    internal unsafe static VDF_FigTextStyle ConvertTextStyle(CMITC_FigTextStyle* data, CFigdataCreater pCreat)
    {
        // Text style fields are copied one for one, and the five font flags map nonzero to true.
        VDF_FigTextStyle pData = pCreat.CreatTextStyle();
        pData.m_strName = new string(bfz((ATL.ai*)&data->m_strName));
        pData.m_strTTF = new string(bfz((ATL.ai*)&data->m_strTTF));
        pData.m_strBigFontL = new string(bfz((ATL.ai*)&data->m_strBigFontL));
        pData.m_height = data->m_height;
        pData.m_bold = (0 != data->m_bold);
        pData.m_italic = (0 != data->m_italic);
        pData.m_underline = (0 != data->m_underline);
        pData.m_srike = (0 != data->m_srike);
        pData.m_outline = (0 != data->m_outline);
        pData.m_dWidthFactor = data->m_dWidthFactor;
        return pData;
    }
    internal unsafe static VDF_FigLayerStyle ConvertLayerStyle(CMITC_FigLayerStyle* data, CFigdataCreater pCreat)
    {
        // m_Color is copied as a raw value, not through ConvertColor.
        VDF_FigLayerStyle pData = pCreat.CreatLayerStyle();
        pData.m_strName = new string(bfz((ATL.ai*)&data->m_strName));
        pData.m_Color = data->m_Color;
        pData.m_nLineWeight = (VdConstLineWeight)(data->m_nLineWeight);
        pData.m_PenStyle = (VdConstPen)(data->m_PenStyle);
        pData.m_bLock = (0 != data->m_bLock);
        pData.m_bFreez = (0 != data->m_bFreez);
        return pData;
    }
    internal unsafe static VDF_FigDimStyle ConvertDimStyle(CMITC_FigDimStyle* data, CFigdataCreater pCreat)
    {
        VDF_FigDimStyle pData = pCreat.CreatDimStyle();
        // As in ConvertHatch, the dimension colors are written into color objects owned by the new
        // style.
        ConvertColor(&data->m_exLineColor, pData.m_nExtLineColor);
        ConvertColor(&data->m_LineColor, pData.m_nLineColor);
        ConvertColor(&data->m_tColor, pData.m_ntextColor);
        pData.m_strName = new string(bfz((ATL.ai*)&data->m_strName));
        pData.m_dTextHeight = data->m_dTextHeight;
        pData.m_bDimTol = (0 != data->m_bDimTol);
        pData.m_dDimTm = data->m_dDimTm;
        pData.m_dDimTp = data->m_dDimTp;
        pData.m_dArrowSize = data->m_dArrowSize;
        pData.m_dExtLineDist1 = data->m_dExtLineDist1;
        pData.m_dExtLineDist2 = data->m_dExtLineDist2;
        pData.m_nDecPoint = data->m_nDecPoint;
        pData.m_bExtLineVisible = (0 != data->m_bExtLineVisible);
        pData.m_bLineVisible = (0 != data->m_bLineVisible);
        pData.m_TextStyle = new string(bfz((ATL.ai*)&data->m_TextStyle));
        // m_HJust is assigned without a cast, while the vertical justification and unit fields are
        // cast to their enums.
        pData.m_HJust = data->m_HJust;
        pData.m_VJust = (VdConstDimTextVerJust)(data->m_VJust);
        pData.m_dTextDist = data->m_dTextDist;
        pData.m_nDimAdec=  data->m_nDimAdec;
        pData.m_DimAunit = (VdConstAunits)data->m_DimAunit;
        pData.m_DimLunit = (VdConstLunits)(data->m_DimLunit);
        return pData;
    }
    /// <summary>
    /// Does the reverse of ConvertBasePoint: it writes the managed point back into the native
    /// m_ptBase. Unlike ConvertBasePoint, it checks pData for null first and returns 0 in that
    /// case.
    /// </summary>
    internal unsafe static int ConvertBasePointBack(CMITC_FigBase* data, VDF_FigBase pData)
    {
        if(null == pData)
        {
            return 0;
        }
        CVDFPoint pMyPoint = ((VDF_FigPoint)pData).m_Point;
        if(null != pMyPoint)
        {
            // x, y and z are written only when the managed point exists. Otherwise the native
            // coordinates keep their old values, and 1 is still returned.
            data->m_ptBase.x = pMyPoint.Pos_X;
            data->m_ptBase.y = pMyPoint.Pos_Y;
            data->m_ptBase.z = pMyPoint.Pos_Z;
        }
        return 1;
    }
}
