/*
 * Reads AREALOAD lines into Pressure objects and writes stored pressures back as AREALOAD lines.
 * Import resolves each line's area and storey to a database element through m_A2APool, reads the
 * keyword/value fields, converts the value's units and adds the pressure with the next sequential
 * ID. Export goes the other way through the shared pools. m_E2EPool gives the output element
 * number, and m_Node2StoryPool gives the storey name of the element's second node. Any load that
 * cannot be resolved this way is skipped.
 */
namespace Norbevia.Convert.Etabs
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Text;
    using Norbevia.DataBase.Jalnodex;

    public class AreaLoadConverter : AbsEtabsConverter
    {
        protected override void ImportData(List<string> arrLine)
        {
            // Lines are selected by containing AREALOAD anywhere; a line with an unsupported TYPE
            // or DIR is skipped and the loop goes on.
            for (int i = 0; i < arrLine.Count; i++)
            {
                Pressure CurP = new Pressure();
                string strLineTemp = arrLine[i];

                bool bConcernedString = strLineTemp.Contains("AREALOAD");
                if (!bConcernedString) continue;

                bool iferror = false;
                ReadData(ref CurP, ref iferror, strLineTemp);
                if (iferror) continue;
                if (null != CurP)
                {
                
                    // IDs follow the collection size, so pressures get 1, 2, 3 in order as long as
                    // nothing else adds to this converter.
                    CurP.ID = Count + 1;
                    // Units are converted once, here on import; ExportData writes dPU as stored.
                    UnitConvert(ref CurP);
                    Add(CurP);
                }
            }
        }
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The flag is per instance and never reset, so the heading is written only before the
            // first load this converter ever exports.
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ AREA OBJECT LOADS\r\n");
                bHadWriteHeader = true;
            }

            Pressure iPress = (Pressure)item;

            // Zero pressures are not written at all.
            if (iPress.dPU == 0) return;

            int outElementNum = 0;
            int farThickNodeId = 0;
            string sGName = "";

            // Each lookup below silently drops the load when its mapping is missing: the element's
            // output number, the element itself, and its second node's storey.
            if (m_E2EPool.ContainsKey(iPress.nElemK))
                outElementNum = m_E2EPool[iPress.nElemK];
            else
                return;

            Element thatE = ((ElementConverter)EtabsService.FindConvert("ELEMENT")).GetByID(iPress.nElemK);
            if (null != thatE)
            farThickNodeId = thatE.nodeId2;
            else
                return;

            if (m_Node2StoryPool.ContainsKey(farThickNodeId))
                sGName = m_Node2StoryPool[farThickNodeId];
            else
                return;

            // GZ is written as downward GRAV, negated as on import; the other directions keep
            // their sign.
            string sDir = "GRAV";
            // Any direction not listed, GZ included, falls through to GRAV.
            switch (iPress.strDir) { case "GX": sDir = "X"; break; case "GY": sDir = "Y"; break; case "LX": sDir = "1"; break; case "LY": sDir = "2"; break; case "LZ": sDir = "3"; break; }
            // en-US formatting keeps a dot as the decimal separator whatever the machine's
            // culture; for example, dPU -2.5 in GZ is written as DIR "GRAV" FVAL 2.5.
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "  AREALOAD  \"{0}\"  \"{1}\"  TYPE \"UNIFF\"  DIR \"{2}\"  LC \"{3}\"  FVAL {4}\r\n", outElementNum, sGName, sDir, iPress.strGroup, (sDir == "GRAV" ? -1 : 1) * iPress.dPU);


        }

        private bool bHadWriteHeader = false;
        #region -- r A D D A T A --

        private void ReadData(ref Pressure CurP, ref bool iferror, string strText)
        {
            // Entry 1 of SplitToSingle's result is taken as the area name and entry 2 as the
            // storey.
            string[] same = SplitToSingle(strText);

            // 获取附着单元号
            e2kArea aa;
            aa = default(e2kArea);
            aa.planeAreaElementName = same[1];
            aa.existInStory = same[2];
            // If the pair is unknown, nElemK keeps whatever value the new Pressure holds and the
            // line is still read.
            if (m_A2APool.ContainsKey(aa))
                CurP.nElemK = m_A2APool[aa];

            Dictionary<string, string> dataMap = SplitToMap(strText);
            // The load case, written back as LC on export.
            if (dataMap.ContainsKey("LC"))
                CurP.strGroup = dataMap["LC"];
           
            // TYPE is required and only UNIFF is accepted; anything else sets iferror so
            // ImportData skips the line.
            if (!dataMap.ContainsKey("TYPE"))
            {
                iferror = true;
                return;
            }

            if (dataMap["TYPE"] == "UNIFF")
            {
                CurP.strCmd = "PRES";
                // If no element has this ID, strEtyp is left unset.
                Element element = ((ElementConverter)EtabsService.FindConvert("ELEMENT")).GetByID(CurP.nElemK);
                if (null != element)
                    CurP.strEtyp = element.elementType.ToString();
                CurP.strLType = "FACE";
            }
            else
            {
                iferror = true;
                return;
            }

            // DIR and FVAL are indexed directly, so a line without either throws
            // KeyNotFoundException; for example, DIR "GRAV" FVAL 2.5 stores GZ with -2.5 before
            // unit conversion.
            switch (dataMap["DIR"])
            {
                case "GRAV":
                    CurP.strDir = "GZ";
                    break;
                case "X":
                case "Y":
                case "Z":
                    CurP.strDir = "G" + dataMap["DIR"];
                    break;
                case "1":
                    CurP.strDir = "LX";
                    break;
                case "2":
                    CurP.strDir = "LY";
                    break;
                case "3":
                    CurP.strDir = "LZ";
                    break;
                default:
                    iferror = true;
                    return;
            }
            // GRAV is downward, so its value is stored negated in the database sign convention;
            // the other directions keep their sign.
            CurP.dPU = (dataMap["DIR"] == "GRAV" ? -1 : 1) * System.Convert.ToDouble(dataMap["FVAL"], CultureInfo.InvariantCulture);



        }

        /// <summary>
        /// Converts dPU and dP1 to dP4 with the same pressure conversion; ReadData sets only dPU,
        /// so the others are converted from whatever Pressure holds.
        /// </summary>
        private void UnitConvert(ref Pressure data)
        {
            data.dPU = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dPU);
            data.dP1 = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dP1);
            data.dP2 = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dP2);
            data.dP3 = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dP3);
            data.dP4 = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dP4);
        }
        #endregion
    }

}
