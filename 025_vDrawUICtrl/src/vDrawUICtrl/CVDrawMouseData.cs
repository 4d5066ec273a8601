/*
 * Holds one mouse event's state for the default view handler: the button pressed, the modifier key
 * held and the position as a point object. The constructor and Initial both zero the flags and
 * leave PPos pointing at a point. Handlers can therefore read PPos coordinates without a null
 * check, as long as no caller assigns null through the public setter.
 */
using System.Windows.Forms;
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.VectorObjects;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.ActionUtilities;
using MiviTro.Professional.ActionUtilities.ManagementUtilities;
using MiviTro.Professional.Dialogs;
using MiviTro.Professional.Utilities;
using MiviTro.Serialize;
using MiviTro.FileIO;
using MiviTro.Professional.Constants;
using MiviTro.Professional.Control;
using MiviTro.Geometry.gHatch;
using MiviTro.Generics;
using MiviTro.Professional.vdBuilders;
using MiviTro.Professional.ModelReferenceCheckers;
using MiviTro.Professional.vdBlockControlEditor;
using MiviTro.Render;

namespace vDrawUICtrl
{
    /// <summary>
    /// 屏幕鼠标信息类
    /// </summary>
    public class CVDrawMouseData
    {
        /// <summary>
        /// 构造函数。
        /// 初始化基础数据类型变量。
        /// 并去创建一个坐标点类。
        /// 只要类被new出来就绝不能为null.
        /// </summary>
        public CVDrawMouseData()
        {
            PButtonFlag = 0;
            PShiftFlag = 0;
            PPos = new CVDFPoint();
        }

        /// <summary>
        /// 将基础类型变量归0
        /// 并调用坐标点的初始化方法将其成员变量的值归0
        /// </summary>
        public void Initial()
        {
            PButtonFlag = 0;
            PShiftFlag = 0;
            // Resets the existing point in place rather than replacing it, so any reference a
            // caller already holds to PPos sees the reset.
            PPos.Initial();
        }

        /// <summary>
        /// 按键标志
        /// 1:鼠标左键
        /// 2：鼠标右键
        /// </summary>
        public int PButtonFlag
        {
            get;
            set;
        }
        /// <summary>
        /// 鼠标坐标点
        /// </summary>
        public CVDFPoint PPos
        {
            get;
            set;
        }
        /// <summary>
        /// 同时按下的辅助键
        /// 0：无
        /// 1﹕Shift键
        /// 2：Ctrl键
        /// </summary>
        public int PShiftFlag
        {
            get;
            set;
        }
    }

}
