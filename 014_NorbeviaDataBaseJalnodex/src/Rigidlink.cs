/*
 * A rigid link from a main node to one or more sub-nodes, with a DOF string and a group. The main
 * node doubles as the ID, and the ordering treats the sub-nodes as a set.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace Norbevia.DataBase.Jalnodex
{
    public class Rigidlink : IJalnodexObject
    {
        public int nMainNodeK;
        public string strDof;
        public ArrayList lstSubNodeK;
        public string strGroup;

        public Rigidlink(int nMainNodeK, int nSubNodeK)
        {
            ID = nMainNodeK;
            // The single-sub-node form fixes the DOF string at "111111"; the group starts empty in
            // both forms.
            strDof = "111111";
            this.nMainNodeK = nMainNodeK;
            lstSubNodeK = new ArrayList();
            lstSubNodeK.Add(nSubNodeK);
            strGroup = "";

            Status = MemberStatus.Original;
        }

        public Rigidlink(int nMainNodeK, List<int> arSubNodes, string strFlag)
        {
            ID = nMainNodeK;
            strDof = strFlag;
            this.nMainNodeK = nMainNodeK;
            lstSubNodeK = new ArrayList();
            // AddRange copies the given numbers into a new ArrayList, so later changes to
            // arSubNodes do not reach the link.
            lstSubNodeK.AddRange(arSubNodes);
            strGroup = "";

            Status = MemberStatus.Original;
        }

        /// <summary>
        /// A Count mismatch orders by Count. The sub-nodes are then compared as sets, by the smallest
        /// node that only one side holds. The main node and the group are not compared.
        /// </summary>
        public override int CompareTo(object obj)
        {
            Rigidlink rigidlink = (Rigidlink)obj;

            // DOF 비교
            if (strDof.CompareTo(rigidlink.strDof) > 0) return 1;
            if (strDof.CompareTo(rigidlink.strDof) < 0) return -1;

            // Count 비교
            if (lstSubNodeK.Count != rigidlink.lstSubNodeK.Count)
                return lstSubNodeK.Count.CompareTo(rigidlink.lstSubNodeK.Count);

            // Contains 비교
            int? nMin = null;
            int nSign = 0;
            // Example: this {1,2,5} against the other's {1,2,7}: the first loop records 7 with
            // sign 1, the second finds 5 below it and sets -1, so -1 is returned; identical sets
            // keep 0.
            foreach (int nNodeK in rigidlink.lstSubNodeK)
            {
                if (lstSubNodeK.Contains(nNodeK) == false && (nMin == null || nNodeK < nMin))
                {
                    nMin = nNodeK;
                    nSign = 1;
                }
            }
            foreach (int nNodeK in lstSubNodeK)
            {
                if (rigidlink.lstSubNodeK.Contains(nNodeK) == false && (nMin == null || nNodeK < nMin))
                {
                    nMin = nNodeK;
                    nSign = -1;
                }
            }

            return nSign;
        }
    }
}
