/*
 * Wraps one drawing control for the rest of the program. The constructor wires the helper objects
 * so that each can reach the others through this instance, and Initial must run afterwards to
 * prepare three of them. The remaining methods are thin pass-throughs that either cast the
 * control's ActiveDocument to vdDocument or set a property directly on the control. Nothing is
 * cached between calls except the control reference and the helpers. Callers therefore see the
 * effect on whatever document is active when they call.
 */
using System;
using VdProControl;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdFigures;
using System.Windows.Forms;
using MiviTro.Serialize;
using MiviTro.Geometry;
using VDrawI5;
using MiviTro.Professional.Memory;

namespace vDrawUICtrl
{
    /// <summary>
    /// Facade over one MiviTro control. It owns the helper objects and forwards document, view,
    /// print and unit settings to the control's active document. Most members reach the document
    /// through ActiveDocument on every call, so they always act on whichever document is active at
    /// that moment.
    /// </summary>
    public class CVDFUtil
    {
        /// <summary>
        /// The one control every method goes through. It is assigned only in the constructor, and
        /// only SetViewSize(int, int) checks it for null, so a null control makes every other
        /// member throw.
        /// </summary>
        private VdProControl.VdProControl m_pVDCtrl;
        /// <summary>
        /// Shared helper objects, each created once in the constructor and handed out by the
        /// accessor methods below. They are never replaced, so every caller gets the same instance.
        /// </summary>
        private CViewEventHandle m_pEvent;
        /// <summary>
        /// The figure creator and the hatch manager are the only helpers built without a reference
        /// back to this object.
        /// </summary>
        private CFigdataCreater m_pFigCreater;
        private CVDFOperator m_pOperator;
        private CVDFSelector m_pSelect;
        private VDF_FigHatchMgr m_pHatchMgr;
        private CVDFStyleMgr m_pStyleMgr;
        private CVDFFigMgr m_pFigMgr;




        /// <summary>
        /// The helpers receive this instance before all fields are assigned. If a helper's
        /// constructor called an accessor such as FigMgr() or StyleMgr(), it would get null,
        /// because those fields are set later in this order.
        /// </summary>
        public CVDFUtil(VdProControl.VdProControl pVDCtrl)
        {
            this.m_pVDCtrl = pVDCtrl;
            this.m_pOperator = new CVDFOperator(this);
            m_pEvent = new CViewEventHandle(this);
            m_pSelect = new CVDFSelector(this);
            m_pFigCreater=new CFigdataCreater();
            m_pHatchMgr = new VDF_FigHatchMgr();
            m_pStyleMgr = new CVDFStyleMgr(this);
            m_pFigMgr = new CVDFFigMgr(this);
        }
       
       
        
        /// <summary>
        /// 初始化
        /// </summary>
        public void Initial()
        {
            // Runs after construction so each helper can rely on the others already existing. The
            // event handler, style manager, hatch manager and figure creator get no initialization
            // step here.
            m_pOperator.Initial();
            m_pSelect.Initial();
            m_pFigMgr.Initial();

        }
       
       
        
        /// <summary>
        /// 返回MiviTro控件指针
        /// </summary>
        /// <returns></returns>
        public VdProControl.VdProControl PVDFCtrl()
        {
            return this.m_pVDCtrl;
        }

        /// <summary>
        /// Operator 类对象指针
        /// </summary>
        /// <returns></returns>
        public CVDFOperator Operator()
        {
            return m_pOperator;
        }

        /// <summary>
        /// 事件处理对象
        /// </summary>
        /// <returns></returns>
        public CViewEventHandle EventHandle(){
            return m_pEvent;
        }
        public CVDFSelector Selector()
        {
            return m_pSelect;
        }
        public CFigdataCreater Creater()
        {
            return m_pFigCreater;
        }
        public VDF_FigHatchMgr HatchMgr()
        {
            return m_pHatchMgr;
        }
        public CVDFStyleMgr StyleMgr()
        {
            return m_pStyleMgr;
        }
        public CVDFFigMgr FigMgr()
        {
            return m_pFigMgr;
        }





