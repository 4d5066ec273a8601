/*
 * A WinForms user control hosts a VdProControl drawing surface and a CVDFUtil helper built around
 * it, and passes the surface's mouse, key, timer, coordinate and progress events to a host window
 * set through SetHWnd. Each mouse and key handler copies the event data into the operator's shared
 * MouseInfo, sends a message to the host, and treats a reply of 1 as "consumed", resetting
 * MouseInfo and stopping there. Otherwise mouse-down goes on to the event handler, and Escape
 * cancels a running loop or clears the selection. Each of these handlers ends by resetting
 * MouseInfo, so the next event starts from a cleared state.
 */
using System;
using System.Windows.Forms;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.Actions;
using MiviTro.Serialize;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.Constants;
using MiviTro.Geometry;
using System.Windows;
using MiviTro.Professional.CustomObjects;
using MiviTro.Professional.Tools;
using MiviTro.Render;


namespace vDrawUICtrl
{
    /// <summary>
    /// 控制程序
    /// </summary>
    public partial class VDFUICtrl : UserControl
    {
        /// <summary>
        /// Handle of the host window that receives relayed events; while it is zero,
        /// SendMessageToMainWnd sends nothing and returns 0.
        /// </summary>
        private IntPtr m_nHwnd;
        /// <summary>
        /// Created once in the constructor; every handler reaches the operator, selector, event
        /// handler and style manager through it.
        /// </summary>
        private CVDFUtil m_pUtil;
        private System.ComponentModel.IContainer components;
        private VdProControl.VdProControl vdProControl1;

        /// <summary>
        /// 初始化
        /// </summary>
        public VDFUICtrl()
        {
            InitializeComponent();
            // Must come after InitializeComponent, because vdProControl1 is created there and
            // passed in here.
            m_pUtil = new CVDFUtil(vdProControl1);
            // The drawing control exists now, so every manager can be set up.
            m_pUtil.Initial();
            // Starting from a zero handle means events are handled locally until SetHWnd supplies
            // a host.
            m_nHwnd = IntPtr.Zero;
        }
        /// <summary>
        /// 保存控制程序句柄
        /// </summary>
        /// <param name="nhWnd"></param>
        public void SetHWnd(IntPtr nhWnd)
        {
            // From now on each relayed event goes to this window first; passing IntPtr.Zero turns
            // relaying off again.
            m_nHwnd = nhWnd;
        }

        /// <summary>
        /// 获取图形操作类
        /// </summary>
        /// <returns></returns>
        public CVDFUtil FigUtil()
        {
            return m_pUtil;
        }

        /// <summary>
        /// 鼠标点击
        /// </summary>
        /// <param name="Button"></param>
        /// <param name="Shift"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        private void vdProControl1_MouseDown(short Button, short Shift, double x, double y)
        {
            // Filled before sending, because both the flag sent to the host and the data given to
            // DoMouseEvent are read from MouseInfo.
            SetMouseInfo(Button, Shift, x, y);

            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_MOUSE_DOWN,
                                      m_pUtil.Operator().MouseInfo.PButtonFlag); ;

            // A reply of 1 means the host handled the press, so the drawing event handler is
            // skipped.
            if (nReturn == 1)
            {
                m_pUtil.Operator().MouseInfo.Initial();
                return;
            }

            // Mouse-down is the only event here passed on to the event handler; move, up and
            // double-click only notify the host.
            m_pUtil.EventHandle().DoMouseEvent(m_pUtil.Operator().MouseInfo);

            m_pUtil.Operator().MouseInfo.Initial();
        }
        /// <summary>
        /// 鼠标移动
        /// </summary>
        /// <param name="Button"></param>
        /// <param name="Shift"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        private void vdProControl1_MouseMove(short Button, short Shift, double x, double y)
        {
            SetMouseInfo(Button, Shift, x, y);

            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_MOUSE_MOVE,
                                      m_pUtil.Operator().MouseInfo.PButtonFlag); ;

            if (nReturn == 1)
            {
                m_pUtil.Operator().MouseInfo.Initial();
                return;
            }

