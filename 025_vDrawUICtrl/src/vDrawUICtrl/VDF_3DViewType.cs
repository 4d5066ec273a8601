using MiviTro.Professional.vdObjects;

namespace vDrawUICtrl
{
    /// <summary>
    /// 3DView View视口定义的定义类
    /// </summary>
    public class VDF_3DViewType
    {
        // 主视图

        /// <summary>俯视图</summary>
        public const string View3D_VTOP = "VTOP"; //俯

        /// <summary>仰视图</summary>
        public const string View3D_VBOTTOM = "VBOTTOM"; //仰

        /// <summary>左视图</summary>
        public const string View3D_VLEFT = "VLEFT"; //左

        /// <summary>右视图</summary>
        public const string View3D_VRIGHT = "VRIGHT"; //右

        /// <summary>主视图</summary>
        public const string View3D_VFRONT = "VFRONT"; //主

        /// <summary>后视图</summary>
        public const string View3D_VBACK = "VBACK"; //后

        /// <summary>西南角等测视图</summary>
        public const string View3D_VISW = "VISW"; //西南等测

        /// <summary>东南角等测视图</summary>
        public const string View3D_VISE = "VISE"; //东南等测

        /// <summary>东北角等测视图</summary>
        public const string View3D_VINE = "VINE"; //东北等测

        /// <summary>西北角等测视图</summary>
        public const string View3D_VINW = "VINW"; //西北等测

        /// <summary>浏览当前视点的</summary>
        public const string View3D_RENDER = "RENDER"; //视图渲染

        /// <summary>移动观察，用交互式方式设置新的相机方向，然后再改变位置</summary>
        public const string View3D_VROT = "VROT"; //回旋

        /// <summary>基于当前相机方向和视口大小定义一个二维视图</summary>
        public const string View3D_SHADE = "SHADE"; //目标实体的快、光线追踪 

        /// <summary>开启光线追踪，追踪对象</summary>
        public const string View3D_SHADEON = "SHADEON"; // 开启光线追踪，追踪对象

        /// <summary>关闭光线追踪</summary>
        public const string View3D_HIDE = "HIDE"; //结束实体渲染的实时预览 

        /// <summary>关闭光线追踪，取消追踪</summary>
        public const string View3D_WIRE = "WIRE"; //针对物理和渲染实体的线框预览

        /// <summary>设置相机方向与世界坐标系平面一致</summary>
        public const string View3D_VWORLD = "VWORLD"; //设置摄像方向与世界坐标系平面一致

        /// <summary>相机角度</summary>
        public const string View3D_VPOINTANGLE = "VPOINTANGLE"; //设置相机触及角度
	}
}
