/*
 * Groups element numbers under a key element that also serves as the ID; AddElemK appends to the
 * list, and the ordering tells groupings apart.
 */
using System;
using System.Collections;

namespace Norbevia.DataBase.Jalnodex
{
    public class Member : IJalnodexObject
    {
        public int nElemK;
        public bool bReverse;
        public ArrayList lstElemK;

        public Member(int ElemK)
        {
            // The key element is not put into lstElemK; it has to be added through AddElemK if the
            // list should contain it.
            ID = ElemK;
            nElemK = ElemK;
            bReverse = false;

            lstElemK = new ArrayList();
            Status = MemberStatus.Original;
        }

        public void AddElemK(int nElemK)
        {
            lstElemK.Add(nElemK);
        }

        /// <summary>
        /// Orders by key element, then by list length; with equal lengths it returns 1 when an
        /// element here is missing from the other list, and 0 otherwise. Membership is checked
        /// without counting, so [1,1,2] against [1,2,2] gives 0.
        /// </summary>
        public override int CompareTo(object obj)
        {
            Member member = obj as Member;
            if (member == null) return 1;

            int nComp = 0;

            // Consecutive number 
            nComp = nElemK.CompareTo(member.nElemK);
            if (nComp != 0)
                return nComp;

            nComp = lstElemK.Count.CompareTo(member.lstElemK.Count);
            if (nComp != 0)
                return nComp;

            foreach (int nK in lstElemK)
            {
                if (member.lstElemK.Contains(nK) == false)
                {
                    nComp = 1;
                    break;
                }
            }

            return nComp;
        }
    }
    
}
