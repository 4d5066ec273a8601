/*
 * Assigns a member type to one or more element numbers and uses the first element number as the
 * ID.
 */
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    public class MemberType : IJalnodexObject
    {
        public MEMBERTYPE MembType;
        public List<int> lstElemK;
        public int SubType = 1;

        // For Adding One object
        public MemberType(int nElemK, MEMBERTYPE MembType)
        {
            ID = nElemK;
            lstElemK = new List<int>();
            lstElemK.Add(nElemK);
            this.MembType = MembType;

            Status = MemberStatus.Original;
        }

        // For Adding Multiple Objects
        public MemberType(List<int> lstElemK, MEMBERTYPE MembType, int subType)
        {
            // The caller's list is kept by reference, so later changes to it show up here; an
            // empty list leaves the ID unset, and SubType is set only by this constructor (1
            // otherwise).
            this.lstElemK = lstElemK;
            if (this.lstElemK.Count > 0)
                ID = this.lstElemK[0];
            this.MembType = MembType;
            this.SubType = subType;

            Status = MemberStatus.Original;
        }

        public MemberType()
        {
            ID = 0;
            lstElemK = new List<int>();
            MembType = MEMBERTYPE.NONE;

            Status = MemberStatus.Original;
        }

        public void AddElemK(int nElemK)
        {
            // Only an object whose ID is below 1 takes its ID from the added element; the default
            // constructor starts the ID at 0, so its first AddElemK sets it.
            if (ID < 1)
                ID = nElemK;

            lstElemK.Add(nElemK);
        }
    }
}
