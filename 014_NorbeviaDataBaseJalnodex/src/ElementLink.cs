/*
 * An element-link record: three integer keys and a start/end flag, with a field-by-field copy
 * constructor, an ordering over all four values and a dash-joined text key.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class ElementLink : IJalnodexObject
    {
        public int nElemK;
        public int nLinkK;
        public int nNodeK;
        public bool IsStart;

        public ElementLink()
        {
            ID = 0;
            nElemK = 0;
            nLinkK = 0;
            nNodeK = 0;
            IsStart = true;

            Status = MemberStatus.Original;
        }

        public ElementLink(ElementLink link)
        {
            ID = link.ID;
            nElemK = link.nElemK;
            nLinkK = link.nLinkK;
            nNodeK = link.nNodeK;
            IsStart = link.IsStart;

            Status = link.Status;
        }

        /// <summary>
        /// Orders by element, then link, then node, then the flag, where false sorts before true;
        /// an argument that is not an ElementLink makes the cast throw.
        /// </summary>
        public override int CompareTo(object obj)
        {
            ElementLink link = (ElementLink)obj;
            int nComp = 0;

            // 부재 번호 비교
            nComp = nElemK.CompareTo(link.nElemK);
            if (nComp != 0) return nComp;

            // Link 번호 비교
            nComp = nLinkK.CompareTo(link.nLinkK);
            if (nComp != 0) return nComp;

            // Node 번호 비교
            nComp = nNodeK.CompareTo(link.nNodeK);
            if (nComp != 0) return nComp;

            // Head와 Tail 설정 비교
            nComp = IsStart.CompareTo(link.IsStart);
            if (nComp != 0) return nComp;

            return 0;
        }

        public string GetJalnodexRef()
        {
            // The key puts the node first, unlike the sort order: node 3, element 12, link 1 gives
            // "3-12-1".
            return string.Format("{0}-{1}-{2}", nNodeK, nElemK, nLinkK);
        }
    }
}
