/*
 * Converts S2K area-section rows to Thickness objects and back. ImportData creates one Thickness
 * per row through ReadData, which reads the name and thickness, converts lengths and records the
 * row's material by name. ExportData writes one shell row per item, with the header printed only
 * before the first one. GetByName and GetDefaultyName look up stored items and their materials by
 * name.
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
    public class ThicknessConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Returns the first object in index order whose DBName matches, or null when none does.
        /// Both names are lowered with ToLower when bCaseSensitive is false.
        /// </summary>
        public Thickness GetByName(string strThickName, bool bCaseSensitive = true)
        {
            int nCount = m_aSIObjects.Count;
            for (int i = 0; i < nCount; i++)
            {
                Thickness aData = m_aSIObjects.GetByIndex(i) as Thickness;
                string dbName = aData.DBName;
                if (!bCaseSensitive)
                {
                    dbName = dbName.ToLower();
                    strThickName = strThickName.ToLower();
                }
                if (dbName.CompareTo(strThickName) == 0)
                {
                    return aData;
                }
            }
            return null;
        }

        protected override void ImportData(List<string> arrLine)
        {
            Thickness aData = null;
            for (int i = 0; i < arrLine.Count; i++)
            {
                string strText = arrLine[i];
                ReadData(ref aData, strText);
                if (aData != null)
                {
                    aData.ID = Count + 1;
                    Add(aData);
                }
            }
        }

        /// <summary>
        /// Only dThickIn is written as Thickness; MatAngle, AreaType and Type are fixed text on
        /// every row.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"AREA SECTION PROPERTIES\"" + "\r\n");
                bHadWriteHeader = true;
            }
            Thickness aData = (Thickness)item;
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   Section={0}   MatAngle=0   AreaType=Shell   Type=Plate-Thick   Thickness={1}" + "\r\n", aData.DBName, aData.dThickIn);
        }

        private bool bHadWriteHeader = false;
        /// <summary>
        /// Section and Thickness are read without a check, so a row lacking either throws. A
        /// thickness of zero or less becomes 1 before conversion, so a row with Thickness=0 exports
        /// as 1 converted into the target unit.
        /// </summary>
        private void ReadData(ref Thickness CurThick, string strText)
        {
            Dictionary<string, string> DctData = SplitAndTrimByS2KFormat(strText);
            CurThick = new Thickness();
            CurThick.strDBName = DctData["Section"].Trim();
            CurThick.dThickIn = ConvertTool.ParseDouble(DctData["Thickness"]);
            if (CurThick.dThickIn <= 0)
            {
                CurThick.dThickIn = 1;
            }
            // dThickOut is converted as well, though this method does not assign it.
            UnitConvert(ref CurThick);

            if (DctData.ContainsKey("Material"))
            {
                if (!m_mapThik.ContainsKey(CurThick.strDBName))
                {
                    m_mapThik.Add(CurThick.strDBName, DctData["Material"].Trim());
                }
                else
                {
                    m_mapThik[CurThick.strDBName] = DctData["Material"].Trim();
                }
            }
        }

        /// <summary>
        /// Keyed by the trimmed Section value. A repeated name takes the later row's material, and
        /// GetDefaultyName returns an empty string for an unknown name.
        /// </summary>
        private Dictionary<string, string> m_mapThik = new Dictionary<string, string>();
        public string GetDefaultyName(string strSectName)
        {
            if (m_mapThik.ContainsKey(strSectName))
            {
                return m_mapThik[strSectName];
            }
            return "";
        }
        private void UnitConvert(ref Thickness data)
        {
            data.dThickIn = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.dThickIn); 	 // Thickness for Membrane action(change to section unit "m"), h1
            data.dThickOut = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.dThickOut);    // Thickness for Bending action(change to section unit "m"), hb
        }
    }
}
