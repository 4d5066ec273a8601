/*
 * Lazily creates one shared instance that holds two independent unit converters, one for geometry
 * and one for loads, each starting in m and kN.
 */
namespace norbevia.convert
{
    /// <summary>
    /// 单位管理类
    /// </summary>
    public class IUnitMgr
    {

        public static IUnitMgr Instance()
        {
            // The instance is created on the first call and reused after that; the private
            // constructor makes this method the only way to obtain one.
            if (_IUnitmgr == null)
            {
                _IUnitmgr = new IUnitMgr();
            }
            return _IUnitmgr;
        }

        /// <summary>
        /// 几何单位转换，能进行相互转换的单位有:(长度：定义单位：m|cm|mm|ft|in，默认单位:m;力定义单位：n|kN|kgf|tonf|lbf|kips，默认单位:kN)
        /// </summary>
        public CUnitConvert GeomUnitMgr
        {
            get
            {
                return m_Geom_Unit;
            }
        }

        /// <summary>
        /// 荷载单位转换，能进行相互转换的单位有:(长度：定义单位：m|cm|mm|ft|in，默认单位:m;力定义单位：n|kN|kgf|tonf|lbf|kips，默认单位:kN)
        /// </summary>        
        public CUnitConvert LoadUnitMgr
        {
            get
            {
                return m_Load_Unit;
            }
        }
        private IUnitMgr()
        {
            // Each converter keeps its own units, so changing the load units leaves geometry
            // conversions unchanged.
            m_Geom_Unit = new CUnitConvert();
            m_Load_Unit = new CUnitConvert();
        }
        /// <summary>
        /// 几何单位UI对话框功能类
        /// </summary>
        private CUnitConvert m_Geom_Unit;

        /// <summary>
        /// 荷载单位UI对话框功能类
        /// </summary>
        private CUnitConvert m_Load_Unit;

        private static IUnitMgr _IUnitmgr;
    }
}
