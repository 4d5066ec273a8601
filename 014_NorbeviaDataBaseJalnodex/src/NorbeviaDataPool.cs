/*
 * A sorted map from objects to integers with a linear reverse lookup that returns the first key in
 * sort order whose value matches, or null if none does.
 */
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    public class NorbeviaDataPool : SortedList<IJalnodexObject, int>
    {
        public IJalnodexObject GetObjectByValue(int nVal)
        {
            foreach (IJalnodexObject obj in Keys)
            {
                if (this[obj] == nVal)
                    return obj;
            }
            return null;
        }
    }
}