            m_pUtil.Operator().MouseInfo.Initial();
        }
        /// <summary>
        /// 键盘按键
        /// </summary>
        /// <param name="KeyCode"></param>
        /// <param name="Shift"></param>
        private void vdProControl1_KeyDown(ref short KeyCode, short Shift)
        {
            // The key code travels in the button slot with a zero position, so the host receives
            // the key code as the flag.
            SetMouseInfo(KeyCode, Shift, 0, 0);

            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_KEY_DOWN,
                                      m_pUtil.Operator().MouseInfo.PButtonFlag); ;

            if (nReturn == 1)
            {
                m_pUtil.Operator().MouseInfo.Initial();
                return;
            }
            // Escape with an active loop count, for example 2, calls Cancel and leaves the
            // selection alone; with zero loops it frees all selections instead.
            if (KeyCode == (short)Keys.Escape)
            {
                if (m_pUtil.Operator().GetLoops() > 0)
                {
                    m_pUtil.Cancel();
                }
                else
                {
                    m_pUtil.Selector().FreeAllSelect(true);
                }
            }
            m_pUtil.Operator().MouseInfo.Initial();
        }
        /// <summary>
        /// 鼠标双击
        /// </summary>
        private void vdProControl1_DblClick()
        {
            // MouseInfo is not refilled here, so the flag sent is whatever the previous handler's
            // reset left in it.
            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_MOUSE_DBCLICK,
                                      m_pUtil.Operator().MouseInfo.PButtonFlag); ;

            if (nReturn == 1)
            {
                m_pUtil.Operator().MouseInfo.Initial();
                return;
            }

            m_pUtil.Operator().MouseInfo.Initial();
        }
        /// <summary>
        /// 向消息发送窗口
        /// </summary>
        /// <param name="nflag"></param>
        private int SendMessageToMainWnd(VDFMessageType nMessage, int nflag)
        {
            // Returning 0 makes callers treat the event as not consumed and writes 0 into Cancel
            // for the timer and progress events.
            if (m_nHwnd == IntPtr.Zero)
            {
                return 0;
            }

            int nType = (int)nMessage;

            // The message type goes in wParam and the flag in lParam; the host's return value is
            // passed straight back.
            int nReturn = VDFMessageMgr.SendMessage(m_nHwnd, 16688,
                                (IntPtr)nType, (IntPtr)nflag);

            return nReturn;
        }
        /// <summary>
        /// 设置鼠标按键信息
        /// </summary>
        /// <param name="Button"></param>
        /// <param name="Shift"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        private void SetMouseInfo(short Button, short Shift, double x, double y)
        {
            m_pUtil.Operator().MouseInfo.PButtonFlag = Button;
            m_pUtil.Operator().MouseInfo.PShiftFlag = Shift;
            m_pUtil.Operator().MouseInfo.PPos.Pos_X = x;
            m_pUtil.Operator().MouseInfo.PPos.Pos_Y = y;
            // The surface events give only x and y, so Z is cleared to avoid keeping an older
            // value.
            m_pUtil.Operator().MouseInfo.PPos.Pos_Z = 0;
        }



        /// <summary>
        /// 测试代码:获取图层"0"的ID
        /// </summary>
        public int AddLine_TestCode()
        {
            // Only looks up the ID of the layer named "0" through the style manager; nothing is
            // added to the drawing.
            int LayerId = m_pUtil.StyleMgr().GetLayerIDByName("0"); ;
           



            return LayerId;
        }
        /// <summary>
        /// 定时器消息
        /// </summary>
        /// <param name="timerid"></param>
        /// <param name="Cancel"></param>
        private void vdProControl1_Timer(int timerid, ref short Cancel)
        {
            // The host's reply is narrowed to short and returned through Cancel, so the host sets
            // its value.
            Cancel = (short)SendMessageToMainWnd(VDFMessageType.VDF_TIME, timerid);
        }

        private void vdProControl1_MouseUp(short Button, short Shift, double x, double y)
        {
            SetMouseInfo(Button, Shift, x, y);

            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_MOUSE_UP,
                                      m_pUtil.Operator().MouseInfo.PButtonFlag); ;

            if (nReturn == 1)
            {
                m_pUtil.Operator().MouseInfo.Initial();
                return;
            }

            m_pUtil.Operator().MouseInfo.Initial();
        }

        private void vdProControl1_ChangeCoord(short stype, double x, double y, double z, ref string NewString)
        {
            // Only the type is sent; the coordinates and NewString are left unchanged and the
            // reply is not used.
            int nReturn = SendMessageToMainWnd(VDFMessageType.VDF_COORCHANGE,
                               stype); ;
        }

        private void vdProControl1_ProgressBarPercent(short percent, ref short Cancel)
        {
            // Same pattern as the timer, with the percentage sent as the flag and the reply
            // returned through Cancel.
            Cancel = (short)SendMessageToMainWnd(VDFMessageType.VDF_PROBARPERC, percent);
        }

        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit dispose and only if one was
            // created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
