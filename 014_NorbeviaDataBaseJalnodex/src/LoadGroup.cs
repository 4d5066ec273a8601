/*
 * A named load group that is ordered, and so matched, only by its name, using the
 * culture-sensitive string comparison.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class LoadGroup : IJalnodexObject
    {
        public string strName;

        public LoadGroup()
        {
            strName = "";
        }

        public LoadGroup(string name)
        {
            strName = name;
        }

        public override int CompareTo(object obj)
        {
            LoadGroup group = (LoadGroup)obj;
            return strName.CompareTo(group.strName);
        }
    }
}
