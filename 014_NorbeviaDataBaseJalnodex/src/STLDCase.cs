/*
 * Describes a static load case by name, LoadCaseType and description, with copying, equality and
 * ordering by name, and maps text to LoadCaseType. The static helpers test a type against the
 * wind, temperature and response-spectrum values. Because the enum gives several names one value,
 * W and WIND match alike.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class STLDCase : IJalnodexObject
    {
        public string strName;
        public LoadCaseType nType;
        public string strDesc;

        #region Public

        public STLDCase(string strName, LoadCaseType nType, string strDesc)
        {
            this.strName    = strName;
            this.nType      = nType;
            this.strDesc    = strDesc;
            this.Status     = MemberStatus.Original;
        }
        /// <summary>
        /// The copy constructor leaves ID unset, so this copies it afterwards; use it where the
        /// copy must keep the same ID.
        /// </summary>
        public STLDCase GetCopytWithID()
        {
            STLDCase stldCase   = new STLDCase(this);
            stldCase.ID     = this.ID;
            return stldCase;
        }
        #endregion  // end of Public

        /// <summary>
        /// Orders by name alone, so two cases with the same name and different types compare as
        /// equal.
        /// </summary>
        public override int CompareTo(Object other)
        {
            return this.strName.CompareTo(((STLDCase)other).strName);
        }

        public STLDCase()
        {
            this.strName    = ""; 
            this.nType      = LoadCaseType.USER;            
        }         

        /// <summary>
        /// Compares name, description and type, but not ID or Status.
        /// </summary>
        public bool IsSame(STLDCase data)
        {
            if (this.strName != data.strName) return false;
            if (this.strDesc != data.strDesc) return false;
            if (this.nType  != data.nType)    return false;
            return true;
        }

        public STLDCase(STLDCase src)
        {
            strName     = src.strName;
            nType       = src.nType;
            strDesc     = src.strDesc;
            Status      = src.Status;
        }

        public override string ToString()
        {
            return strName;
        }
        /// <summary>
        /// Enum.Parse is case-sensitive and also accepts numbers: "WIND" gives W, and so does "3".
        /// An unknown name, empty text or null falls back to USER.
        /// </summary>
        public static LoadCaseType GetTypeByString(string strText)
        {
            try
            {
                return (LoadCaseType)Enum.Parse(typeof(LoadCaseType), strText);
            }
            catch(Exception)
            {
                return LoadCaseType.USER;
            }
        }
        public static bool IsWINDType(LoadCaseType type)
        {
            return type == LoadCaseType.W ? true : false;
        }
        public static bool IsTemperType(LoadCaseType type)
        {
            return type == LoadCaseType.T ? true : false;
        }
        public static bool IsRSType(LoadCaseType type)
        {
            return type == LoadCaseType.RSH || type == LoadCaseType.RSV ? true : false;
        }
        public static bool IsRSHType(LoadCaseType type)
        {
            return type == LoadCaseType.RSH ? true : false;
        }
        public static bool IsRSVType(LoadCaseType type)
        {
            return type == LoadCaseType.RSV ? true : false;
        }


    }
}
