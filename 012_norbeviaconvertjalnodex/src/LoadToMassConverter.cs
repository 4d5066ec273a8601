/*
 * Reads and writes the load-to-mass block. ImportModel scans from startIndex for the start line,
 * then reads one settings line with the direction, four flags and gravity. The lines after that,
 * up to the end line, hold case name and factor pairs. It builds a single LoadMass from the whole
 * block, converts its gravity unit and stores it. ExportModel writes the command and settings
 * once, then the case pairs of every stored item. The empty ImportData and ExportData are not
 * needed, because both overrides do the whole job themselves.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Collections.Specialized;

using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;


namespace norbevia.convert.jalnodex
{
    public class LoadToMassConverter : AbsNorbeviaConverter
    {
        /// <summary>
        /// Only the command is given; description and expression are passed to the base as empty
        /// strings.
        /// </summary>
        public LoadToMassConverter(string commmand)
            : base(commmand, "", "")
        { }

        /// <summary>
        /// Only dGrav is converted, using the geometry length conversion.
        /// </summary>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            LoadMass dataTemp = (LoadMass)data;
            dataTemp.dGrav = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(dataTemp.dGrav);
        }

        protected override void ImportData(StringCollection lineStrList)
        {}

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {}


        public override int ImportModel(ref List<string> arrLine, int startIndex)
        {
            // isStart marks that the start line has been seen; nLineNum equal to 1 means the next
            // line is the settings line.
            bool isStart = false;
            string lineStr;

            List<string> casenames = new List<string>();
            List<double> factorValues = new List<double>();
            LoadMass load = new LoadMass();

            int nLineNum = 0;
            for (int nIndex = startIndex; nIndex < arrLine.Count; nIndex++)
            {
                lineStr = arrLine[nIndex].Trim();

                // The end line counts only after the start line, and every branch below needs
                // isStart, so lines before the start line are skipped.
                if (isStart == true && IsEndLine(lineStr) == true)
                {
                    break;
                }
                else if (IsStartLine(lineStr))
                {
                    isStart = true;
                    nLineNum++;
                }
                else if (isStart == true && nLineNum == 1)
                {
                    // The settings line has six fields in a fixed order: direction, the nodal,
                    // beam, floor and pressure flags, then gravity.
                    string[] list = lineStr.SplitAndTrim(",");

                    load.strDir = list[0];
                    load.bNodal = list[1].ParseBool();
                    load.bBeam = list[2].ParseBool();
                    load.bFloor = list[3].ParseBool();
                    load.bPres = list[4].ParseBool();
                    load.dGrav = list[5].ParseDouble();

                    nLineNum++;
                }
                else if (isStart == true && lineStr.Length > 0)
                {
                    // Blank lines are skipped; Length - 1 reads only complete pairs, so 5 fields
                    // give pairs at 0 and 2 and the fifth is dropped.
                    string[] list = lineStr.SplitAndTrim(",");

                    for (int nStep = 0; nStep < list.Length - 1; nStep += 2)
                    {
                        casenames.Add(list[nStep]);

                        double factorValue = list[nStep + 1].ParseDouble();

                        factorValues.Add(factorValue);
                    }
                }
            }

            // Both lists are filled together, so their lengths match and the arrays stay
            // index-aligned.
            int nCount = casenames.Count;
            load.caseName = new string[nCount];
            load.FactorValue = new double[nCount];

            for (int nIndex = 0; nIndex < nCount; nIndex++)
            {
                load.caseName[nIndex] = casenames[nIndex];
                load.FactorValue[nIndex] = factorValues[nIndex];
            }


            // Both arrays have the same length, so this stores the block only when it held at
            // least one case pair; a block with only settings is dropped.
            if (load.caseName.Length > 0 || load.FactorValue.Length > 0)
            {
                IJalnodexObject jalnodex = load;
                // Gravity is converted before storing, so stored values are already in the
                // converted unit.
                ConvertUnit(ref jalnodex);
                AddData(load);
            }

            // Returns startIndex as given, whatever number of lines the loop consumed.
            return startIndex;
        }

     
        public override void ExportModel(ref StringBuilder modelBuilder)
        {
            // With nothing stored, only the trailing newline on the last line is written.
            if (dataPool.Count != 0)
            {
                // The command and settings line are written once, from the first item in
                // enumeration order; later items add only their case lines.
                bool bStart = true;

                IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
                while (iter.MoveNext() == true)
                {
                    LoadMass stored = (LoadMass)iter.Current;
                    // Converts a copy before writing, so the stored object keeps its values.
                    IJalnodexObject jalnodex = new LoadMass { strDir = stored.strDir, bNodal = stored.bNodal, bBeam = stored.bBeam, bFloor = stored.bFloor,
                        bPres = stored.bPres, dGrav = stored.dGrav, caseName = stored.caseName, FactorValue = stored.FactorValue };
                    ConvertUnit(ref jalnodex);
                    LoadMass load = (LoadMass)jalnodex;
                    if (bStart == true)
                    {
                        // Flags are written as YES or NO, and the en-US culture gives gravity a
                        // '.' decimal point.
                        modelBuilder.AppendFormat(new CultureInfo("en-US"),
                                "{0}\n   {1},   {2},   {3},   {4},   {5},   {6}\n",
                                command,
                                load.strDir,
                                load.bNodal ? "YES" : "NO",
                                load.bBeam ? "YES" : "NO",
                                load.bFloor ? "YES" : "NO",
                                load.bPres ? "YES" : "NO",
                                load.dGrav);

                        bStart = false;
                    }

                    int caseNum = load.caseName.Length;
                    int nIndexID = 0;
                    string exportLine = string.Empty;

                    for (int nStep = 0; nStep < caseNum; nStep++)
                    {
                        exportLine += string.Format(CultureInfo.InvariantCulture, "{0}, {1}", load.caseName[nStep], load.FactorValue[nStep]);
                        nIndexID++;

                        // Five pairs go on each line; e.g. 7 cases give five pairs ending in "\n",
                        // then two pairs joined by a comma.
                        if (nIndexID == 5)
                        {
                            exportLine += "\n";
                            nIndexID = 0;
                        }
                        else if (nStep < caseNum - 1)
                        {
                            exportLine += ",";
                        }
                    }

                    modelBuilder.Append(exportLine);
                    modelBuilder.Append("\n");
                }
            }

            // Ends the block with a blank line.
            modelBuilder.Append("\n");
        }
    }
}
