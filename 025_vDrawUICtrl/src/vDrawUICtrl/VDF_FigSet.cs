/*
 * Keeps an ordered list of entities and copies them on the way in and out: AddEntity stores a
 * Clone of its argument and GetEntity hands back a Clone, so no caller ever holds the stored
 * object. Because each entity type overrides Clone, the copies keep their runtime type.
 */
using System.Collections.Generic;


namespace vDrawUICtrl
{
    /// <summary>
    /// 图形实体集合
    /// </summary>
    public class VDF_FigSet
    {
        private List<VDF_FigBase> m_arrEntity; //图元列表

        /// <summary>构造函数</summary>
        public VDF_FigSet()
        {
            Initial();
        }

        /// <summary>
        /// 拷贝构造函数
        /// </summary>
        /// <param name="data">被复制对象</param>
        public VDF_FigSet(VDF_FigSet data)
        {
            Initial();
            for (int i = data.GetEntitySize(), j = 0; j < i; j++)
            {
                // GetEntity already returns a clone, which is cloned again here; the set ends with
                // one independent copy of each entity, in the same order.
                m_arrEntity.Add(data.GetEntity(j).Clone());
            }
        }

        /// <summary>初始化</summary>
        public void Initial()
        {
            m_arrEntity = new List<VDF_FigBase>();
        }

        /// <summary>获取数量</summary>
        /// <returns>返回图元总数</returns>
        public int GetEntitySize()
        {
            return m_arrEntity.Count;
        }

        /// <summary>添加图元</summary>
        /// <param name="data">被添加对象（复制）</param>
        /// <returns>返回图元总数</returns>
        public int AddEntity(VDF_FigBase data)
        {
            m_arrEntity.Add(data.Clone());
            return m_arrEntity.Count;
        }

        /// <summary>获取图元</summary>
        /// <param name="nIndex">索引号</param>
        /// <returns>返回拷贝对象</returns>
        public VDF_FigBase GetEntity(int nIndex)
        {
            // Out-of-range indexes, including negatives, return null instead of throwing.
            if (nIndex < 0 || nIndex >= m_arrEntity.Count)
                return null;
            return m_arrEntity[nIndex].Clone();
        }
	}
}
