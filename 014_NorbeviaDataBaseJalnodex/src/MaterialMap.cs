/*
 * Maps a material type and name to a standard, a code and a database name. MatlCode holds one such
 * row, built from five trimmed strings or from separate arguments, and MaterialMap is a list of
 * rows that FindMatl searches in order.
 */
using System;
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    // Material에 코드를 매칭시킨다.
    public class MaterialMap : System.Collections.Generic.List<MatlCode>
    {
        /// <summary>
        /// Returns the first row whose Type and Name both equal the arguments exactly, case
        /// included, and writes its other three values into the ref arguments; when no row matches
        /// it returns false and leaves them as they were.
        /// </summary>
        public bool FindMatl(string type, string name, ref string standard, ref string code, ref string dbName)
        {
            foreach (MatlCode materialMap in this)
            {
                if (materialMap.Type == type)
                {
                    if (materialMap.Name.Equals(name))
                    {
                        standard = materialMap.Standard;
                        code = materialMap.Code;
                        dbName = materialMap.Dbname;
                        return true;
                    }
                }
            }
            return false;
        }
    }

    public class MatlCode
    {
        private string type;
        private string name;
        private string standard;
        private string code;
        private string dbname;

        public string Type
        {
            set
            {
                type = value;
            }
            get
            {
                return type;
            }
        }
        public string Name
        {
            set
            {
                name = value;
            }
            get
            {
                return name;
            }
        }
        public string Standard
        {
            set
            {
                standard = value;
            }
            get
            {
                return standard;
            }
        }
        public string Code
        {
            set
            {
                code = value;
            }
            get
            {
                return code;
            }
        }
        public string Dbname
        {
            set
            {
                dbname = value;
            }
            get
            {
                return dbname;
            }
        }

        public MatlCode(string[] matlString)
        {
            // Needs at least five entries in the order type, name, standard, code, database name;
            // fewer entries or a null entry throw, and surrounding whitespace is trimmed from
            // each.
            type = matlString[0].Trim();
            name = matlString[1].Trim();
            standard = matlString[2].Trim();
            code = matlString[3].Trim();
            dbname = matlString[4].Trim();
        }

        public MatlCode(string type, string name, string standard, string code, string dbname)
        {
            // The values are stored as given, without trimming, so FindMatl's exact comparison
            // sees any spaces they carry.
            this.type = type;
            this.name = name;
            this.standard = standard;
            this.code = code;
            this.dbname = dbname;
        }

    }

    /// <summary>
    /// A plain list of rows with no search method of its own.
    /// </summary>
    public class MatlCodeList : System.Collections.Generic.List<MatlCode>
    { }

}
