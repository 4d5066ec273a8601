/*
 * Turns ETABS FRAMESECTION lines into Section objects with internal shape codes and size arrays,
 * and writes sections back as FRAMESECTION lines. Import splits each line into key/value fields
 * and skips names already stored. It records material and shape per name in m_FrameSectionPool,
 * maps the ETABS shape to a code with dimensions in fixed slots, converts lengths, then adds the
 * section. Export looks up the section's material through the element and material converters,
 * names the section from its ID and shape code, and writes shape-specific dimensions. A zero
 * dimension falls back to fixed default sizes. FindIfExit, GetByName and GetByID are linear scans
 * over the stored sections.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using System.Globalization;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
namespace Norbevia.Convert.Etabs
{
    /// <summary>
    /// 截面
    /// </summary>
    public class SectionConverter : AbsEtabsConverter
    {
        /// <summary>
        /// Set by the first ExportData call so the "$ FRAME SECTIONS" header is written once;
        /// nothing in this class resets it.
        /// </summary>
        bool bHadWriteHeader = false; 
        /// <summary>
        /// 导入
        /// </summary>
        /// <param name="arrLine"></param>
        protected override void ImportData(List<string> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                string curline = arrLine[i];
                #region 处理文本信息
                // Double spaces become '&' and split the fields, as for materials and shells, so a
                // name with a single space stays whole; after the name each field is a key and a
                // value, split at the first space.
                curline = curline.Replace("  ", "&");
                // Quotes are stripped so names and values are bare. Example: FRAMESECTION  "C1"
                // MATERIAL "STEEL"  SHAPE "Pipe"  D 0.5  T 0.02 becomes fields FRAMESECTION, C1,
                // MATERIAL STEEL, SHAPE Pipe, D 0.5, T 0.02.
                curline = curline.Replace("\"", "");
                string[] curData = curline.Split('&');
                Dictionary<string, string> val = new Dictionary<string, string>();
                // Fields 0 and 1 are the keyword and section name, so pairs start at index 2; for
                // the example above, val holds MATERIAL=STEEL, SHAPE=Pipe, D=0.5, T=0.02.
                for (int j = 2; j < curData.Length; j++)
                {
                    // Splitting into at most two parts keeps a value with single spaces, such as
                    // "I/Wide Flange", whole. A field with no space gives one part and is dropped,
                    // and a repeated key keeps its last value.
                    string[] kv = curData[j].Split(new char[] { ' ' }, 2);
                    if (kv.Length == 2) val[kv[0]] = kv[1];
                }
                #endregion
                #region 第一次处理数据
                // Every line is split before this test, and only FRAMESECTION lines go on; a line
                // still starting with two spaces splits into an empty first field and is skipped
                // here.
                if (curData[0] != "FRAMESECTION")
                {
                    continue;
                }
                Section CurSect = new Section();
                // The duplicate check comes before the SHAPE check, so the first stored section
                // with a name wins and later lines with that name are ignored.
                if (FindIfExit(curData[1]))
                {
                    continue;
                }
                CurSect.strFullName = curData[1];
                FrameSection tempfs=default(FrameSection);
                if(val.ContainsKey("MATERIAL"))
                {
                    tempfs.sMaterial=val["MATERIAL"];
                }
                if(val.ContainsKey("SHAPE"))
                {
                    tempfs.sShap=val["SHAPE"];
                }
                // A line without SHAPE, such as a property line, defines no section.
                else continue;
                // m_FrameSectionPool keeps the first material/shape pair seen for a name and is
                // filled only for lines that have SHAPE.
                if(!m_FrameSectionPool.ContainsKey(curData[1]))m_FrameSectionPool.Add(curData[1],tempfs);
                // Dimensions go in fixed slots of m_Sect1.dSize that ExportData reads back: slot 0
                // is D, slot 1 is B or the pipe wall T, slot 2 is TW and slot 3 is TF.
                switch (val["SHAPE"])
                {
                    // An SD section is stored as a solid rectangle of 0.1 by 0.1 with bSD cleared,
                    // so it exports as a Rectangular section.
                    case "SD":
                        CurSect.bSD = false;
                        CurSect.strShape = "SB";
                        CurSect.m_Sect1.dSize[0] = 0.1;
                        CurSect.m_Sect1.dSize[1] = 0.1;
                        break;
                    case "I/Wide Flange"://d bf tw tf
                       CurSect.strShape = "H";
                       CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                       CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(val["B"]);
                       CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(val["TW"]);
                       CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(val["TF"]);
                        break;
                    // Pipe stores the outer diameter in slot 0 and the wall thickness T in slot 1.
                    case "Pipe":
                        CurSect.strShape = "P";
                        CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                        CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(val["T"]);
                        break;
                    // Rectangular and Box/Tube both read D and B, but only Box/Tube reads wall
                    // thicknesses; the codes SB and B keep them apart on export.
                    case "Rectangular":
                        CurSect.strShape = "SB";
                        CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                        CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(val["B"]);
                        break;
                    case "Box/Tube":
                        CurSect.strShape = "B";//H B tw tf
                        CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                        CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(val["B"]);
                        CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(val["TW"]);
                        CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(val["TF"]);
                        break;
                     case "Channel"://d b tw tf
                        CurSect.strShape = "C";
                        CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                        CurSect.m_Sect1.dSize[1] = ConvertTool.ParseDouble(val["B"]);
                        CurSect.m_Sect1.dSize[2] = ConvertTool.ParseDouble(val["TW"]);
                        CurSect.m_Sect1.dSize[3] = ConvertTool.ParseDouble(val["TF"]);
                        break;
                    // Circle uses only slot 0, the diameter.
                    case "Circle":
                        CurSect.strShape = "SR";
                        CurSect.m_Sect1.dSize[0] = ConvertTool.ParseDouble(val["D"]);
                        break;
                    // An unrecognised shape is stored as a 0.01 by 0.01 rectangle with "_Defult"
                    // appended to its name, so "X1" is stored as "X1_Defult" and GetByName must be
                    // given that suffixed name.
                    default:
                        CurSect.strFullName += "_Defult";
                        CurSect.strShape = "SB";
                        CurSect.m_Sect1.dSize[0] = 0.01;
                        CurSect.m_Sect1.dSize[1] = 0.01;
                        break;
                }
                if (CurSect!=null)
                {
                    // Sizes are converted to internal length units before Add, so stored sections
                    // always hold converted values.
                    CurSect.ID=Count+1;
                    UnitConvert (ref CurSect);
                    Add(CurSect);
                }
                #endregion
            }
 
              
        }

        protected override void ExportData(Norbevia.DataBase.Jalnodex.IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The header is written before the first section, and the instance flag keeps it from
            // repeating.
            if(!bHadWriteHeader)
            {
              modelBuilder.AppendFormat(new CultureInfo("en-US"),  "$ FRAME SECTIONS\r\n");
              bHadWriteHeader=true;
            }
            Norbevia.DataBase.Jalnodex.Section jalnodexData=(Norbevia.DataBase.Jalnodex.Section)item;
            //该截面所需要的材料。
            Material mat=((MaterialConverter)EtabsService.FindConvert("MATERIAL")).GetByID(((ElementConverter)EtabsService.FindConvert("ELEMENT")).GetMatlIdByProId(jalnodexData.ID, true));
            // The material name is upper-cased to match the upper-cased section name written with
            // it.
            string strMaterialName=mat.strName.ToUpper();
            double[] dArr = jalnodexData.m_Sect1.dSize;
            // The exported name is the numeric ID joined to the shape code, so ID 3 with shape H
            // is written as "3H"; strFullName is not used.
            string strSectionName = jalnodexData.ID+jalnodexData.strShape;
            // For H, B, C, T, L, 2C and 2L the line gives D, B, TF, TW from slots 0, 1, 3, 2; when
            // any of the four is zero, the default sizes 900, 300, 25 and 12 are written instead.
            switch(jalnodexData.strShape)
            {
                case "H":
                // A zero in any dimension makes the section fall back to fixed default sizes.
                // Index 2 holds tw and index 3 tf, as import stores them.
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                     modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"I/Wide Flange\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"I/Wide Flange\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                case "B":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Box/Tube\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Box/Tube\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                // A pipe writes D and T from slots 0 and 1; when either is zero, D 700 and B 35
                // are written in their place.
                case "P":
                if (dArr[0] != 0 && dArr[1] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                  "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Pipe\"  D {2}  T {3}\r\n",
                  strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                 "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Pipe\"  D {2}  B {3}\r\n",
                 strSectionName.ToUpper(), strMaterialName, "700", "35");
                break;
                case "C":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Channel\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                 "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Channel\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                  strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                // ImportData here never assigns T, L, 2C or 2L; these cases are reached only when
                // a stored section already carries one of those codes.
                case "T":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Tee\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                 else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Tee\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                case "L":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Angle\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Angle\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                // SB covers imported Rectangular sections as well as the SD and unknown-shape
                // placeholders, whose nonzero sizes are written as stored; 900 by 300 is used only
                // when a size is zero.
                case "SB":
                if (dArr[0] != 0 && dArr[1] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Rectangular\"  D {2}  B {3}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Rectangular\"  D {2}  B {3}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300");
                break;
                // A circle needs only a nonzero diameter; otherwise D 900 is written.
                case "SR":
                if (dArr[0] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Circle\"  D {2}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Circle\"  D {2}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900");
                break;
                case "2C":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Double Channel\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Double Channel\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                case "2L":
                if (dArr[0] != 0 && dArr[1] != 0 && dArr[2] != 0 && dArr[3] != 0)
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Double Angle\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, dArr[0], dArr[1], dArr[3], dArr[2]);
                else modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Double Angle\"  D {2}  B {3}  TF {4}  TW {5}\r\n",
                strSectionName.ToUpper(), strMaterialName, "900", "300", "25", "12");
                break;
                // Any other shape code is written as a 100 by 100 Rectangular section, whatever
                // sizes it holds.
                default:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "  FRAMESECTION  \"{0}\"  MATERIAL \"{1}\"  SHAPE \"Rectangular\"  D {2}  B {3}\r\n",
                    strSectionName.ToUpper(), strMaterialName, "100", "100");
                break;
                
                    
            }
                
        }

        /// <summary>
        /// Each entry of both size arrays is converted in place, including the unused slots of
        /// m_Sect1 and all of m_Sect2.
        /// </summary>
        private void UnitConvert(ref Norbevia.DataBase.Jalnodex.Section data)
        {
            for (int i = 0; i < data.m_Sect1.dSize.Length; i++)
            {
                data.m_Sect1.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.m_Sect1.dSize[i]);
            }
            for (int i = 0; i < data.m_Sect2.dSize.Length; i++)
            {
                data.m_Sect2.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.m_Sect2.dSize[i]);
            }
        }

         /// <summary>
         /// A linear scan run once per imported line, so import time grows with the square of the
         /// section count. String.CompareTo is culture-sensitive, so equality follows
         /// current-culture rules.
         /// </summary>
         protected bool FindIfExit(string SectionFullName)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Section curSect = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Section;
                string strName = curSect.strFullName;
                if (strName.CompareTo(SectionFullName) == 0)
                    return true;
            }
            return false;

        }

        /// <summary>
        /// Returns the first section whose full name compares equal, or null; names of unknown
        /// shapes carry the "_Defult" suffix added on import.
        /// </summary>
        public Norbevia.DataBase.Jalnodex.Section GetByName(string SectName)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Section curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Section;
                string strName = curNode.strFullName;
                if (strName.CompareTo(SectName) == 0)
                {
                    return curNode;
                }
            }

            return null;
        }
        /// <summary>
        /// Returns the first section with the given ID, or null; int.CompareTo returns 0 only for
        /// equal values.
        /// </summary>
        public Norbevia.DataBase.Jalnodex.Section GetByID(int strNodeID)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Section curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Section;
                if(curNode.ID.CompareTo(strNodeID) == 0)
                {
                    return curNode;
                }
            }

            return null;
        }
    }
}
