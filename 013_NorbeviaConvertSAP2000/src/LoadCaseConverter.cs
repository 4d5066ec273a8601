/*
 * Imports each load pattern row as an STLDCase and writes the stored cases back as rows of the
 * same table. The design type is folded into a few LoadCaseType values on import and mapped back
 * by name on export. The self-weight multiplier travels between the two through strDesc.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// Converts the "LOAD PATTERN DEFINITIONS" table to load cases (STLDCase), one per row, with
    /// IDs 1, 2, 3 in row order.
    /// </summary>
    public class LoadCaseConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Set by the first exported row and never cleared, so the table header appears once per
        /// converter instance.
        /// </summary>
        private bool bHadWriteHeader = false;

        protected override void ImportData(List<string> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                Dictionary<string, string> map = SplitAndTrimByS2KFormat(arrLine[i]);
                // Rows without a LoadPat field are skipped and take no ID.
                if (!map.ContainsKey("LoadPat"))
                    continue;

                STLDCase curStld = new STLDCase();
                // The pattern name becomes the case name, which GetByName later searches.
                curStld.strName = map["LoadPat"];
                // SUPER DEAD and REDUCE LIVE fold into DEAD and LIVE; an unlisted type stays USER.
                switch (GetMapStringValueByStringKey("DesignType", map).ToUpper())
                {
                    case "DEAD":
                    case "SUPER DEAD":
                        curStld.nType = LoadCaseType.DEAD;
                        break;
                    case "LIVE":
                    case "REDUCE LIVE":
                        curStld.nType = LoadCaseType.LIVE;
                        break;
                    case "WIND":
                        curStld.nType = LoadCaseType.WIND;
                        break;
                    case "QUAKE":
                        curStld.nType = LoadCaseType.EARTHQUAKE;
                        break;
                    case "SNOW":
                        curStld.nType = LoadCaseType.SNOW;
                        break;
                }
                // For example, SelfWtMult=1 gives "SELFWEIGHT = 1". ExportData cuts off the
                // 13-character prefix to write the number back.
                curStld.strDesc = "SELFWEIGHT = " + GetMapDoubleValueByStringKey("SelfWtMult", map).ToString(CultureInfo.InvariantCulture);
                // IDs come from the count of cases already added, so they stay consecutive even
                // when rows are skipped.
                curStld.ID = Count + 1;
                Add(curStld);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"LOAD PATTERN DEFINITIONS\"\r\n");
                bHadWriteHeader = true;
            }
            STLDCase thisStld = (STLDCase)item;
            string loadCaseType;
            // SUPER DEAD and REDUCE LIVE come back as DEAD and LIVE, and any type without a case
            // here is written as OTHER.
            switch (thisStld.nType)
            {
                case LoadCaseType.DEAD:
                    loadCaseType = "DEAD";
                    break;
                case LoadCaseType.LIVE:
                    loadCaseType = "LIVE";
                    break;
                case LoadCaseType.WIND:
                    loadCaseType = "WIND";
                    break;
                case LoadCaseType.EARTHQUAKE:
                    loadCaseType = "QUAKE";
                    break;
                case LoadCaseType.SNOW:
                    loadCaseType = "SNOW";
                    break;
                default:
                    loadCaseType = "OTHER";
                    break;
            }
            // The multiplier that was read, kept as "SELFWEIGHT = n" in strDesc; a case without one
            // gives 1 for a dead pattern and 0 for the others.
            string strSelfWt = (thisStld.strDesc ?? "").StartsWith("SELFWEIGHT = ") ? thisStld.strDesc.Substring(13)
                : (thisStld.nType == LoadCaseType.DEAD ? "1" : "0");
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   LoadPat=\"{0}\"   DesignType={1}   SelfWtMult={2}\r\n",
                thisStld.strName, loadCaseType, strSelfWt);
        }

        /// <summary>
        /// Returns the load case of that name, or null.
        /// </summary>
        public STLDCase GetByName(string strStldName, bool bCaseSensitive = true)
        {
            for (int i = 0; i < m_aSIObjects.Count; i++)
            {
                STLDCase tempStlItem = m_aSIObjects.GetByIndex(i) as STLDCase;
                // The third argument of string.Compare is ignoreCase, so passing false for
                // bCaseSensitive makes the match case-insensitive. The first case with that name
                // wins.
                if (string.Compare(tempStlItem.strName, strStldName, !bCaseSensitive) == 0)
                    return tempStlItem;
            }
            return null;
        }
    }
}
