using System;
using System.Linq;

namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Class to record master link of an element (MR)
    /// </summary>
    public class ElementLink : StdObject, IComparable
    {
        /// <summary>
        /// This tolerance is not used by any member shown here.
        /// </summary>
        private const double m_dPrecision = 0.0001;
        private long m_lNode1;
        private long m_lNode2;

        /// <summary>
        /// Constructor
        /// </summary>
        public ElementLink()
        {
            // Node 0 means the element is not connected yet.
            m_lNode1 = 0;
            m_lNode2 = 0;
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="oElement">Element to copy from</param>
        public ElementLink(ElementLink oElement)
        {
            m_lID = oElement.m_lID;
            m_lNode1 = oElement.m_lNode1;
            m_lNode2 = oElement.m_lNode2;
        }

        /// <summary>
        /// Overloaded constructor
        /// </summary>
        /// <param name="lElementNum">Element number</param>
        /// <param name="lNode1">Node at element start</param>
        /// <param name="lNode2">Node at element end</param>
        public ElementLink(long lElementNum, long lNode1, long lNode2)
        {
            m_lID = lElementNum;
            m_lNode1 = lNode1;
            m_lNode2 = lNode2;
        }

        /// <summary>
        /// Function to sort list
        /// </summary>
        /// <param name="oObj">Item needed to sort</param>
        /// <returns>-1, 0, 1 comparing</returns>
        public int CompareTo(Object oObj)
        {
            // Orders links by start node, then by end node. An object that is not an ElementLink
            // compares as equal and gives 0.
            int nRet = 0;
            ElementLink oSort = (oObj as ElementLink);
            if (oSort != null)
            {
                if (m_lNode1 > oSort.m_lNode1)
                {
                    nRet = 1;
                }
                else if (m_lNode1 < oSort.m_lNode1)
                {
                    nRet = -1;
                }

                if (nRet != 0)
                {
                    return nRet;
                }

                if (m_lNode2 > oSort.m_lNode2)
                {
                    return 1;
                }
                else if (m_lNode2 < oSort.m_lNode2)
                {
                    nRet = -1;
                }
            }
            return nRet;
        }

        /// <summary>
        /// Start node
        /// </summary>
        public long Node1
        {
            get { return m_lNode1; }
            set { m_lNode1 = value; }
        }

        /// <summary>
        /// End node
        /// </summary>
        public long Node2
        {
            get { return m_lNode2; }
            set { m_lNode2 = value; }
        }
    }

}
