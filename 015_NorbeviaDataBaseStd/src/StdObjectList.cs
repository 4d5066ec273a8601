/*
 * Parses a text selection of members or nodes into a type tag and a list of integer keys.
 * ReadMemblist resets the state through Initial and then records a group name, records a keyword
 * such as ALL or BEAM, or expands numbers and TO ranges into ArKeys. ReadNodelist runs the same
 * parsing and relabels a successful result as JOINT, and the Is...Type methods test the tag by
 * prefix.
 */
using System.Collections.Generic;
using BELSAZO.Common;

namespace Norbevia.DataBase.Std
{
    public class StdObjectList
    {
        public StdObjectList()
        {
            Initial();
        }

        public void Initial()
        {
            strType = "";
            ArKeys = new List<int>();
            strGroup = "";
        }

        public StdObjectList(StdObjectList data)
        {
            strType = data.strType;
            ArKeys = new List<int>(data.ArKeys);
            strGroup = data.strGroup;
        }

        private string _strType;
        public string strType
        {
            get { return _strType; }
            set { _strType = value; }
        }

        private List<int> _ArKeys;
        public List<int> ArKeys
        {
            get { return _ArKeys; }
            set { _ArKeys = value; }
        }

        private string _strGroup;
        public string strGroup
        {
            get { return _strGroup; }
            set { _strGroup = value; }
        }

        #region Node List
        public bool ReadNodelist(string strMembText)
        {
            if (!ReadMemblist(strMembText)) return false;
            // Replaces whatever tag ReadMemblist set, so "ALL" or a group name also ends up as
            // JOINT; strGroup and ArKeys keep their parsed values.
            strType = "JOINT";

            return true;
        }

        public bool ReadNodelist(string[] arDatas, int nFrm, int nTo)
        {
            if (!ReadMemblist(arDatas, nFrm, nTo)) return false;
            strType = "JOINT";

            return true;
        }
        #endregion

        #region Member List
        public bool ReadMemblist(string strMembText)
        {
            Initial();

            strMembText = strMembText.Trim();

            if (strMembText.Length < 1) return false;

            // A leading underscore marks a group reference: "_GRP1" gives type GROUP, strGroup
            // "_GRP1" and no keys.
            if (strMembText.StartsWith("_"))
            {
                strType = "GROUP";
                strGroup = strMembText.Trim();
                return true;
            }

            // Keywords are matched by prefix in this order, and the whole text is kept as the tag
            // without reading any numbers, so "BEAM 1 2" leaves ArKeys empty.
            if (strMembText.StartsWith("ALL")) strType = strMembText;
            else if (strMembText.StartsWith("BEAM")) strType = strMembText;
            else if (strMembText.StartsWith("PLATE")) strType = strMembText;
            else if (strMembText.StartsWith("SOLID")) strType = strMembText;
            else if (strMembText.StartsWith("MEMB"))
            {
                strType = strMembText;
                string[] strMemb = ConvertTool.SplitAndTrim(strMembText, " ");
                // Token 0 is the MEMB word itself, so parsing starts at 1: "MEMB 1 TO 3 7" gives
                // 1, 2, 3, 7, while a MEMB with no numbers returns false with the tag still set.
                ArKeys = ReadMemberList(strMemb, 1, strMemb.Length);

                return ArKeys.Count > 0 ;
            }
            else
            {
                // With no keyword the tag stays empty, and IsMembType treats an empty tag as a
                // member list; "3 5 TO 7" gives 3, 5, 6, 7.
                ArKeys = ReadMemberList(strMembText);
                return ArKeys.Count > 0;
            }

            return strType.Length > 0;
        }
        
        
        public bool ReadMemblist(string[] arDatas, int nFrm, int nTo)
        {
            string strMemb = "";
            // Joins the tokens from nFrm up to but not including nTo, each preceded by a space,
            // which ReadMemblist trims; an nTo beyond the array end throws.
            for (int i = nFrm; i < nTo; i++)
            {
                strMemb = strMemb + " " + arDatas[i];
            }

            strMemb.Trim();

            return ReadMemblist(strMemb);
        }

        public bool IsGroupType()
        {
            return (strType.StartsWith("GROUP"));
        }

        public bool IsAllType()
        {
            return (strType.StartsWith("ALL"));
        }

        public bool IsBeamType()
        {
            return (strType.StartsWith("BEAM"));
        }

        public bool IsPlateType()
        {
            return (strType.StartsWith("PLATE"));
        }
        public bool IsSolidType()
        {
            return (strType.StartsWith("SOLID"));
        }

        public bool IsMembType()
        {
            if (strType.StartsWith("MEMB") || strType.Length < 1) return true;
            return (false);
        }

        public bool IsJointType()
        {
            return (strType.StartsWith("JOINT"));
        }
        
        protected List<int> ReadMemberList(string[] strArray)
        {
            return ReadMemberList(strArray, 0, strArray.Length);
        }
        protected List<int> ReadMemberList(string strMembers)
        {
            string[] strArray = ConvertTool.SplitAndTrim(strMembers, " ");
            return ReadMemberList(strArray);
        }
        protected List<int> ReadMemberList(string[] strArray, int nFrm, int nTo)
        {
            List<int> arList = new List<int>();

            bool blnTO = false;
            int nTOSt = 0;
            // Clamps the range into the array, so bounds outside the array are tolerated here.
            nFrm = System.Math.Max(0, nFrm);
            nTo = System.Math.Min(nTo, strArray.Length);

            for (int i = nFrm; i < nTo; i++)
            {
                string strData = strArray[i].Trim();
                if (strData.Length < 1) continue;

                //when TO keyword
                if (strData.Contains("TO"))
                {
                    // Any token containing TO, not only the exact word, arms a range and adds
                    // nothing itself.
                    blnTO = true;
                    continue;
                }

                //when numeric
                try
                {
                    // Tokens that int.Parse rejects are skipped without clearing a pending TO, so
                    // "2 TO x 5" still gives 2, 3, 4, 5.
                    int num = int.Parse(strData);
                    if (blnTO)
                    {
                        // Adds the numbers strictly between the previous number and this one; with
                        // no earlier number nTOSt is 0, so "TO 3" gives 1, 2, 3, and "5 TO 2" adds
                        // nothing in between and gives 5, 2.
                        for (int j = nTOSt + 1; j < num; j++)
                        {
                            arList.Add(j);
                        }
                        blnTO = false;
                    }

                    arList.Add(num);
                    nTOSt = num;
                }
                catch
                {
                }
            }
            return arList;
        }
        #endregion
    }
}
