/*
 * Provides the shared base for converters that move model objects between SAP2000 text tables and
 * Jalnodex objects. Each instance keeps its objects in a SortedList keyed by object ID, so
 * ExportModel hands them to the subclass's ExportData in ascending ID order and then writes one
 * blank line. ImportModel passes the whole list of lines to the subclass's ImportData. Helpers
 * split "Key=Value" lines, including quoted values, into dictionaries, read typed values from them
 * with zero or empty defaults, and map section shape codes in both directions.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using Norbevia.Convert;
using norbevia.convert;
using BELSAZO.Common;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// SAP2000 컨버터 베이스 클래스.
    /// </summary>
    abstract public class AbsSAP2000Converter : System.Collections.ICollection, System.Collections.IEnumerable
    {
        /// <summary>
        /// Null until the SAP2000Service property is set; the base class only stores it for
        /// subclasses.
        /// </summary>
        protected SAP2000ConvertService m_Service = null;
        public EConventCmd Command;

        // action
        abstract protected void ImportData(System.Collections.Generic.List<string> arrLine);
        /// <summary>
        /// Called by ExportModel once per stored object, in ascending ID order, with the same
        /// builder each time.
        /// </summary>
        abstract protected void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder);

        /// <summary>
        /// Static, so one map is shared by every converter instance and every subclass; nothing in
        /// this class clears it, so entries stay for the life of the process.
        /// </summary>
        protected static Dictionary<string, int> m_NodeMap = new Dictionary<string, int>();
        /// <summary>
        /// Returns the live dictionary, not a copy, so callers that add to it change what every
        /// converter sees.
        /// </summary>
        public static Dictionary<string, int> NodeMap
        {
            get { return m_NodeMap; }
        }

        /// <summary>
        /// Builds an ID-to-name map; when several names share one ID, only the name enumerated
        /// first is kept. Example: {"A":1, "B":1, "C":2} gives two entries, ID 2 mapping to "C" and
        /// ID 1 mapping to whichever of "A" or "B" came first.
        /// </summary>
        public static Dictionary<int, string> ReverseNodeMap()
        {
            Dictionary<int, string> anotherNodeMap = new Dictionary<int,string>();
            Dictionary<string, int>.KeyCollection keys = m_NodeMap.Keys;
            foreach (string key in keys)
            {
                int nID = m_NodeMap[key];
                if (!anotherNodeMap.ContainsKey(nID))
                    anotherNodeMap.Add(nID, key);
            }
            return anotherNodeMap;
        }

        public SAP2000ConvertService SAP2000Service
        {
            get { return m_Service; }
            set { m_Service = value; }
        }

        // ---------------------------------------------------------------
        // common members
        // ---------------------------------------------------------------
        protected System.Collections.SortedList m_aSIObjects = new System.Collections.SortedList();
        /// <summary>
        /// Protected, so the class is only created through a subclass.
        /// </summary>
        protected AbsSAP2000Converter()
        {
        }

        // ICollection members
        public void Add(IJalnodexObject oSIObj)
        {
            // An object whose ID is already stored is ignored silently, so the first object added
            // for an ID wins.
            if (m_aSIObjects != null)
            {
                if (m_aSIObjects.ContainsKey(oSIObj.ID) == false)
                {
                    m_aSIObjects.Add(oSIObj.ID, oSIObj);
                }
            }
        }
        /// <summary>
        /// SortedList.CopyTo writes DictionaryEntry key/value pairs into the array, not the bare
        /// objects.
        /// </summary>
        public void CopyTo(Array aArray, int nIndex)
        {
            m_aSIObjects.CopyTo(aArray, nIndex);
        }
        /// <summary>
        /// Looks up by ID, not by position; an unknown ID gives null.
        /// </summary>
        public IJalnodexObject Get(int lID)
        {
            IJalnodexObject oSIObj = null;

            if (m_aSIObjects.ContainsKey(lID))
            {
                oSIObj = m_aSIObjects[lID] as IJalnodexObject;
            }

            return oSIObj;
        }
        /// <summary>
        /// The index is a position in ID-sorted order, not an ID. Example: with IDs 3, 7 and 9
        /// stored, index 1 returns the object with ID 7 and index 3 returns null; a negative index
        /// passes the check and reaches SortedList.GetByIndex, which throws.
        /// </summary>
        public virtual IJalnodexObject GetByIndex(int nIndex)
        {
            IJalnodexObject oSIObj = null;

            if (nIndex < m_aSIObjects.Count)
            {
                oSIObj = m_aSIObjects.GetByIndex(nIndex) as IJalnodexObject;
            }

            return oSIObj;
        }
        /// <summary>
        /// Same as Count, but gives 0 instead of failing when the list is null.
        /// </summary>
        public int GetCount()
        {
            int nCount = 0;

            if (m_aSIObjects != null)
            {
                nCount = m_aSIObjects.Count;
            }

            return nCount;
        }
        /// <summary>
        /// Enumerates DictionaryEntry pairs; use GetValuesEnumerator to get the objects themselves.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_aSIObjects.GetEnumerator();
        }
        public IEnumerator GetValuesEnumerator()
        {
            return m_aSIObjects.Values.GetEnumerator();
        }
        public IEnumerator GetKeysEnumerator()
        {
            return m_aSIObjects.Keys.GetEnumerator();
        }
        public int Count
        {
            get { return m_aSIObjects.Count; }
        }
        public bool IsSynchronized
        {
            get { return false; }
        }
        /// <summary>
        /// Positional like GetByIndex: an index at or past Count gives null.
        /// </summary>
        public IJalnodexObject this[int nIndex]
        {
            get
            {
                if (nIndex < m_aSIObjects.Count)
                    return (IJalnodexObject)m_aSIObjects.GetByIndex(nIndex);
                else
                    return null;
            }
        }
        /// <summary>
        /// Locking on this object is the only synchronization offered; IsSynchronized reports
        /// false.
        /// </summary>
        public object SyncRoot
        {
            get { return this; }
        }

        /// <summary>
        /// An empty collection writes nothing at all, not even the trailing blank line.
        /// </summary>
        public void ExportModel(ref StringBuilder modelBuilder)
        {
            if (Count == 0)
            {
                return;
            }
            IEnumerator iter = GetValuesEnumerator();
            while (iter.MoveNext())
            {
                IJalnodexObject oSIObj = (IJalnodexObject)(iter.Current);
                ExportData(oSIObj, ref modelBuilder);
            }

            // The blank line separates this converter's tables from the next converter's output in
            // the same builder.
            modelBuilder.Append("\r\n");
        }
        /// <summary>
        /// startIndex is not used: the whole list goes to ImportData, and the result is always 1.
        /// </summary>
        public int ImportModel(ref System.Collections.Generic.List<string> arrLine, int startIndex)
        {
            this.ImportData(arrLine);
            return 1;
        }

        // -------------------------------------------------------------
        // Unit change
        // -------------------------------------------------------------
        virtual protected void ConvertUnit(ref IJalnodexObject data)
        {
        }

        // --------------------------------------------------------------
        // Common member
        // --------------------------------------------------------------
        public double GetMapDoubleValueByStringKey(String sKey, Dictionary<string, string> mapData)
        {
            double result = 0.0;
            if (mapData.ContainsKey(sKey))
            {
                // A missing key or an unparsable value both give 0.0, so callers cannot tell
                // absent from zero. The file writes a dot for the decimal point, whatever the
                // machine's culture.
                Double.TryParse(mapData[sKey], System.Globalization.NumberStyles.Float, new System.Globalization.CultureInfo("en-US"), out result);
            }
            return result;
        }
        /// <summary>
        /// Missing keys and non-integer text both give 0. This parses with the current culture and
        /// integer style, so text such as "2.5" gives 0, not 2.
        /// </summary>
        public int GetMapIntValueByStringKey(String sKey, Dictionary<string, string> mapData)
        {
            int result = 0;

            if (mapData.ContainsKey(sKey))
            {
                Int32.TryParse(mapData[sKey], out result);
            }
            return result;
        }
        /// <summary>
        /// A missing key gives an empty string rather than null.
        /// </summary>
        public string GetMapStringValueByStringKey(string sKey, Dictionary<string, string> mapData)
        {
            string result = "";
            if (mapData.ContainsKey(sKey))
                result = mapData[sKey];
            return result;
        }
        /// <summary>
        /// When the text holds a single quote, the separator argument is ignored. The text is split
        /// on quotes; odd-numbered pieces lie between quotes and are kept whole, while
        /// even-numbered pieces are split again on spaces. Example: A 'B C' D gives A, then "B C"
        /// as one item, then D.
        /// </summary>
        public string[] SplitAndTrim(string strText, string separator)
        {
            if (strText.Contains("'"))
            {
                string[] arrText = ConvertTool.SplitAndTrim(strText, "'");
                List<string> listArrText = new List<string>();
                for (int j = 0; j < arrText.Length; j++)
                {
                    // Empty pieces are skipped without renumbering, so the odd/even test still
                    // matches each piece's position in the split.
                    if (arrText[j].Length >= 1)
                    {
                        if (j % 2 == 1)
                            listArrText.Add(arrText[j]);
                        else
                        {
                            string[] strTempArr = ConvertTool.SplitAndTrim(arrText[j], " ");
                            for (int i = 0; i < strTempArr.Length; i++)
                            {
                                if (strTempArr[i].Length > 0)
                                    listArrText.Add(strTempArr[i]);
                            }
                        }
                    }
                }
                arrText = new string[listArrText.Count];
                for (int j = 0; j < listArrText.Count; j++)
                    arrText[j] = listArrText[j];

                return arrText;
            }

            // With no single quote, the given separator is used unchanged.
            return ConvertTool.SplitAndTrim(strText, separator);
        }
        /// <summary>
        /// Splits on whitespace outside double quotes, and keeps the quotes inside the tokens.
        /// Example: Area=3   DistType="One way" gives Area=3 and DistType="One way". A quote that
        /// is never closed makes the rest of the line one token.
        /// </summary>
        public static string[] ParseLine(string line)
        {
            bool inQuote = false;
            int tokenStart = -1;
            System.Collections.Generic.List<string> tokens = new System.Collections.Generic.List<string>();

            for (int i = 0; i < line.Length; ++i)
            {
                // Handle whitespace
                if (Char.IsWhiteSpace(line[i]))
                {
                    if (!inQuote && tokenStart != -1)
                    {
                        tokens.Add(line.Substring(tokenStart, i - tokenStart));

                        // Clear token
                        tokenStart = -1;
                    }
                    continue;
                }

                // Handle quotes
                if (line[i] == '"')
                {
                    inQuote = !inQuote;
                    // A token that starts with a quote begins at that quote, so the quote stays in
                    // the token.
                    if (tokenStart == -1)
                        tokenStart = i;
                    continue;
                }

                if (tokenStart == -1)
                    tokenStart = i;
            }

            // Adds the last token when the line does not end in whitespace.
            if (tokenStart != -1)
                tokens.Add(line.Substring(tokenStart));

            return tokens.ToArray();
        }
        /// <summary>
        /// Tokens shorter than three characters, the shortest possible "a=b", are skipped. Quotes
        /// are removed and each token is split on '='. Example: Area=3   LoadPat=DEAD gives {Area:
        /// "3", LoadPat: "DEAD"}. A value holding '=' keeps only the text before its second '=',
        /// and a repeated key makes Dictionary.Add throw.
        /// </summary>
        public Dictionary<string, string> SplitAndTrimByS2KFormat(string strData)
        {
            string strDef = strData;
            Dictionary<string, string> result = new Dictionary<string, string>();

            foreach (string strToken in ParseLine(strData))
            {
                if (strToken.Length >= 3)
                {
                    strData = strToken.Replace("\"", "");
                    string[] arrToken = strData.Split('=');
                    // One token without '=' discards every pair gathered so far and reparses the
                    // whole original line with GetInfoMap.
                    if (arrToken.Length < 2)
                    {
                        // =가 없는 경우.
                        return GetInfoMap(strDef);
                    }
                    result.Add(arrToken[0].Trim(), arrToken[1].Trim());
                }
            }

            return result;
        }

        /// <summary>
        /// Reads pairs in order: a quoted value runs to its closing quote, and an unquoted value
        /// runs to the next three-space gap, so single spaces may appear inside it. Example: K=one
        /// two   L=5 gives {K: "one two", L: "5"}.
        /// </summary>
        public Dictionary<string, string> GetInfoMap(string strData)
        {
            Dictionary<string, string> result = new Dictionary<string, string>();
            string strTempData = strData;
            int equalPos = strTempData.IndexOf("=");
            // Parsing stops when no '=' remains, or when the remaining text starts with '=' and so
            // has no key.
            while (equalPos > 0)
            {
                // 1. Key for Value
                string strKey = strTempData.Substring(0, equalPos);

                string strValue = "";
                int nextValuePos = 0;
                if (strTempData[equalPos + 1] == '\"')
                {
                    nextValuePos = strTempData.IndexOf('\"', equalPos + 2);
                    // An unclosed quote ends parsing and drops this last pair.
                    if (nextValuePos < equalPos)
                        break;
                    strValue = strTempData.Substring(equalPos + 2, nextValuePos - equalPos - 2);
                }
                else
                {
                    nextValuePos = strTempData.IndexOf("   ", equalPos);
                    // With no three-space gap, the value runs to the end of the string.
                    if (nextValuePos < equalPos)
                    {
                        nextValuePos = strTempData.Length - 1;
                        strValue = strTempData.Substring(equalPos + 1);
                    }
                    else
                        strValue = strTempData.Substring(equalPos + 1, nextValuePos - equalPos - 1);
                }

                strKey = strKey.Trim();
                strValue = strValue.Trim();
                // A repeated key makes Dictionary.Add throw.
                result.Add(strKey, strValue);

                // Drops everything up to the end of the value just read; for a quoted value that
                // is the closing quote.
                strTempData = strTempData.Substring(nextValuePos + 1, strTempData.Length - nextValuePos - 1);
                strTempData = strTempData.Trim();

                equalPos = strTempData.IndexOf("=");
            }

            return result;
        }

        /// <summary>
        /// Multi-word SAP2000 names come back wrapped in double quotes, ready to write into a table
        /// line; any code not listed gives "N.A.".
        /// </summary>
        public string GetSAP2000SectShapeByJalnodexShape(string strJalnodexSectShape)
        {
            string strSAP2000Shape = "";
            switch (strJalnodexSectShape)
            {
                case "P":
                    strSAP2000Shape = "Pipe";
                    break;
                case "C":
                    strSAP2000Shape = "Channel";
                    break;
                case "B":
                    strSAP2000Shape = "Box/Tube";
                    break;
                case "T":
                    strSAP2000Shape = "Tee";
                    break;
                case "L":
                    strSAP2000Shape = "Angle";
                    break;
                case "2L":
                    strSAP2000Shape = "\"Double Angle\"";
                    break;
                case "2C":
                    strSAP2000Shape = "\"Double Channel\"";
                    break;
                case "SB":
                    strSAP2000Shape = "Rectangular";
                    break;
                case "SR":
                    strSAP2000Shape = "Circle";
                    break;
                case "H":
                    strSAP2000Shape = "\"I/Wide Flange\"";
                    break;
                default:
                    strSAP2000Shape = "N.A.";
                    break;
            }
            return strSAP2000Shape;
        }

        /// <summary>
        /// Multi-word names must arrive with their double quotes to match. Any other name,
        /// including "N.A.", gives an empty string.
        /// </summary>
        public string GetJalnodexShapeBySAP2000SectShape(string strSAP2000Shape)
        {
            string strJalnodexSectShape = "";
            switch (strSAP2000Shape)
            {
                case "Pipe":
                    strJalnodexSectShape = "P";
                    break;
                case "Channel":
                    strJalnodexSectShape = "C";
                    break;
                case "Box/Tube":
                    strJalnodexSectShape = "B";
                    break;
                case "Tee":
                    strJalnodexSectShape = "T";
                    break;
                case "Angle":
                    strJalnodexSectShape = "L";
                    break;
                case "\"Double Angle\"":
                    strJalnodexSectShape = "2L";
                    break;
                case "\"Double Channel\"":
                    strJalnodexSectShape = "2C";
                    break;
                case "Rectangular":
                    strJalnodexSectShape = "SB";
                    break;
                case "Circle":
                    strJalnodexSectShape = "SR";
                    break;
                case "\"I/Wide Flange\"":
                    strJalnodexSectShape = "H";
                    break;
            }
            return strJalnodexSectShape;
        }
    }
}
