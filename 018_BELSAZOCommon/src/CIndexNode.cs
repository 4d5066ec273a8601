/*
 * Implements a binary search tree node ordered by a double value, each node carrying an int key,
 * with the tree operations CDistSortedList calls on its root. Smaller values go left and larger
 * ones right, while an equal value is spliced in directly as the right child of its match, so
 * duplicates sit on right links. Deletion copies a child's contents upward instead of unlinking
 * the node it removes, so the root object stays valid for its owner, except that a childless root
 * cannot remove itself. The traversals visit left, node, right and so yield entries in ascending
 * value order.
 */
using System;
using System.Collections.Generic;

namespace BELSAZO.Common
{
    class CIndexNode
    {
        /// <summary>
        /// Payload key returned by searches; it does not affect tree order.
        /// </summary>
        private int m_nKey;
        /// <summary>
        /// Ordering value the tree is sorted on.
        /// </summary>
        private double m_dVal;

        CIndexNode l_child;
        CIndexNode r_child;

        public CIndexNode()
        {
            m_dVal = 0;
            m_nKey = 0;
            l_child = null;
            r_child = null;
        }

        ~CIndexNode()
        {
            m_dVal = 0;
            m_nKey = 0;
            l_child = null;
            r_child = null;
        }

        public CIndexNode(int key, double val)
        {
            m_nKey = key;
            m_dVal = val;
            l_child = null;
            r_child = null;
        }

        /// <summary>
        /// Walks down iteratively from this node. An equal value becomes the new right child of the
        /// matching node and inherits its old right subtree, e.g. inserting 5 under a node 5 whose
        /// right child is 8 gives 5, 5, 8 along right links.
        /// </summary>
        public void Insert(int key, double value)
        {
            CIndexNode pThisNode = this;

            while (pThisNode != null)
            {
                if (value < pThisNode.m_dVal)
                {
                    if (pThisNode.l_child != null)
                        pThisNode = pThisNode.l_child;
                    else
                    {
                        pThisNode.l_child = new CIndexNode(key, value);
                        return;
                    }
                }
                else if (value > pThisNode.m_dVal)
                {
                    if (pThisNode.r_child != null)
                        pThisNode = pThisNode.r_child;
                    else
                    {
                        pThisNode.r_child = new CIndexNode(key, value);
                        return;
                    }
                }
                else
                {
                    CIndexNode pDupNode = new CIndexNode(key, value);
                    pDupNode.r_child = pThisNode.r_child;
                    pThisNode.r_child = pDupNode;
                    return;
                }
            }

        }

