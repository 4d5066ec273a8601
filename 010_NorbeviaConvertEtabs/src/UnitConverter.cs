/*
 * Reads the model's UNITS line into a Unit record and sets up the geometry and load unit managers
 * to convert from the file's units into m and kN. On export it writes the program and control
 * headers once, then a UNITS line.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;

using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.Etabs
{
    public class UnitConverter : AbsEtabsConverter
    {
        #region ToData

        protected override void ImportData(List<string> arrLine)
        {
            Unit temp = new Unit();
            for (int i = 0; i < arrLine.Count; i++)
            {
                string str = arrLine[i];
                str = str.Replace("\"", "");

                List<string> arrSplitLine = new List<string>();
                int nLen = Split(ref arrSplitLine, str);
                // An empty line ends the whole import, not just this iteration.
                if (nLen <= 0)
                    return;

                if (arrSplitLine[0] != "UNITS")
                {
                    //在此仅考虑一个单位系统，多般采用的做法也是一个
                    return;
                }

                // Field 1 is the force unit and field 2 the length unit, the same order the export
                // writes them in.
                temp.strForce = arrSplitLine[1];
                temp.strLength = arrSplitLine[2];
                Add(temp);

                // Both managers get the file's length and force first, then m and kn as the target
                // units.
                IUnitMgr.Instance().GeomUnitMgr.Initial(temp.strLength,temp.strForce,"m","kn");
                IUnitMgr.Instance().LoadUnitMgr.Initial(temp.strLength,temp.strForce,"m","kn");
                // The values are read into KN and M, so those are the units an export declares.
                temp.strForce = "KN";
                temp.strLength = "M";
            }
        }

        #endregion

        private bool bHadWriteHeader = false;

        #region FromData

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ PROGRAM INFORMATION\r\n");
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "  PROGRAM  \"ETABS\"  VERSION \"9.7.1\"\r\n\r\n");
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ CONTROLS\r\n");
                bHadWriteHeader = true;
            }

            Unit dataItem = (Unit)item;
            // Units are written upper-cased, e.g. a record holding kn and m becomes "KN" "M".
            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  UNITS  \"{0}\"  \"{1}\"\r\n", dataItem.strForce.ToUpper(), dataItem.strLength.ToUpper());
        }
        #endregion
    }
}
