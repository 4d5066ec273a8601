/*
 * Reads the S2K program-control row that names the file's units. It sets up the geometry and load
 * unit managers to convert from those units to m and kn, and it writes a program-control row back
 * out.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia;
using System.Globalization;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using BELSAZO.Common;

namespace Norbevia.Convert.SAP2000
{
    public class UnitConvert : AbsSAP2000Converter
    {
        private bool bHadWriteHeader = false;
        /// <summary>
        /// Only the first line is parsed, and only when it yields more than one field. CurrUnits is
        /// then split at commas, so "KN, mm, C" gives force KN and length mm. Only the first Unit
        /// is stored, but a later call still re-initialises both unit managers.
        /// </summary>
        protected override void ImportData(List<string> arrLine)
        {
            Dictionary<string, string> DctData = new Dictionary<string, string>();
            string strText = arrLine[0];
            DctData = SplitAndTrimByS2KFormat(strText);
            if (DctData.Count > 1)
            {
                string[] tt = DctData["CurrUnits"].Split(',');
                Unit aData = new Unit();
                aData.strForce = tt[0].Trim();
                aData.strLength = tt[1].Trim();
                aData.ID = 1;
                if (Count < 1)
                {
                    Add(aData);
                }

                IUnitMgr.Instance().GeomUnitMgr.Initial(aData.strLength, aData.strForce, "m", "kn");
                IUnitMgr.Instance().LoadUnitMgr.Initial(aData.strLength, aData.strForce, "m", "kn");
                // The values are read into KN and m, so those are the units an export declares.
                aData.strForce = "KN";
                aData.strLength = "m";
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"PROGRAM CONTROL\"" + "\r\n");
                bHadWriteHeader = true;
            }
            Unit aData = (Unit)item;
            // The third CurrUnits field is always written as C, whatever was read.
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   ProgramName=SAP2000   Version=15.1.0   CurrUnits=\"{0}, {1}, C\"" + "\r\n", aData.strForce, aData.strLength);
        }

        /// <summary>
        /// Fetches the Unit with ID 1, the ID that ImportData assigns.
        /// </summary>
        public Unit GetUnit()
        {
            return (Unit)Get(1);
        }
    }
}
