/*
 * Holds one settable integer ID; unlike most types here it does not derive from ObjectData.
 */
using System;

namespace TSCommon.Object
{
    public class Identifier
    {
        public int ID
        {
            get;set;
        }
    }
}
