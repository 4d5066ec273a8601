using System;
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// A line element (two end nodes) or a plane element (three or four corner nodes, up to eight
    /// in nodeId1..nodeId8). m_lstNodes keeps the full corner list when a plane element has more
    /// corners than the numbered fields hold.
    /// </summary>
    public class Element : IJalnodexObject
    {
        public ElementType elementType;
        public int matlId;
        public int proId;
        public int nodeId1;
        public int nodeId2;
        public int nodeId3;
        public int nodeId4;
        public int nodeId5;
        public int nodeId6;
        public int nodeId7;
        public int nodeId8;
        public double angle;
        public int iSub;
        public int iWallMembID;
        public string strGroup;

        // Insertion line and end offsets of a frame: "TOP", "CENTER", ... and x, y, z per end.
        public string JustLine;
        public double[] StartOffset;
        public double[] EndOffset;
        public double EC1;
        public double EC2;

        public List<int> m_lstNodes;

        public Element()
        {
            ID = 0;
            strGroup = string.Empty;
            JustLine = string.Empty;
            StartOffset = new double[3];
            EndOffset = new double[3];
            m_lstNodes = new List<int>();
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Line element: truss, beam and the other two-node types.
        /// </summary>
        public Element(int id, ElementType elementType, int matlId, int proId,
            int nodeId1, int nodeId2, double angle)
            : this()
        {
            ID = id;
            this.elementType = elementType;
            this.matlId = matlId;
            this.proId = proId;
            this.nodeId1 = nodeId1;
            this.nodeId2 = nodeId2;
            this.angle = angle;
        }

        /// <summary>
        /// Plane element: plate, wall and the other corner-node types. A triangle repeats no node:
        /// nodeId4 stays 0.
        /// </summary>
        public Element(int id, ElementType elementType, int matlId, int proId,
            int nodeId1, int nodeId2, int nodeId3, int nodeId4, int iSub, int iWallMembID)
            : this(id, elementType, matlId, proId, nodeId1, nodeId2, 0.0)
        {
            this.nodeId3 = nodeId3;
            this.nodeId4 = nodeId4;
            this.iSub = iSub;
            this.iWallMembID = iWallMembID;
        }

        public Element(Element elem)
        {
            ID = elem.ID;
            elementType = elem.elementType;
            matlId = elem.matlId;
            proId = elem.proId;
            nodeId1 = elem.nodeId1;
            nodeId2 = elem.nodeId2;
            nodeId3 = elem.nodeId3;
            nodeId4 = elem.nodeId4;
            nodeId5 = elem.nodeId5;
            nodeId6 = elem.nodeId6;
            nodeId7 = elem.nodeId7;
            nodeId8 = elem.nodeId8;
            angle = elem.angle;
            iSub = elem.iSub;
            iWallMembID = elem.iWallMembID;
            strGroup = elem.strGroup;
            JustLine = elem.JustLine;
            StartOffset = (double[])elem.StartOffset.Clone();
            EndOffset = (double[])elem.EndOffset.Clone();
            EC1 = elem.EC1;
            EC2 = elem.EC2;
            m_lstNodes = new List<int>(elem.m_lstNodes);
            ForeignID = elem.ForeignID;
            Status = elem.Status;
        }

        public bool IsLineElem()
        {
            switch (elementType)
            {
                case ElementType.TRUSS:
                case ElementType.BEAM:
                case ElementType.COLUMN:
                case ElementType.BRACE:
                case ElementType.TENSTR:
                case ElementType.COMPTR:
                case ElementType.STIFF_BEAM:
                case ElementType.SBCBRACE:
                case ElementType.TENSTRBRACE:
                case ElementType.COMPSTRBRACE:
                case ElementType.LINEARBRACE:
                case ElementType.eBeam:
                case ElementType.e2DBeam:
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Sets node number idx (1 to 8) of the numbered fields.
        /// </summary>
        public void SetNodeIDbyNum(int idx, int id)
        {
            switch (idx)
            {
                case 1: nodeId1 = id; break;
                case 2: nodeId2 = id; break;
                case 3: nodeId3 = id; break;
                case 4: nodeId4 = id; break;
                case 5: nodeId5 = id; break;
                case 6: nodeId6 = id; break;
                case 7: nodeId7 = id; break;
                case 8: nodeId8 = id; break;
                default: throw new ArgumentOutOfRangeException("idx");
            }
        }

        /// <summary>
        /// The set node numbers (non-zero), in order: both ends of a line element, the corners of
        /// a plane element.
        /// </summary>
        public List<int> GetNodeList()
        {
            List<int> nodes = new List<int>();
            foreach (int id in new int[] { nodeId1, nodeId2, nodeId3, nodeId4, nodeId5, nodeId6, nodeId7, nodeId8 })
            {
                if (id != 0)
                    nodes.Add(id);
            }
            return nodes;
        }

        /// <summary>
        /// As GetNodeList, each node once: a triangle written as a quad with a repeated corner
        /// gives three nodes.
        /// </summary>
        public List<int> GetNodeListPure()
        {
            List<int> nodes = new List<int>();
            foreach (int id in GetNodeList())
            {
                if (!nodes.Contains(id))
                    nodes.Add(id);
            }
            return nodes;
        }

        public int GetNodeCount()
        {
            return GetNodeList().Count;
        }

        /// <summary>
        /// Type, then the node numbers in order. ID, material, property and angle are not
        /// compared, so an element probed with ID 0 finds the pooled element on the same nodes.
        /// </summary>
        public override int CompareTo(object obj)
        {
            Element elem = (Element)obj;

            int nComp = elementType.CompareTo(elem.elementType);
            if (nComp != 0) return nComp;

            nComp = nodeId1.CompareTo(elem.nodeId1); if (nComp != 0) return nComp;
            nComp = nodeId2.CompareTo(elem.nodeId2); if (nComp != 0) return nComp;
            nComp = nodeId3.CompareTo(elem.nodeId3); if (nComp != 0) return nComp;
            nComp = nodeId4.CompareTo(elem.nodeId4); if (nComp != 0) return nComp;
            nComp = nodeId5.CompareTo(elem.nodeId5); if (nComp != 0) return nComp;
            nComp = nodeId6.CompareTo(elem.nodeId6); if (nComp != 0) return nComp;
            nComp = nodeId7.CompareTo(elem.nodeId7); if (nComp != 0) return nComp;
            return nodeId8.CompareTo(elem.nodeId8);
        }
    }
}
