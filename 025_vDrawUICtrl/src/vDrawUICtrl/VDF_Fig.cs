/*
 * Defines two containers that wrap a VDF_FigSet of entities: VDF_FigGroup adds a name, a
 * description and a selectable flag, and VDF_FigBlock adds a name and a base point. Both default
 * constructors go through Initial, which gives empty names, a fresh empty set and, for blocks, a
 * base point at the origin. Both copy constructors rebuild every reference member, so a copy
 * shares no points or entities with its source.
 */
namespace vDrawUICtrl
{
    /// <summary>
    /// 图形组
    /// </summary>
    public class VDF_FigGroup
    {
        public string m_strName; //名称

        public bool m_SelectEnable;

        public string m_strDes;
        public VDF_FigSet m_Entitys; //图形

        /// <summary>构造函数</summary>
        public VDF_FigGroup()
        {
            Initial();
        }

        /// <summary>拷贝构造函数</summary>
        /// <param name="data">被复制对象</param>
        public VDF_FigGroup(VDF_FigGroup data)
        {
            m_strName = data.m_strName;
            m_SelectEnable = data.m_SelectEnable;
            m_strDes = data.m_strDes;
            // The VDF_FigSet copy constructor clones every entity, so edits to the copy's entities
            // leave the source group untouched.
            m_Entitys = new VDF_FigSet(data.m_Entitys);
        }

        /// <summary>初始化</summary>
        public void Initial()
        {
            m_strName = "";
            m_strDes = "";
            m_SelectEnable = true;
            m_Entitys = new VDF_FigSet();
        }
    }
    /// <summary>
    /// 图形的块
    /// </summary>
    public class VDF_FigBlock
    {
        public VDF_FigSet m_Entitys; //图形集
        public CVDFPoint m_InsertPt; //基点
        public string m_strName; //名称

        /// <summary>构造函数</summary>
        public VDF_FigBlock()
        {
            Initial();
        }

        /// <summary>拷贝构造函数
        /// </summary>
        /// <param name="src">被复制对象</param>
        public VDF_FigBlock(VDF_FigBlock src)
        {
            m_strName = src.m_strName;
            m_InsertPt = new CVDFPoint(src.m_InsertPt);
            m_Entitys = new VDF_FigSet(src.m_Entitys);
        }

        /// <summary>初始化</summary>
        public void Initial()
        {
            m_strName = "";
            m_InsertPt = new CVDFPoint();
            m_Entitys = new VDF_FigSet();
        }
	}
}