        /// <summary>
        /// Finds the key anywhere in the tree, then removes that node by overwriting it with a
        /// child's contents. Returns the removed value, or -1.0 when the key is absent.
        /// </summary>
        public double Delete(int key)
        {
            double value = -1.0f;
            CIndexNode pThisNode = this;
            CIndexNode pRightChild = null;
            CIndexNode pParentOfThis = null;

            CIndexNode pParentOfPSubChild = null;

            // SearchKey leaves pParentOfThis null when this node itself holds the key.
            SearchKey(ref pParentOfThis, ref pThisNode, key);

            if (pThisNode != null)
            {
                value = pThisNode.m_dVal;

                if (pThisNode.r_child != null)
                {


                    if (pThisNode.l_child != null)
                    {
                        // With both children, the smallest node in the right child's left subtree
                        // is sought; the whole left subtree is smaller than it, so that subtree
                        // can hang there without breaking order.
                        pParentOfPSubChild = pThisNode.r_child;
                        pRightChild = pThisNode.r_child.l_child;

                        FindSmallestSubChild(ref pParentOfPSubChild, ref pRightChild);

                        // The right child has a left subtree: its leftmost node adopts this node's
                        // left subtree, then this node takes over the right child's key, value and
                        // both links.
                        if (pRightChild != null)
                        {
                            pRightChild.l_child = pThisNode.l_child;
                            CIndexNode pTempNode = pThisNode.r_child;
                            pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                            pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                            pThisNode.l_child = pThisNode.r_child.l_child;
                            pThisNode.r_child = pThisNode.r_child.r_child;
                            pTempNode.l_child = null;
                            pTempNode.r_child = null;
                            pTempNode = null;
                        }
                        else
                        {
                            // The right child has no left child, so it is the in-order successor;
                            // this node takes its key, value and right subtree and keeps its own
                            // left subtree.
                            CIndexNode pTempNode = pThisNode.r_child;
                            pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                            pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                            pThisNode.r_child = pThisNode.r_child.r_child;
                            pTempNode.l_child = null;
                            pTempNode.r_child = null;
                            pTempNode = null;
                        }
                    }
                    else
                    {
                        // Only a right child: this node becomes a copy of it, links included.
                        CIndexNode pTempNode = pThisNode.r_child;
                        pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                        pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                        pThisNode.l_child = pThisNode.r_child.l_child;
                        pThisNode.r_child = pThisNode.r_child.r_child;
                        pTempNode.l_child = null;
                        pTempNode.r_child = null;
                        pTempNode = null;
                    }
                }
                else if (pThisNode.l_child != null)
                {
                    // Only a left child: the same copy-up from the left side.
                    CIndexNode pTempNode = pThisNode.l_child;
                    pThisNode.m_nKey = pThisNode.l_child.m_nKey;
                    pThisNode.m_dVal = pThisNode.l_child.m_dVal;
                    pThisNode.r_child = pThisNode.l_child.r_child;
                    pThisNode.l_child = pThisNode.l_child.l_child;

                    pTempNode.l_child = null;
                    pTempNode.r_child = null;
                    pTempNode = null;
                }
                else
                {

                    // A leaf is unlinked through its parent; a leaf root has no parent and stays
                    // in place, which CDistSortedList handles when its count reaches zero.
                    if (pParentOfThis != null)
                    {
                        if (pParentOfThis.r_child == pThisNode)
                            pParentOfThis.r_child = null;
                        else
                            pParentOfThis.l_child = null;
                    }

                    pThisNode = null;
                }
            }

            return value;
        }

        /// <summary>
        /// Finds a node within 0.01 of distance by ordered descent, then follows right links, where
        /// Insert puts equal values, until the key matches. Returns -1.0 if the descent finds
        /// nothing or the chain ends or leaves tolerance first; removal then proceeds as in
        /// Delete(key).
        /// </summary>
        public double Delete(int key, double distance)
        {
            double value = -1.0f;
            CIndexNode pThisNode = this;
            CIndexNode pRightChild = null;
            CIndexNode pParentOfThis = null;

            CIndexNode pParentOfPSubChild = null;

            SearchDist(ref pParentOfThis, ref pThisNode, distance);

            if (pThisNode != null)
            {
                while (key != pThisNode.m_nKey)
                {
                    pParentOfThis = pThisNode;

                    if (pThisNode.r_child != null)
                        pThisNode = pThisNode.r_child;
                    else
                        return value;

                    // Stops when the next right node is no longer within tolerance of the distance.
                    if (Math.Abs(pThisNode.m_dVal - distance) >= 0.01)//1.0e-2
                        return value;
                }

                value = pThisNode.m_dVal;

                if (pThisNode.r_child != null)
                {


                    if (pThisNode.l_child != null)
                    {
                        pParentOfPSubChild = pThisNode.r_child;
                        pRightChild = pThisNode.r_child.l_child;

                        FindSmallestSubChild(ref pParentOfPSubChild, ref pRightChild);

                        if (pRightChild != null)
                        {
                            pRightChild.l_child = pThisNode.l_child;
                            CIndexNode pTempNode = pThisNode.r_child;
                            pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                            pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                            pThisNode.l_child = pThisNode.r_child.l_child;
                            pThisNode.r_child = pThisNode.r_child.r_child;
                            pTempNode.l_child = null;
                            pTempNode.r_child = null;
                            pTempNode = null;
                        }
                        else
                        {
                            CIndexNode pTempNode = pThisNode.r_child;
                            pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                            pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                            pThisNode.r_child = pThisNode.r_child.r_child;
                            pTempNode.l_child = null;
                            pTempNode.r_child = null;
                            pTempNode = null;
                        }
                    }
                    else
                    {
                        CIndexNode pTempNode = pThisNode.r_child;
                        pThisNode.m_nKey = pThisNode.r_child.m_nKey;
                        pThisNode.m_dVal = pThisNode.r_child.m_dVal;
                        pThisNode.l_child = pThisNode.r_child.l_child;
                        pThisNode.r_child = pThisNode.r_child.r_child;
                        pTempNode.l_child = null;
                        pTempNode.r_child = null;
                        pTempNode = null;
                    }
                }
                else if (pThisNode.l_child != null)
                {
                    CIndexNode pTempNode = pThisNode.l_child;
                    pThisNode.m_nKey = pThisNode.l_child.m_nKey;
                    pThisNode.m_dVal = pThisNode.l_child.m_dVal;
                    pThisNode.r_child = pThisNode.l_child.r_child;
                    pThisNode.l_child = pThisNode.l_child.l_child;

                    pTempNode.l_child = null;
                    pTempNode.r_child = null;
                    pTempNode = null;
                }
                else
                {

                    if (pParentOfThis != null)
                    {
                        if (pParentOfThis.r_child == pThisNode)
                            pParentOfThis.r_child = null;
                        else
                            pParentOfThis.l_child = null;
                    }

                    pThisNode = null;
                }
            }

            return value;
        }

