/*
 * Converts S2K frame-section rows to Section objects and back. ImportData creates one Section per
 * row through ReadData. ReadData maps the S2K shape name to a short code, fills dSize slots with
 * converted dimensions and records the row's material under the section name. ExportData reverses
 * the mapping, writing each code's S2K shape name and the same slots, with the table header only
 * before the first item. GetByName and GetDefaultyName let callers look up a stored section or its
 * material by full name.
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
    public class SectionConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Once true, later ExportData calls through this instance skip the table header.
        /// </summary>
        private bool bHadWriteHeader = false;
        /// <summary>
        /// Scans the stored objects in index order and returns the first Section whose strFullName
        /// matches, or null when none does. With bCaseSensitive false, both names are lowered with
        /// ToLower, which follows the current culture; "w12x26" then matches a stored "W12X26".
        /// </summary>
        public Section GetByName(string strSectName, bool bCaseSensitive = true)
        {
            int nCount = m_aSIObjects.Count;
            for (int i = 0; i < nCount; i++)
            {
                Section aData = m_aSIObjects.GetByIndex(i) as Section;
                string dbName = aData.strFullName;
                if (!bCaseSensitive)
                {
                    dbName = dbName.ToLower();
                    strSectName = strSectName.ToLower();
                }
                // String CompareTo uses a culture-sensitive comparison, and a zero result counts
                // as a match.
                if (dbName.CompareTo(strSectName) == 0)
                {
                    return aData;
                }
            }
            return null;
        }

        /// <summary>
        /// Each row produces one Section whose ID is one past Count as it stands just before Add. A
        /// row missing SectionName or Shape makes ReadData throw, because those keys are read
        /// without a check.
        /// </summary>
        protected override void ImportData(List<string> arrLine)
        {
            Section aData = null;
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
        /// Writes one row for the section's shape code, quoting the name and taking dimensions from
        /// the same dSize slots that ReadData fills. For "P", t3 comes from slot 0 and tw from slot
        /// 1; for "H", t2b and tfb come from slots 4 and 5. A code not listed in the switch adds no
        /// row, though the header may still be written.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"FRAME SECTION PROPERTIES 01 - GENERAL\"" + "\r\n");
                bHadWriteHeader = true;
            }
            Section aData = (Section)item;

            T_SECTBASE_D dataSect = aData.m_Sect1;
            double[] dSizePoint = dataSect.dSize;
            string sectType = aData.strShape;
            switch (sectType)
            {
                case "H":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=\"I/Wide Flange\"   t3={1}   t2={2}   tw={3}   tf={4}    t2b={5}   tfb={6}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3], dSizePoint[4], dSizePoint[5]);
                    break;
                case "B":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Box/Tube   t3={1}   t2={2}   tw={3}   tf={4}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3]);
                    break;
                case "P":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Pipe   t3={1}   tw={2}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1]);
                    break;
                case "C":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Channel   t3={1}   t2={2}   tw={3}   tf={4}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3]);
                    break;
                case "T":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Tee   t3={1}   t2={2}   tw={3}   tf={4}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3]);
                    break;
                case "L":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Angle   t3={1}   t2={2}   tw={3}   tf={4}" + "\r\n",
                        "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3]);
                    break;
                case "2C":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=\"Double Channel\"   t3={1}   t2={2}   tw={3}   tf={4}   dis={5}" + "\r\n", "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3], dSizePoint[4]);
                    break;
                case "2L":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=\"Double Angle\"   t3={1}   t2={2}   tw={3}   tf={4}   dis={5}" + "\r\n", "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1], dSizePoint[2], dSizePoint[3], dSizePoint[4]);
                    break;
                case "SB":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Rectangular   t3={1}   t2={2}" + "\r\n", "\"" + aData.strFullName + "\"", dSizePoint[0], dSizePoint[1]);
                    break;
                case "SR":
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "   SectionName={0}   Shape=Circle   t3={1}" + "\r\n", "\"" + aData.strFullName + "\"", dSizePoint[0]);
                    break;
            }
        }

        /// <summary>
        /// Maps a section's full name to the trimmed Material value of its row; a later row with
        /// the same name replaces the earlier material.
        /// </summary>
        private Dictionary<string, string> m_mapThik = new Dictionary<string, string>();
        /// <summary>
        /// Always replaces CurSect with a new Section before parsing, so the object the caller
        /// passed in is left untouched.
        /// </summary>
        private void ReadData(ref Section CurSect, string strText)
        {
            CurSect = new Section();
            Dictionary<string, string> DctData = SplitAndTrimByS2KFormat(strText);
            CurSect.strFullName = DctData["SectionName"];
            // Each recognised S2K shape name becomes a short code, and its dimensions are parsed
            // into fixed dSize slots before being converted to the target length unit. t3 goes in
            // slot 0 and t2 in slot 1, with tw and tf after them where the shape has them; Pipe
            // keeps tw in slot 1 because it has no t2. A listed field missing from the row throws,
            // since the keys are read without a check.
            switch (DctData["Shape"])
            {
                case "Channel":            //Shape= C
                    CurSect.strShape = "C";
                    // Every shape keeps tw in slot 2 and tf in slot 3, as export writes them.
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Tee":                     //Shape= T 
                    CurSect.strShape = "T";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Pipe":                    //Shape= P 
                    CurSect.strShape = "P";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["tw"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Angle":                    //Shape= L 
                    CurSect.strShape = "L";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                // Double Angle and Double Channel also store the dis value in slot 4.
                case "Double Angle":                    //Shape= 2L 
                    CurSect.strShape = "2L";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    CurSect.m_Sect1.dSize[4] = ConvertTool.ParseDouble(DctData["dis"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Double Channel":                    //Shape= 2C
                    CurSect.strShape = "2C";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    CurSect.m_Sect1.dSize[4] = ConvertTool.ParseDouble(DctData["dis"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Box/Tube":                //Shape= B
                    CurSect.strShape = "B";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Rectangular":                //Shape= SB
                    CurSect.strShape = "SB";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                case "Circle":                    //Shape= SR 
                    CurSect.strShape = "SR";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                // I/Wide Flange is the only shape that fills six slots: t2b goes in slot 4 and tfb
                // in slot 5, the two extra fields that the H export row writes.
                case "I/Wide Flange":            //Shape= H
                    CurSect.strShape = "H";
                    CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(DctData["t3"]);
                    CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(DctData["t2"]);
                    CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(DctData["tw"]);
                    CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(DctData["tf"]);
                    CurSect.m_Sect1.dSize[4] = ConvertTool.ParseDouble(DctData["t2b"]);
                    CurSect.m_Sect1.dSize[5] = ConvertTool.ParseDouble(DctData["tfb"]);
                    UnitConvert(ref CurSect.m_Sect1);
                    break;
                // Any other shape, for example Shape=General with SectionName=S1, becomes the
                // rectangle "S1_Defult" with 0.01 in slots 0 and 1. UnitConvert is not called, so
                // 0.01 is stored as is. Because the name is changed first, the material map and
                // GetByName see the suffixed name.
                default:            // Box
                    CurSect.strFullName += "_Defult";
                    CurSect.strShape = "SB";
                    CurSect.m_Sect1.dSize[0] = 0.01;
                    CurSect.m_Sect1.dSize[1] = 0.01;
                    break;
            }

            // The material is stored under the name after any suffix, so GetDefaultyName must be
            // asked with that same name.
            if (DctData.ContainsKey("Material"))
            {
                if (!m_mapThik.ContainsKey(CurSect.strFullName))
                {
                    m_mapThik.Add(CurSect.strFullName, DctData["Material"].Trim());
                }
                else
                {
                    m_mapThik[CurSect.strFullName] = DctData["Material"].Trim();
                }
            }
        }

        /// <summary>
        /// Returns the material recorded for an exact, case-sensitive full name, or an empty string
        /// when no row with that name carried a Material field.
        /// </summary>
        public string GetDefaultyName(string strSectName)
        {
            if (m_mapThik.ContainsKey(strSectName))
            {
                return m_mapThik[strSectName];
            }
            return "";
        }

        /// <summary>
        /// Converts every element of dSize, including slots the shape did not fill, using the units
        /// last set on GeomUnitMgr.
        /// </summary>
        private void UnitConvert(ref T_SECTBASE_D data)
        {
            for (int i = 0; i < data.dSize.Length; i++)
            {
                data.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.dSize[i]); // unit
            }
        }
    }
}
