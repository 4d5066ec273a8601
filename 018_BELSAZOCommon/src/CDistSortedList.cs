/*
 * Keeps integer keys ordered by the absolute value of a distance in a CIndexNode tree, so keys
 * within a distance band, or all keys in ascending distance, can be read back. Every insert and
 * delete counts toward a rebalance, in which RevalenceTree rebuilds the tree balanced from its
 * sorted contents. m_NodeNum must equal the tree's node count, since the rebuild takes its median
 * from it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace BELSAZO.Common
{
    class CDistSortedList
    {
        private CIndexNode m_Tree;
        private int m_NodeNum;

        private int m_nOpCount;
        /// <summary>
        /// Operation threshold, 1000 after ResetList; a rebuild also needs at least half of it in
        /// nodes (500) and a tenth of it in depth (100).
        /// </summary>
        private int m_nValenceTimeCount;

        public CDistSortedList()
        {
            ResetList();
        }
        ~CDistSortedList()
        {
            ResetList();
        }

        public void ResetList()
        {
            m_Tree = null;
            m_NodeNum = 0;
            m_nOpCount = 0;
            m_nValenceTimeCount = 1000;
        }
        
        public void Insert(int key, double distance)
        {
            // Keeping stored values non-negative lets the Delete methods read -1.0 as not found.
            if (distance < 0.0) distance = -distance;

            if (m_Tree != null)
                m_Tree.Insert(key, distance);
            else
                m_Tree = new CIndexNode(key, distance);

            m_NodeNum++;

            m_nOpCount++;
            if (m_nOpCount > m_nValenceTimeCount)
                RevalenceTree();
        }

        public void RevalenceTree()
        {
            m_nOpCount = 0; 
            int nMaxDepth = 0;

            if (m_Tree == null)
                return;

            if (m_NodeNum < m_nValenceTimeCount / 2)
                return;

            int nFirstDepth = 1;
            m_Tree.FastFindMaxDepth(m_Tree, nFirstDepth, ref nMaxDepth);

            if (nMaxDepth < m_nValenceTimeCount / 10)
                return;

            List<int> aKey = new List<int>();
            List<double> aVal = new List<double>();
            
            aKey.Capacity = m_NodeNum;
            aVal.Capacity = m_NodeNum;

            int nCount = 0;
            // Entries come out in ascending distance; the median becomes the root and each half is
            // inserted median-first, e.g. 7 entries give root index 3, then 1, 0, 2 and 5, 4, 6.
            m_Tree.FastPreOrder(ref nCount, m_Tree, ref aKey, ref aVal);
    
            m_Tree = null;

            int nSize = m_NodeNum;
            int nMedium = nSize / 2;

            m_Tree = new CIndexNode(aKey[nMedium], aVal[nMedium]);

            m_Tree.FastInsertSortedList(ref aKey, ref aVal, 0, nMedium - 1);
            m_Tree.FastInsertSortedList(ref aKey, ref aVal, nMedium + 1, nSize - 1);
        }

        public double Delete(int key)
        {
            double value = -1.0;
            if (m_Tree == null) 
                return value;

            value = m_Tree.Delete(key);
            if (value >= 0.0f) 
                m_NodeNum--;

            // CIndexNode.Delete cannot unlink a root that has no children, so the last node is
            // dropped here.
            if (m_NodeNum == 0) 
                m_Tree = null;

            m_nOpCount++;
            if (m_nOpCount > m_nValenceTimeCount)
                RevalenceTree();

            return value;
        }

        public double Delete(int key, double distance)
        {
            double value = -1.0;
            if (m_Tree == null) 
                return value;

            value = m_Tree.Delete(key, distance);
            if (value >= 0.0f) 
                m_NodeNum--;
            else
            {
                // If no node with this key lies near the distance, the whole tree is searched by
                // key alone.
                value = m_Tree.Delete(key);
                if (value >= 0.0f) 
                    m_NodeNum--;
            }

            if (m_NodeNum == 0) 
                m_Tree = null;

            m_nOpCount++;
            if (m_nOpCount > m_nValenceTimeCount)
                RevalenceTree();

            return value;
        }

        public void FindSameDistNodeList(double distance, double tolerance, ref List<int> node_list, ref List<double> dist_list)
        {
            if(m_Tree == null)
                return;

            double dLowerBound = 0.0, dUpperBound = 0.0;
            CIndexNode pNode = null;

            if (distance < 0.0) distance = -distance;
            // For example distance -5 with tolerance -0.5 gives the band 4.5 to 5.5; matches are
            // appended to the caller's lists without clearing them.
            dLowerBound = distance - Math.Abs(tolerance);
            dUpperBound = distance + Math.Abs(tolerance);


            pNode = m_Tree;
            m_Tree.SearchValueRange(pNode, dLowerBound, dUpperBound, ref node_list, ref dist_list);
        }

        public void GetAllNodeList(ref List<int> node_list, ref List<double> dist_list)
        {

            if (m_Tree != null)
            {
                CIndexNode pNode = m_Tree;
                m_Tree.PreOrder(pNode, ref node_list, ref dist_list);
            }
        }
    }
}