        /// <summary>
        /// Prunes the in-order walk: the left subtree can only hold values in range if this value
        /// is at least lower_bound, the right only if it is at most upper_bound. Results are
        /// appended in ascending order; dist_list may be null, node_list may not.
        /// </summary>
        public void SearchValueRange(CIndexNode root, double lower_bound, double upper_bound, ref List<int> node_list, ref List<double> dist_list)
        {
            if (root == null)
                return;

            if (root.m_dVal >= lower_bound)
                SearchValueRange(root.l_child, lower_bound, upper_bound, ref node_list, ref dist_list);

            if (root.m_dVal >= lower_bound && root.m_dVal <= upper_bound)
            {
                node_list.Add(root.m_nKey);
                if (dist_list != null)
                    dist_list.Add(root.m_dVal);
            }

            if (root.m_dVal <= upper_bound)
                SearchValueRange(root.r_child, lower_bound, upper_bound, ref node_list, ref dist_list);
        }

        /// <summary>
        /// Visits left, node, right, so both lists, which must be non-null, receive entries in
        /// ascending value order.
        /// </summary>
        public void PreOrder(CIndexNode root, ref List<int> node_list, ref List<double> dist_list)
        {
            if (root == null)
                return;

            PreOrder(root.l_child, ref node_list, ref dist_list);
            node_list.Add(root.m_nKey);
            dist_list.Add(root.m_dVal);
            PreOrder(root.r_child, ref node_list, ref dist_list);
        }

        /// <summary>
        /// Same ascending order, but entries are inserted at index nCount, which advances only
        /// inside the dist_list branch. RevalenceTree passes 0, empty lists and a non-null
        /// dist_list, so each insert lands at the end.
        /// </summary>
        public void FastPreOrder(ref int nCount, CIndexNode root, ref List<int> node_list, ref List<double> dist_list)
        {
            if (root == null)
                return;

            FastPreOrder(ref nCount, root.l_child, ref node_list, ref dist_list);
            node_list.Insert(nCount, root.m_nKey);

            if (dist_list != null)
            {
                dist_list.Insert(nCount++, root.m_dVal);
            }
            FastPreOrder(ref nCount, root.r_child, ref node_list, ref dist_list);
        }

