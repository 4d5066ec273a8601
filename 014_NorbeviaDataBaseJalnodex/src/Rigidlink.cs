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

        /// <summary>
        /// ID is the main node, so links that share a main node share an ID. The default DOF string
        /// sets all six flags.
        /// </summary>
        public Rigidlink(int nMainNodeK, int nSubNodeK)
        {
            ID = nMainNodeK;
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
            lstSubNodeK.AddRange(arSubNodes);
            strGroup = "";

            Status = MemberStatus.Original;
        }

        /// <summary>
        /// The Count mismatch always returns -1, whichever side is larger. The sub-nodes are then
        /// checked one way, as a set. The main node and the group are not compared.
        /// </summary>
        public override int CompareTo(object obj)
        {
            Rigidlink rigidlink = (Rigidlink)obj;

            // DOF 비교
            if (strDof.CompareTo(rigidlink.strDof) > 0) return 1;
            if (strDof.CompareTo(rigidlink.strDof) < 0) return -1;

            // Count 비교
            if (lstSubNodeK.Count != rigidlink.lstSubNodeK.Count)
                return -1;

            // Contains 비교
            foreach (int nNodeK in rigidlink.lstSubNodeK)
            {
                if (lstSubNodeK.Contains(nNodeK) == false)
                    return 1;
            }

            return 0;
        }
    }
}