        //<---------------------------文件操作------------------------------------->
        public bool IsVisible()
        {
            // Reads the visibility of the control's parent container rather than of the control
            // itself, so a control with no parent throws here. The same applies to SetVisible.
            return this.PVDFCtrl().Parent.Visible;
        }
        public void SetVisible(bool bVisible)
        {
            this.PVDFCtrl().Parent.Visible = bVisible;
        }
        /// <summary>
        /// 打开文件
        /// </summary>
        /// <param name="lpszFileName"></param>
        /// <param name="strOpenedFileName"></param>
        /// <returns></returns>
        public bool FileOpen(string lpszFileName, ref string strOpenedFileName)
        {
            // The file is opened through the document's wrapper object. If Open fails, the method
            // returns false and leaves strOpenedFileName untouched.
            MiviTro.Professional.vdObjects.vdDocument w2 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument)).WrapperObject;
            if (!(w2.Open(lpszFileName)))
            {
                return false;
            }
            // ActiveDocument is read again after the open, and the name handed back comes from the
            // document's FileName rather than echoing lpszFileName.
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            strOpenedFileName = w1.FileName;
            return true;
        }
        /// <summary>
        /// 打开压缩文件
        /// </summary>
        /// <param name="pMemory"></param>
        /// <param name="nSize"></param>
        public void FileOpenFromMemory(Byte[] pMemory, int nSize)
        {
            // The load result is not checked, and nSize is passed through as given, so the caller
            // must ensure it matches the buffer it sends.
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.CreateFromCompressMemory(pMemory, nSize);
        }
        /// <summary>
        /// 保存到压缩内存
        /// </summary>
        /// <param name="pMemory"></param>
        /// <param name="nSize"></param>
        /// <returns></returns>
        public bool SaveToMemory(out Byte[] pMemory, out int nSize)
        {
            // pMemory stays null unless the save succeeds.
            pMemory = null;
            Object w4 = null;
            vdDocument w3 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // nSize keeps whatever the save returned even when the method reports failure. For
            // example, a returned size of 0 gives false with nSize equal to 0.
            nSize = w3.SaveToCompressMemory(out w4);
            if (((w4 == null) || (nSize < 1)))
            {
                return false;
            }
            // The saved object is cast to a byte array, which throws if the document returned any
            // other type.
            pMemory = (byte[])w4;
            return true;
        }
        public String GetFileName()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.FileName;
        }
        /// <summary>
        /// 保存文件
        /// </summary>
        /// <returns></returns>
        public bool Save()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.Save();
        }
        /// <summary>
        /// 打印预览
        /// </summary>
        public void PrintPreview()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.Printer.Preview();
        }
        /// <summary>
        /// 打印不预览
        /// </summary>
        public void PrintNonPreview()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // The print area is set to the drawing extents and scaled to fit before printing, so
            // every non-preview print covers the whole drawing on one page regardless of earlier
            // printer settings.
            w1.Printer.PrintExtends();
            w1.Printer.PrintScaleToFit();
            w1.Printer.PrintOut();
        }
        /// <summary>
        /// 设置打印机名字
        /// </summary>
        /// <param name="PrinterName"></param>
        public void SetPrinterName(String PrinterName)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.Printer.PrinterName = PrinterName;
        }
        /// <summary>
        /// 设置打印分辨率
        /// </summary>
        public void SetPrinterResolution(int nResolution)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.Printer.Resolution = nResolution;
        }
        public int GetPrinterResolution()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.Printer.Resolution;
        }
        public void SetPrinterActivePaperHeight(int nHeight)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.Printer.ActivePaperHeight = nHeight;
        }
        public void SetPrinterActivePaperWidth(int nWidth)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.Printer.ActivePaperWidth = nWidth;
        }
        /// <summary>
        /// 设置显示平滑程度
        /// </summary>
        /// <param name="nResolution"></param>
        public void SetCurveReSolution(int nResolution)
        {
            // Set on the control, not on the document, so it survives switching the active
            // document.
            m_pVDCtrl.CurveResolution = nResolution;
        }
        /// <summary>
        /// 设置滚动条显示属性(MiviTro.Professional.Constants.VdConstScrollBar) ,Sbh_OFF=关闭滚动条
        /// </summary>
        /// <param name="ScrollbarSettings"></param>
        public void SetScrollBar(short ScrollbarSettings)
        {
            // The short value is passed through unchecked and is expected to be one of the scroll
            // bar constants.
            m_pVDCtrl.ScrollBar = ScrollbarSettings;
        }
        /// <summary>
        /// 设置视口大小
        /// </summary>
        /// <param name="nX"></param>
        /// <param name="nY"></param>
        public void SetViewSize(int nX, int nY)
        {
            // Sets the control's pixel size, unlike the double overload further down, which
            // changes the document's view size.
            if (m_pVDCtrl == null)
            {
                return;
            }
            // The size is applied only once the control sits inside a parent. Otherwise the call
            // does nothing and the values are not remembered.
            if (m_pVDCtrl.Parent != null)
            {
                m_pVDCtrl.Height = nY;
                m_pVDCtrl.Width = nX;
            }

        }
        /// <summary>
        /// 文件另存为
        /// </summary>
        /// <param name="strName"></param>
        /// <param name="nCadVer"></param>
        /// <returns></returns>
        public bool SaveAs(String strName, int nCadVer)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // nCadVer is cast straight to the file-version enum without a range check, so the
            // caller must pass a valid file-version value.
            return w1.SaveAs(strName, (VdConstFileVer)nCadVer);
        }
        /// <summary>
        /// 导出文件
        /// </summary>
        /// <param name="strFileName"></param>
        /// <param name="nCadVer"></param>
        /// <returns></returns>
        public bool Export(String strFileName, int nCadVer)
        {
            // Shows a modal save dialog. strFileName only seeds the suggested name, and the path
            // actually used is whatever the user confirms.
            SaveFileDialog w1 = new SaveFileDialog();
            w1.Title = "Export to DWG";
            w1.Filter = "DWG文件(*.dwg)|*.dwg";
            w1.FileName = strFileName;
            // Cancelling the dialog returns false without saving. An empty confirmed name also
            // returns false before SaveAs is reached.
            if ((w1.ShowDialog() == DialogResult.OK))
            {
                if ((w1.FileName.Length < 1))
                {
                    return false;
                }
                return this.SaveAs(w1.FileName, nCadVer);
            }
            return false;
        }
        /// <summary>
        /// 清除未使用的对象 
        /// MiviTro.Professional.Constants.VdConstClassNames
        /// </summary>
        /// <param name="classNmae"></param>
        public void Purge(String classNmae)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // The class name is forwarded unchanged, so which kinds of unused objects are removed
            // depends entirely on the value the caller passes.
            w1.Purge(classNmae);
        }
        /// <summary>
        /// 重画
        /// </summary>
        public void ReDraw()
        {
            // Repaints the control only. RegenAll below regenerates through the command object,
            // and Refresh goes through the control's own refresh.
            m_pVDCtrl.Redraw();
        }
        /// <summary>
        /// 重新生成
        /// </summary>
        public void RegenAll()
        {           
          ((vdCommand)m_pVDCtrl.CommandAction).RegenAll();
        }
        /// <summary>
        /// 取消正在进行的命令,并删除鼠标绘制中的所有图元
        /// </summary>
        public void Cancel()
        {
            ((vdCommand)m_pVDCtrl.CommandAction).Cancel();
        }
        /// <summary>
        /// 刷新开启影像重画标志
        /// </summary>
        public void Refresh()
        {
            m_pVDCtrl.Refresh();
        }
        /// <summary>
        /// 获取文件目录
        /// </summary>
        /// <returns></returns>
        public String GetSupportPath()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.SupportPath;
        }
        /// <summary>
        /// 设置文件目录
        /// </summary>
        /// <param name="strPath"></param>
        public void SetSupportPath(String strPath)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.SupportPath = strPath;
        }
        /// <summary>
        /// 设置CAD射线长
        /// </summary>
        /// <param name="nSize"></param>
        public void SetCrossSize(int nSize)
        {
            // The int is narrowed to short without a range check. For example, 70000 wraps to
            // 4464, and values above 32767 can become negative.
            this.m_pVDCtrl.CrossSize = (short)nSize;
        }
        /// <summary>
        /// 获取CAD射线长
        /// </summary>
        /// <returns></returns>
        public int CrossSize()
        {
            // Widens the control's short value back to int, so a value wrapped by SetCrossSize
            // comes back in its wrapped form.
            return this.m_pVDCtrl.CrossSize;
        }
        /// <summary>
        /// 设置AutoSnap大小
        /// </summary>
        /// <param name="nSize"></param>
        public void SetPickSize(int nSize)
        {
            // Narrowed to short in the same way as SetCrossSize, so out-of-range sizes wrap
            // instead of failing.
            this.m_pVDCtrl.PickSize = (short)nSize;
        }
        /// <summary>
        /// 获取AutoSnap大小
        /// </summary>
        /// <returns></returns>
        public int PickSize()
        {
            return this.m_pVDCtrl.PickSize;
        }
        /// <summary>
        /// 垃圾回收
        /// </summary>
        public void GarbageCollector()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Forwarded to the active document only, so other open documents are not affected.
            w1.GarbageCollector();
        }

        /// <summary>
        /// 设置UCS图标显示类型
        /// </summary>
        /// <param name="showType"></param>
        public void ShowWCSAxis(VdConstUCSIcon showType)
        {
            // Display setting on the control, not the document.
            this.m_pVDCtrl.ShowWCSAxis = showType;
        }
        /// <summary>
        /// 返回显示类型
        /// </summary>
        /// <returns></returns>
        public VdConstUCSIcon WcsAxisShowType()
        {
            return this.m_pVDCtrl.ShowWCSAxis;
        }
        /// <summary>
        /// 设置边框显示类型
        /// </summary>
        /// <param name="disPlay"></param>
        public void DisplayFrame(VdFrameDisplay disPlay)
        {
            this.m_pVDCtrl.DisplayFrames = disPlay;
        }
        /// <summary>
        /// 边框显示类型
        /// </summary>
        /// <returns></returns>
        public VdFrameDisplay DisplayFrameType()
        {
            return this.m_pVDCtrl.DisplayFrames;
        }
        /// <summary>
        /// 获取视口大小
        /// </summary>
        /// <returns></returns>
        public double[] ViewLimits()
        {
            // Four zeros are the fallback, returned when the document has no limits or they are
            // not a double array.
            double[] rect = new double[4];
            double[] ret=rect;
            dynamic vLimits = ((vdDocument)(this.m_pVDCtrl.ActiveDocument)).Limits;
            // Limits is read as dynamic so its runtime type can be tested. When it is a double
            // array, that array itself is returned after a second read, and its length is not
            // checked.
            if (vLimits!=null&&vLimits is double[])
            {
                ret=((vdDocument)(this.m_pVDCtrl.ActiveDocument)).Limits as double[];
            }

            return ret;
        }
        public void SetViewLimits(double[] limits)
        {
            // Rejects null or arrays shorter than four elements. Longer arrays are passed through
            // whole, extra elements included.
            if (limits==null|| limits.Length<4)
            {
                return ;
            }
            dynamic vLimits = ((vdDocument)(this.m_pVDCtrl.ActiveDocument)).Limits;
            // The new limits are written only when the document already holds limits as a double
            // array. For a document with no limits the call does nothing, and no error is raised.
            if (vLimits != null && vLimits is double[])
            {
                ((vdDocument)(this.m_pVDCtrl.ActiveDocument)).Limits = limits;
            }
        }
        public void ShowStatusBar(bool bShow)
        {
            // The status bar flags from here on are all properties of the control, so they are
            // shared by every document shown in it.
            m_pVDCtrl.StatusBar = bShow;
        }
        public bool IsShowStatusBar(){
            return m_pVDCtrl.StatusBar;
        }
        /// <summary>
        /// 显示栅格状态
        /// </summary>
        /// <param name="bShow"></param>
        public void ShowStatusBarGridOpt(bool bShow)
        {
            m_pVDCtrl.StatusBarOptionGrid = bShow;
        }
        public bool IsShowStatusBarGridOpt()
        {
            return m_pVDCtrl.StatusBarOptionGrid;
        }
        public void ShowStatusBarOrthoOpt(bool bShow)
        {
            m_pVDCtrl.StatusBarOptionOrtho = bShow;
        }
        /// <summary>
        /// 显示正交状态
        /// </summary>
        /// <returns></returns>
        public bool IsShowStatusBarOrthoOpt()
        {
            return m_pVDCtrl.StatusBarOptionOrtho;
        }
        public void ShowStatusBarOsnapOpt(bool bShow)
        {
            m_pVDCtrl.StatusBarOptionOsnap = bShow;
        }
        /// <summary>
        /// 显示端点吸附状态
        /// </summary>
        /// <returns></returns>
        public bool IsShowStatusBarOsnapOpt()
        {
            return m_pVDCtrl.StatusBarOptionOsnap;
        }
        public void ShowStatusBarSnapOpt(bool bShow)
        {
            m_pVDCtrl.StatusBarOptionSnap = bShow;
        }
        /// <summary>
        /// 显示栅格吸附状态
        /// </summary>
        /// <returns></returns>
        public bool IsShowStatusBarSnapOpt()
        {
            return m_pVDCtrl.StatusBarOptionSnap;
        }
        public void ShowStatusBarPaperOpt(Boolean bShow)
        {
            m_pVDCtrl.StatusBarPaper = bShow;
        }
        public bool IsShowStatusBarPaperOpt()
        {
            return m_pVDCtrl.StatusBarPaper;
        }
        /// <summary>
        /// 设置视口显示窗口大小
        /// </summary>
        /// <param name="dSize"></param>
        public void SetViewSize(double dSize)
        {
            // Changes the document's view size, the visible drawing extent, rather than the
            // control's pixel size set by the int overload.
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.ViewSize = dSize;
        }
        /// <summary>
        /// 设置三维观察模体模式
        /// </summary>
        /// <param name="mode"></param>
        public void SetView3DMode(MiviTro.Professional.Constants.VdConstDrawMode mode)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Converts between the two draw-mode enum types by their underlying numeric value.
            // GetView3DMode does the reverse conversion, so the names in both enums must share
            // numbers.
            w1.View3DMode = (VdConstDrawMode)mode;
        }
        /// <summary>
        /// 获取三维观察模体模式
        /// </summary>
        public MiviTro.Professional.Constants.VdConstDrawMode GetView3DMode()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return (MiviTro.Professional.Constants.VdConstDrawMode)w1.View3DMode;
        }
        /// <summary>
        /// 获取当前视口显示窗口大小
        /// </summary>
        public double GetViewSize()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.ViewSize;
        }
        /// <summary>
        /// 设置栅格间距
        /// </summary>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        public void SetSnapSpace(double dx, double dy)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Snap spacing takes separate horizontal and vertical distances. GetSnapSpace returns
            // them through its two ref parameters.
            w1.SetSnapSpace(dx, dy);
        }
        /// <summary>
        /// 获取栅格间距
        /// </summary>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        public void GetSnapSpace(ref double dx, ref double dy)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // dx and dy are overwritten by the document. Their incoming values are ignored unless
            // the library reads them.
            w1.GetSnapSpace(ref dx, ref dy);
        }
        /// <summary>
        /// 设置网格间距
        /// </summary>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        public void SetGridSpace(double dx, double dy)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Grid spacing is stored separately from snap spacing, so changing one leaves the
            // other as it was.
            w1.SetGridSpace(dx, dy);
        }
        /// <summary>
        /// 获取网格间距
        /// </summary>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        public void GetGridSpace(ref double dx, ref double dy)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            w1.GetGridSpace(ref dx, ref dy);
        }
        public void SetLineWeightDisplay(Boolean  bShow)
        {
            vdDocument doc=(vdDocument)PVDFCtrl().ActiveDocument ;
            // true maps to LWDispON and false to LWDispOFF. No other display state can be set
            // through this method.
            doc.LineWeightDisplay = bShow? VdConstLWDisplay.LWDispON: VdConstLWDisplay.LWDispOFF;
        }
        /// <summary>
        /// 设置定时器
        /// </summary>
        /// <param name="nTimeID"></param>
        /// <param name="ndata"></param>
        public void SetTime(int nTimeID, int ndata)
        {
             // Timer ids and intervals are passed to the control unchanged. KillTime stops a timer
             // by the same id.
             m_pVDCtrl.SetTimer(nTimeID, ndata);
        }
        public void  KillTime(int nTimeID)
        {
           m_pVDCtrl.KillTimer(nTimeID);
        }
        /// <summary>
        /// 设置背景色
        /// </summary>
        /// <param name="nColor"></param>
        public void SetBackColor(int nColor)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // The background colour lives on the Model layout, so it applies to model space only.
            // It is passed as a packed RGB integer.
            w1.Model.BkColorEx.RGB = nColor;
        }
        public int GetBackColor()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.Model.BkColorEx.RGB;
        }



        /// <summary>
        /// 设置线性单位格式
        /// </summary>
        /// <param name="unit"></param>
        public void SetLunits(MiviTro.Professional.Constants.VdConstLunits unit)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Unit settings are cast between the public constants enum and the control's enum by
            // numeric value, in both directions, as with the draw mode.
            w1.Lunits = (VdConstLunits)unit;
        }
        /// <summary>
        /// 获取线性单位
        /// </summary>
        /// <returns></returns>
        public MiviTro.Professional.Constants.VdConstLunits GetLunits()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return (MiviTro.Professional.Constants.VdConstLunits)w1.Lunits;
        }
        /// <summary>
        /// 设置线性精度
        /// </summary>
        /// <param name="prec"></param>
        public void SetLuprec(short prec)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Precision is forwarded as given without a range check. The getter returns the
            // document's current value.
            w1.Luprec = prec;
        }
        /// <summary>
        /// 获取线性精度
        /// </summary>
        /// <returns></returns>
        public short GetLuprec()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.Luprec;
        }
        /// <summary>
        /// 设置角度单位
        /// </summary>
        /// <param name="unit"></param>
        public void SetAunits(MiviTro.Professional.Constants.VdConstAunits unit)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Angular units follow the same enum-to-enum cast as the linear units above, in both
            // directions.
            w1.Aunits = (VdConstAunits)unit;
        }
        /// <summary>
        /// 获取角度单位
        /// </summary>
        /// <returns></returns>
        public MiviTro.Professional.Constants.VdConstAunits GetAunits()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return (MiviTro.Professional.Constants.VdConstAunits)w1.Aunits;
        }
        /// <summary>
        /// 设置角度精度
        /// </summary>
        /// <param name="prec"></param>
        public void SetAuprec(short prec)
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            // Angular precision is stored on the document unchanged, so any value the caller
            // passes is kept even if it is negative.
            w1.Auprec = prec;
        }
        /// <summary>
        /// 获取角度精度
        /// </summary>
        /// <returns></returns>
        public short GetAuprec()
        {
            vdDocument w1 = ((vdDocument)(this.m_pVDCtrl.ActiveDocument));
            return w1.Auprec;
        }

        





    }


}///end namespace