        /// <summary>
        /// Tracks the deepest level reached; callers pass 1 for the root, so a root with a chain of
        /// two descendants yields 3. nMaxDepth should start at 0.
        /// </summary>
        public void FastFindMaxDepth(CIndexNode root, int nCurDepth, ref int nMaxDepth)
        {
            if (root == null)
                return;

            FastFindMaxDepth(root.l_child, nCurDepth + 1, ref nMaxDepth);
            
            if(nCurDepth > nMaxDepth) 
                nMaxDepth = nCurDepth;
            
            FastFindMaxDepth(root.r_child, nCurDepth + 1, ref nMaxDepth);
        }

        /// <summary>
        /// Inserts the middle element of the sorted range before recursing into each half, so
        /// sorted input yields a balanced subtree below this node. A range with nStart above nEnd
        /// inserts nothing, e.g. 0 to -1 when RevalenceTree's list holds one entry.
        /// </summary>
        public void FastInsertSortedList(ref List<int> aKey, ref List<double> aVal, int nStart, int nEnd)
        {
            int nMedium;
            if (nStart <= nEnd)
            {
                nMedium = (nStart + nEnd) / 2;
                Insert(aKey[nMedium], aVal[nMedium]);
                FastInsertSortedList(ref aKey, ref aVal, nStart, nMedium - 1);
                FastInsertSortedList(ref aKey, ref aVal, nMedium + 1, nEnd);
            }
        }

        // private
        private void SearchKey(ref CIndexNode parent, ref CIndexNode root, int key)
        {
            // Searches the whole tree by key without using value order, left subtree before right.
            // On a match, root and parent become the found node and its parent; otherwise root
            // becomes null. A match at the starting node leaves parent as the caller set it.
            if (root == null || root.m_nKey == key) 
                return;

            // Each recursion works on local copies, so a non-null child afterwards means the key
            // was found below it.
            CIndexNode pLastRoot = root;
            CIndexNode pLChild = root.l_child;
            SearchKey(ref pLastRoot, ref pLChild, key);
            if (pLChild != null) 
            { 
                parent = pLastRoot; 
                root = pLChild;
                return; 
            }

            CIndexNode pRLastRoot = root;
            CIndexNode pRChild = root.r_child;
            SearchKey(ref pRLastRoot, ref pRChild, key);
            if (pRChild != null) 
            { 
                parent = pRLastRoot; 
                root = pRChild;
                return; 
            }
            
            root = null;
        }

        private void SearchDist(ref CIndexNode parent, ref CIndexNode root, double distance)
        {
            // Descends by value, left when distance is smaller and right otherwise, stopping at
            // the first node within 0.01, e.g. 4.995 matches 5.0. Reports through root and parent
            // as SearchKey does, with root null when nothing matches.
            if (root == null || Math.Abs(distance - root.m_dVal) < 0.01) 
                return;

            CIndexNode pChild = null;
            CIndexNode pLastRoot = root;

            if (distance < root.m_dVal)
            {
                pChild = root.l_child;
                SearchDist(ref pLastRoot, ref pChild, distance);
            }
            else
            {
                pChild = root.r_child;
                SearchDist(ref pLastRoot, ref pChild, distance);
            }

            if (pChild != null) 
            { 
                parent = pLastRoot; 
                root = pChild;
                return; 
            }

            root = null;
        }

        private void FindBiggestSubChild(ref CIndexNode parent, ref CIndexNode root)
        {
            // Follows right links to the largest value under root, moving parent along; a null
            // root leaves both unchanged.
            if (root == null)
                return;

            while (root.r_child != null)
            {
                parent = root;
                root = root.r_child;
            }
        }

        private void FindSmallestSubChild(ref CIndexNode parent, ref CIndexNode root)
        {
            // Same walk along left links to the smallest value; Delete relies on a null root
            // staying null to detect a right child without a left subtree.
            if (root == null)
                return;

            while (root.l_child != null)
            {
                parent = root;
                root = root.l_child;
            }
        }
    }
}
