/*
 * Reads and writes load combination records. On import, ReadLineCount decides how many lines form
 * one record, and ImportData turns them into a LoadComb. That record is a header line holding the
 * name, kind, active state, flag, type and description, followed by lines of analysis type, case
 * name and factor triples. ImportData then stores the LoadComb through AddData. ExportData writes
 * the same layout back from each stored combination. FindByDesc and GetCountByName search the
 * stored combinations in dataPool.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Collections.Specialized;
using System.Globalization;

using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    public class LoadCombConverter : AbsNorbeviaConverter
    {
        public LoadCombConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        { }

        protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
        {
            // Starts at 1 so the header line at startIndex is counted; e.g. header at 10, triples
            // on 11 and 12, "NAME=" on 13 gives 3.
            int lineCount = 1;

            for (int nRow = startIndex + 1; nRow < arrLine.Count; nRow++)
            {
                string lineStr = arrLine[nRow].Trim();

                // Lines are trimmed before the test, so an indented next header still ends the
                // record; a blank line does not, and is counted.
                if (lineStr.StartsWith("NAME=") || lineStr.StartsWith("*"))
                    break;

                lineCount++;
            }

            return lineCount;
        }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] list = lineStrList[0].SplitAndTrim(",");

            LoadComb loadComb = new LoadComb();

            // Name
            loadComb.strName = list[0].Remove(0, 5);

            // ADD is the default, so any kind text that matches none of the enum names exactly
            // (case-sensitive) is imported as ADD.
            loadComb.nKind = LoadCombType.ADD;
            if (list[1] == LoadCombType.MIN.ToString())
            {
                loadComb.nKind = LoadCombType.MIN;
            }
            else if (list[1] == LoadCombType.ABS.ToString())
            {
                loadComb.nKind = LoadCombType.ABS;
            }
            else if (list[1] == LoadCombType.SRSS.ToString())
            {
                loadComb.nKind = LoadCombType.SRSS;
            }
            else if (list[1] == LoadCombType.ADD.ToString())
            {
                loadComb.nKind = LoadCombType.ADD;
            }

            // Enum.Parse is case-sensitive and throws on a name that LoadCombActive does not
            // define, so one bad active field aborts the record.
            loadComb.Active = (LoadCombActive)Enum.Parse(typeof(LoadCombActive), list[2].Trim());
            loadComb.bEs = list[3].ParseBool();
            loadComb.nType = list[4].ParseInt();
            loadComb.strDesc = list[5];

            List<string> arrCha = new List<string>();
            List<string> arrCase = new List<string>();
            List<double> arrFactor = new List<double>();

            // Every line after the header holds only triples; a line may carry several of them.
            for (int nIndex = 1; nIndex < lineStrList.Count; nIndex++)
            {
                list = lineStrList[nIndex].SplitAndTrim(",");

                // The bound Length - 2 reads only complete triples: 7 fields give triples starting
                // at 0 and 3, and the seventh field is dropped.
                for (int nStep = 0; nStep < list.Length - 2; nStep += 3)
                {
                    arrCha.Add(list[nStep]);
                    arrCase.Add(list[nStep + 1]);
                    arrFactor.Add(list[nStep + 2].ParseDouble());
                }
            }

            // The three lists are filled together, so they have the same length and index i of
            // each array describes the same case.
            int nCount = arrCase.Count;
            loadComb.strCaseName = new string[nCount];
            loadComb.strAnaType = new string[nCount];
            loadComb.dFactor = new double[nCount];

            for (int nIndex = 0; nIndex < nCount; nIndex++)
            {
                loadComb.strAnaType[nIndex] = arrCha[nIndex];
                loadComb.strCaseName[nIndex] = arrCase[nIndex];
                loadComb.dFactor[nIndex] = arrFactor[nIndex];
            }

            AddData(loadComb);
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            LoadComb loadComb = (LoadComb)item;

            string strDesc = loadComb.strDesc;
            // Descriptions are cut to their first 80 characters.
            if (strDesc.Length >= 80)
            {
                strDesc = strDesc.Substring(0, 80);
            }

            // The two fields after the description are always written as 0; ImportData does not
            // read them back.
            string strExportLine = string.Format("NAME={0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}\n"
                                        , loadComb.strName
                                        , loadComb.nKind.ToString()
                                        , loadComb.Active.ToString()
                                        , loadComb.bEs ? 1 : 0
                                        , loadComb.nType
                                        , strDesc
                                        , 0, 0);

            int nCount = loadComb.strCaseName.Length;

            // 4개씩 줄바꿈
            int nIDIndex = 0;
            // Factors use InvariantCulture, so they are written with a '.' decimal point whatever
            // the machine culture is.
            for (int nIndex = 0; nIndex < nCount; nIndex++)
            {
                strExportLine = strExportLine + string.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}",
                                                        loadComb.strAnaType[nIndex],
                                                        loadComb.strCaseName[nIndex],
                                                        loadComb.dFactor[nIndex]);

                nIDIndex++;

                // Four triples go on each line; e.g. 6 cases give a line of 4 triples ending in
                // "\n", then 2 triples joined by a comma.
                if (nIDIndex == 4)
                {
                    strExportLine += "\n";
                    nIDIndex = 0;
                }
                else if (nIndex < nCount - 1)
                {
                    strExportLine += ",";
                }
            }

            // The extra newline ends the last triple line when the count is not a multiple of
            // four.
            modelBuilder.Append(strExportLine);
            modelBuilder.Append("\n");
        }


        /// <summary>
        /// Matches strDesc against each stored description cut at its first ':' and returns the
        /// name of the first match in enumeration order, or "NonNorbeviaLoadComb" when none
        /// matches.
        /// </summary>
        string FindByDesc(string strDesc)
        {
            IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
            while (iter.MoveNext() == true)
            {
                LoadComb comb = iter.Current as LoadComb;
                string strTemp = comb.strDesc;

                if (comb.strDesc.IndexOf(':') != -1)
                    strTemp = comb.strDesc.Substring(0, comb.strDesc.IndexOf(':'));
                else
                    strTemp = comb.strDesc;

                if (strDesc == strTemp)
                    return comb.strName;
            }

            return "NonNorbeviaLoadComb";
        }

        /// <summary>
        /// Returns one more than the number of stored names that contain loadCombName as a
        /// substring; e.g. names "LC1", "LC2", "X" with "LC" give 3.
        /// </summary>
        public int GetCountByName(string loadCombName)
        {
            int nCount = 1;

            IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
            while (iter.MoveNext() == true)
            {
                LoadComb item = iter.Current as LoadComb;
                if (item.strName.Contains(loadCombName))
                    nCount++;
            }

            return nCount;
        }
    }
}
