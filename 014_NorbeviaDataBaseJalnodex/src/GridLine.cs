using System;
using System.Collections;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// A named set of grid lines: the X and Y coordinates (doubles) of its axes.
    /// </summary>
    public class GridLine : IJalnodexObject
    {
        public string strName;
        public ArrayList xlist;
        public ArrayList ylist;
        public bool bX;
        public bool bY;

        public GridLine()
        {
            ID = 0;
            strName = string.Empty;
            xlist = new ArrayList();
            ylist = new ArrayList();
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Grid sets are told apart by name.
        /// </summary>
        public override int CompareTo(object obj)
        {
            GridLine grid = (GridLine)obj;
            return string.CompareOrdinal(strName, grid.strName);
        }
    }
}
