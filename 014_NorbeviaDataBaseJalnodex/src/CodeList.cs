/*
 * Lists of standards: each Standard pairs a code name with its database names.
 */
using System;
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    [Serializable]
    public class Standard
    {
        public string CodeName;
        public List<string> DB;
    }

    [Serializable]
    public class StandardList
    {
        public List<Standard> Code;
    }
}
