/*
 * Converts shell property lines of an ETABS text model into Thickness records, and Thickness
 * records back into SHELLPROP lines. ImportData keeps only lines carrying PROPTYPE and splits them
 * into key/value pairs. It records each property's material and types in m_ThicknessPool under its
 * name, then adds a Thickness with a length-converted thickness. ExportData writes a section
 * header on its first call, then one SHELLPROP line per record, taking the material from whatever
 * element uses the property. GetByForeignID and GetByID find stored records by linear search.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

using BELSAZO.Common;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;
#endregion

namespace Norbevia.Convert.Etabs
{
    public class ThicknessConverter : AbsEtabsConverter
    {
        /// <summary>
        /// Set on the first ExportData call so the header is written once per converter instance;
        /// nothing shown resets it.
        /// </summary>
        private bool bHadWriteHeader = false;

        #region FromNorbevia_ToEtabs

        protected override void ImportData(List<string> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                //idx，sname，smaterial，sproperty，...
                string str = arrLine[i];
                // Only shell property lines carry PROPTYPE, so every other line is skipped here.
                if(!str.Contains("PROPTYPE"))
                    continue;

                str = str.Replace("\"", "");
                // Quotes are stripped and each double space becomes '&' so fields split on it;
                // single spaces stay inside a field, and a run of four spaces yields an empty
                // field.
                str = str.Replace("  ", "&");

                string[] arrSplitLine = str.Split('&');
                string sName = arrSplitLine[1];

                //1.简单表格
                Dictionary<string, string> val = new Dictionary<string, string>();
                // val is filled from the split fields and read by key below, e.g. MATERIAL,
                // PROPTYPE, TYPE and TM.
                val = mySplitEtabs(arrSplitLine, ref val);

                ThicknessInfo item = new ThicknessInfo();
                if (val.ContainsKey("MATERIAL")) item.sMaterial = val["MATERIAL"];
                if (val.ContainsKey("PROPTYPE")) item.sProptype = val["PROPTYPE"];
                if (val.ContainsKey("TYPE")) item.sType = val["TYPE"];
                // Only the first entry for a name is pooled; a repeated name still produces a new
                // Thickness below.
                if (!m_ThicknessPool.ContainsKey(sName))
                    m_ThicknessPool.Add(sName, item);

                Thickness data = new Thickness();
                // IDs follow the current Count, so with no records yet the first gets 1.
                data.ID = Count + 1;
                data.ForeignID = sName;
                // Imported records are always tagged VALUE, so exporting them goes through the
                // SLAB/SHELL/THIN branch.
                data.strType = "VALUE";
                data.bSame = true;
                // WALL and SLAB take their thickness from TM; DECK and any other type get 0.1,
                // which is unit-converted like any read value.
                switch (val["PROPTYPE"])
                {
                    case "WALL":
                        if (val["TM"] != "" || val["TM"] != null)
                            data.dThickIn = ConvertTool.ParseDouble(val["TM"]);
                        break;
                    case "SLAB":
                        if (val["TM"] != "" || val["TM"] != null)
                            data.dThickIn = ConvertTool.ParseDouble(val["TM"]);
                        break;
                    case "DECK":
                        data.dThickIn = 0.1;
                        data.bSame = true;
                        break;
                    default:
                        data.dThickIn = 0.1;
                        data.bSame = true;
                        break;
                }

                UnitConvert(ref data);
                if (data != null && data.ID != 0)
                    Add(data);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ WALL/SLAB/DECK PROPERTIES\r\n");
                bHadWriteHeader = true;
            }

            Thickness dataItem = (Thickness)item;
            // The ETABS name is the ID joined to the type, e.g. ID 3 with type VALUE gives
            // "3VALUE".
            string sid = dataItem.ID + dataItem.strType;

            // Each shell is written with the material of the area elements that use it,
            // upper-cased.
            Material data = ((MaterialConverter)EtabsService.FindConvert("MATERIAL")).GetByID(((ElementConverter)EtabsService.FindConvert("ELEMENT")).GetMatlIdByProId(dataItem.ID, false));
            string sMaterial = data.strName.ToUpper();
            // The material is looked up before this switch even though the STIFFENED branch writes
            // no material or thickness; every other branch writes dThickIn as both TM and TB.
            switch (dataItem.strType)
            {
                case "VALUE":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "  SHELLPROP  \"{0}\"  MATERIAL \"{1}\"  PROPTYPE \"{2}\"  TYPE \"{3}\"  PLATETYPEPROPTYP \"{4}\"  TM {5}  TB {6}\r\n",
                    sid, sMaterial, "SLAB", "SHELL", "THIN", dataItem.dThickIn, dataItem.dThickIn);
                    break;
                case "STLWALL":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "  SHELLPROP  \"{0}\"  MATERIAL \"{1}\"  PROPTYPE \"{2}\"  TYPE \"{3}\"  PLATETYPEPROPTYP \"{4}\"  TM {5}  TB {6}\r\n",
                    sid, sMaterial, "WALL", "PLATE", "THIN", dataItem.dThickIn, dataItem.dThickIn);
                    break;
                case "STIFFENED":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "  SHELLPROP  \"{0}\"  PROPTYPE \"{1}\"  TYPE \"{2}\"\r\n",
                    sid, "DECK", "MEMBRANE");
                    break;
                default:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "  SHELLPROP  \"{0}\"  MATERIAL \"{1}\"  PROPTYPE \"{2}\"  TYPE \"{3}\"  ONEWAY \"{4}\"  TM {5}  TB {6}\r\n",
                    sid, sMaterial, "SLAB", "MEMBRANE", "YES", dataItem.dThickIn, dataItem.dThickIn);
                    break;
            }
        }

        private void UnitConvert(ref Thickness data)
        {
            // Uses the geometry unit manager that UnitConverter.ImportData initialises from the
            // file's UNITS line.
            data.dThickIn = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.dThickIn);
            data.dThickOut = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.dThickOut);
        }

        #endregion

        #region GetItem
        /// <summary>
        /// Returns the first record whose ForeignID compares equal to sName, or null when none
        /// does.
        /// </summary>
        public Thickness GetByForeignID(string sName)
        {
            int nCount = m_aSIObjects.Count;
            for (int i = 0; i < nCount; i++)
            {
                var tempItem = m_aSIObjects.GetByIndex(i) as Thickness;
                string tempName = tempItem.ForeignID;
                if (tempName.CompareTo(sName) == 0)
                {
                    return tempItem;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first record with this integer ID, or null when none does.
        /// </summary>
        public Thickness GetByID(int strNodeID)
        {
            int nCount = m_aSIObjects.Count;
            for (int i = 0; i < nCount; i++)
            {
                var tempItem = m_aSIObjects.GetByIndex(i) as Thickness;
                if (tempItem.ID.CompareTo(strNodeID) == 0)
                {
                    return tempItem;
                }
            }
            return null;
        }
        #endregion
    }
}
