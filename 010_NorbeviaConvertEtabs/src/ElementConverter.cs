/*
 * Converts structural line and area elements between a text model made of LINE, AREA, LINEASSIGN
 * and AREAASSIGN rows and the program's Element objects. Import reads the rows in one pass.
 * Connectivity rows fill name-keyed pools, and each assign row combines a pooled connectivity with
 * a story to resolve real node IDs through m_NodeMapPool. It then sets type, section or thickness
 * and material, adds the element and maps its name/story pair to the new ID. Export runs once per
 * element: it turns node IDs into plane point numbers and story names, writes one connectivity per
 * distinct plane-point key and one assign per element, and buffers the text until the last call.
 * Both directions use base-class pools and the STORY, SECTION, THICKNESS, MATERIAL and NODE
 * converters found through EtabsService, and many failed lookups drop the row or element without
 * stopping the conversion.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using System.Globalization;
using BELSAZO.Common;

namespace Norbevia.Convert.Etabs
{
    /// <summary>
    /// Import and export share the base-class pools; the four builders and m_nCurCount declared
    /// below are used only by export.
    /// </summary>
    public class ElementConverter : AbsEtabsConverter

    {

        #region Import
        /// <summary>
        /// Rows are handled in list order, so a LINE or AREA row must come before any assign that
        /// names it, because assigns read the pools as they stand at that moment. When an assign
        /// cannot be resolved, iferror is left true and the loop moves on to the next row without
        /// adding anything.
        /// </summary>
        protected override void ImportData(System.Collections.Generic.List<string> arrLine)
        {
            
                for (int i = 0; i < arrLine.Count; i++)
                {
                    string strLine = arrLine[i];
                    // Token 0 is the row keyword. Rows with any other keyword fall through every
                    // branch and are ignored.
                    string[] line = SplitToSingle(strLine);

                    if (line[0] == "LINE")
                    {
                        // Only the connectivity is stored here. No element exists until a
                        // LINEASSIGN names this line on some story, and one LINE can give one
                        // element per story it is assigned to.
                        AddToLineElePool(line);
                    }
                    else if (line[0] == "AREA")
                    {
                        AddToAreaElePool(line);
                    }

                    else if (line[0] == "LINEASSIGN")
                    {
                        var curElement = new Element();
                        AbsEtabsConverter.e2kLine curLine = new AbsEtabsConverter.e2kLine();
                        // Token 1 is the line name from a LINE row and token 2 the story name. The
                        // story decides which real nodes the plane connectivity resolves to.
                        AbsEtabsConverter.LineElementInfo PLEI = m_LineElementPool[line[1]];
                        bool iferror = false;
                        curLine.lineName = line[1];
                        curLine.sStory = line[2];

                        // ifLower picks the story of node 1 relative to the assigned story: "1" is
                        // the story whose ID is one lower, "0" the same story and "-1" the story
                        // whose ID is one higher. Any other value skips the row.
                        if (PLEI.ifLower == "1")
                        {
                            ReturnLineTrueNodeID1(PLEI, ref iferror, ref curElement, line);
                            if (iferror) continue;
                        }
                        else if (PLEI.ifLower == "0")
                        {
                            ReturnLineTrueNodeID0(PLEI, ref iferror, ref curElement, line);
                            if (iferror) continue;
                        }
                        else if (PLEI.ifLower == "-1")
                        {
                            ReturnLineTrueNodeID11(PLEI, ref iferror, ref curElement, line);
                            if (iferror) continue;
                        }
                        else continue;

                        // The ID is Count + 1, read before Add. A row that fails afterwards
                        // continues before Add, so it never reaches the element list.
                        curElement.ID = Count + 1;
                        // The type is set before the property step, because the COMPSTRBRACE check
                        // inside GiveLineElementProperty reads it.
                        GiveLineElementType(PLEI, ref curElement);
                        GiveLineElementProperty(ref curElement, ref iferror, line);
                        if (iferror) continue;

                        // Maps the (line name, story) pair to the new element ID. A repeated pair
                        // keeps its first ID, but the duplicate element is still added.
                        if (!m_L2LPool.ContainsKey(curLine)) m_L2LPool.Add(curLine, curElement.ID);
                        Add(curElement);

                    }


                    else if (line[0] == "AREAASSIGN")
                    {
                        var curElement = new Element();
                        // Looked up by the area name in token 1. The pooled point count picks the
                        // resolver, and counts other than 3 and 4 skip the row.
                        AbsEtabsConverter.AreaElementInfo curArea = m_AreaElementPool[line[1]];
                        bool iferror = false;
                        if (curArea.snPoint == "4")
                        {
                            ReturnAreaTrueNodeID4(line, curArea, ref curElement, ref iferror);
                            if (iferror) continue;
                        }
                        else if (curArea.snPoint == "3")
                        {
                            ReturnAreaTrueNodeID3(line, curArea, ref curElement, ref iferror);
                            if (iferror) continue;
                        }
                        else continue;

                        // The type step must follow node resolution, because its FLOOR check
                        // compares the resolved node IDs.
                        GiveAreaElementType(curArea, ref curElement, ref iferror);
                        if (iferror) continue;
                        // Only QUAD elements with a nonzero fourth node ID are reordered; floors
                        // keep the order in which their nodes were resolved.
                        if (curElement.elementType == ElementType.QUAD && curElement.nodeId4 != 0)
                        {
                            SortNodesSequence(ref curElement, ref iferror);
                        }
                        if (iferror) continue;
                        GiveAreaElementProperty(ref curElement, ref iferror, line);
                        // Unlike line assigns, the ID is set after every lookup; it is still Count
                        // + 1, read just before Add.
                        curElement.ID = Count + 1;
                        AbsEtabsConverter.e2kArea curArea2 = new AbsEtabsConverter.e2kArea();
                        curArea2.planeAreaElementName = line[1];
                        curArea2.existInStory = line[2];
                        // Same name/story mapping as m_L2LPool for lines; on a duplicate pair the
                        // first ID is kept.
                        if (!m_A2APool.ContainsKey(curArea2)) m_A2APool.Add(curArea2, curElement.ID);

                        Add(curElement);
                    

                    }




                }
            
        }
        #endregion
        #region Export
        /// <summary>
        /// Called once per element. Text builds up in the four builders across calls and reaches
        /// modelBuilder only on the call where m_nCurCount equals Count, so every earlier call
        /// leaves modelBuilder unchanged. Elements that are neither line nor area types write
        /// nothing but still count toward that total.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            
                m_nCurCount++;

                // The headers are written only on the first call, so each builder opens with its
                // own section title.
                if (m_nCurCount == 1)
                {
                    m_sLconnect.AppendFormat(new CultureInfo("en-US"), "$ LINE CONNECTIVITIES\r\n");
                    m_sAconnect.AppendFormat(new CultureInfo("en-US"), "$ AREA CONNECTIVITIES\r\n");
                    m_sLassign.AppendFormat(new CultureInfo("en-US"), "$ LINE ASSIGNS\r\n");
                    m_sAassign.AppendFormat(new CultureInfo("en-US"), "$ AREA ASSIGNS\r\n");
                }


                Element ele = (Element)item;
                string strEleType = "";
                #region Line Elements
                if (ele.elementType == ElementType.BEAM || ele.elementType == ElementType.COLUMN || ele.elementType == ElementType.SBCBRACE || ele.elementType == ElementType.TENSTRBRACE || ele.elementType == ElementType.COMPSTRBRACE)
                {
                    switch (ele.elementType)
                    {
                        case ElementType.BEAM:
                            strEleType = "BEAM";
                            break;
                        case ElementType.COLUMN:
                            strEleType = "COLUMN";
                            break;
                        case ElementType.TENSTRBRACE:
                        case ElementType.COMPSTRBRACE:
                        case ElementType.SBCBRACE:
                            strEleType = "BRACE";

                            break;
                        default:
                            strEleType = "BEAM";
                            break;

                    }




                    // Both end nodes need plane point numbers in m_N2NPool. An element missing
                    // either one is written nowhere but is still counted toward the final append.
                    if (m_N2NPool.ContainsKey(ele.nodeId1) && m_N2NPool.ContainsKey(ele.nodeId2))
                    {
                        AbsEtabsConverter.PlaneNode curPlaneNodes = new AbsEtabsConverter.PlaneNode();
                        int nStoryDiff = 0;
                        // m_N2NPool turns a model node ID into its plane point number, so nodes
                        // stacked at one plan point on different stories share a number. That
                        // shared number is what lets one connectivity serve several stories.
                        curPlaneNodes.n1 = m_N2NPool[ele.nodeId1];
                        curPlaneNodes.n2 = m_N2NPool[ele.nodeId2];
                        // Line elements have no third or fourth node, so these normally become 0
                        // and the key reduces to (n1, n2, 0, 0, storey offset).
                        curPlaneNodes.n3 = (m_N2NPool.ContainsKey(ele.nodeId3)) ? m_N2NPool[ele.nodeId3] : 0;
                        curPlaneNodes.n4 = (m_N2NPool.ContainsKey(ele.nodeId4)) ? m_N2NPool[ele.nodeId4] : 0;

                        int nLowStoryID = 0;
                        int nTopStoryID = 0;
                        // The low story is that of node 1 and the top story that of node 2, the
                        // same order import uses when it places the offset story on node 1. With
                        // an offset of -1, node 1 actually sits above node 2.
                        string sLowStoryName = m_Node2StoryPool[ele.nodeId1];
                        string sTopStoryName = m_Node2StoryPool[ele.nodeId2];

                        var storLow = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByName(sLowStoryName);
                        var storTop = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByName(sTopStoryName);
                        // If either story cannot be found by name, the element is skipped; the
                        // final-count check still runs.
                        if (storLow != null && storTop != null)
                        {
                            nLowStoryID = storLow.ID;
                            nTopStoryID = storTop.ID;
                        }
                        else goto AppendOnLast;

                        // The last column written is the story offset of the first node,
                        // matching what import reads as ifLower. Example: low story ID 4, top
                        // ID 5 gives a difference of 1 and writes 1 (first node one story
                        // below), and a difference of -1 writes -1.
                        nStoryDiff = nTopStoryID - nLowStoryID;
                        curPlaneNodes.nStoryDiff = nStoryDiff;
                        #region pharse1
                        // Elements with the same plane node numbers and storey offset on different
                        // stories share one connectivity record. Only the first such element
                        // writes a LINE row, and the later ones only get an assign.
                        if (!m_PlaneNodeElementPool.ContainsKey(curPlaneNodes))
                        {
                            m_PlaneNodeElementPool.Add(curPlaneNodes, ele.ID);
                            // Differences of more than one story write no LINE row, but the key is
                            // still stored, so a later element with the same key writes none
                            // either.
                            if (nStoryDiff > 1 || nStoryDiff < -1)
                            {

                            }
                            else if (nStoryDiff == 0)
                            {
                                m_sLconnect.AppendFormat(new CultureInfo("en-US"), "  LINE  \"{0}\"  {1}  \"{2}\"  \"{3}\"  0\r\n", ele.ID, strEleType, curPlaneNodes.n1, curPlaneNodes.n2);
                            }
                            else if (nStoryDiff == -1)
                            {
                                m_sLconnect.AppendFormat(new CultureInfo("en-US"), "  LINE  \"{0}\"  {1}  \"{2}\"  \"{3}\"  -1\r\n", ele.ID, strEleType, curPlaneNodes.n1, curPlaneNodes.n2);
                            }
                            else if (nStoryDiff == 1)
                            {
                                m_sLconnect.AppendFormat(new CultureInfo("en-US"), "  LINE  \"{0}\"  {1}  \"{2}\"  \"{3}\"  1\r\n", ele.ID, strEleType, curPlaneNodes.n1, curPlaneNodes.n2);
                            }
                        }
                        #endregion
                        #region pharse2
                        // Every line element that reaches this point maps to the ID of the element
                        // that first stored its key, and that ID is the line name its assign
                        // refers to. Example: elements 12 and 40 with the same plane points and
                        // offset 0 on two stories give one row LINE "12", and both get LINEASSIGN
                        // "12", each with its own story.
                        m_E2EPool.Add(ele.ID, m_PlaneNodeElementPool[curPlaneNodes]);

                        if (m_E2EPool.ContainsKey(ele.ID) && m_Node2StoryPool.ContainsKey(ele.nodeId2))
                        {
                            // A line spanning more than one story has no record and gets no assign.
                            if (nStoryDiff > 1 || nStoryDiff < -1)
                            {
                            }
                            else
                            {
                                // The section is found by the element's proId. A missing section
                                // skips the assign and jumps straight to the final-count check.
                                Section secElement = ((SectionConverter)EtabsService.FindConvert("SECTION")).GetByID(ele.proId);
                                if (secElement == null) goto AppendOnLast;

                                // The section name written is the section ID followed by its
                                // strShape text; for example, ID 7 with strShape "B" gives "7B".
                                string strSecID = secElement.ID.ToString() + secElement.strShape;
                                if (ele.elementType != ElementType.COMPSTRBRACE)
                                {
                                    // The assign goes on the story of node 2, which is the
                                    // assigned story in the import layout. ANG carries the element
                                    // angle into the token that import reads back as the angle.
                                    m_sLassign.AppendFormat(new CultureInfo("en-US"), "  LINEASSIGN  \"{0}\"  \"{1}\"  SECTION \"{2}\"  ANG  {3}  MAXSTASPC .5  CARDINALPT 8    MESH \"POINTSANDLINES\"\r\n", m_E2EPool[ele.ID], m_Node2StoryPool[ele.nodeId2], strSecID, ele.angle);
                                }
                                else
                                {
                                    m_sLassign.AppendFormat(new CultureInfo("en-US"), "  LINEASSIGN  \"{0}\"  \"{1}\"  SECTION \"{2}\"  ANG  {3}  MINNUMSTA 3  MESH \"POINTSANDLINES\"\r\n", m_E2EPool[ele.ID], m_Node2StoryPool[ele.nodeId2], strSecID, ele.angle);
                                }
                            }

                        }
                        #endregion
                    }
                }
                #endregion
                #region Area Elements
                else if (ele.elementType == ElementType.FLOOR || ele.elementType == ElementType.QUAD || ele.elementType == ElementType.PLATEWALL || ele.elementType == ElementType.HWALL)
                {
                    // Area elements need at least three mapped nodes. The fourth is optional and
                    // becomes 0 when unmapped, which selects the three-point record below.
                    if (m_N2NPool.ContainsKey(ele.nodeId1) && m_N2NPool.ContainsKey(ele.nodeId2) && m_N2NPool.ContainsKey(ele.nodeId3))
                    {
                        AbsEtabsConverter.PlaneNode curPlaneNodes = new AbsEtabsConverter.PlaneNode();
                        curPlaneNodes.n1 = m_N2NPool[ele.nodeId1];
                        curPlaneNodes.n2 = m_N2NPool[ele.nodeId2];
                        curPlaneNodes.n3 = m_N2NPool[ele.nodeId3];
                        curPlaneNodes.n4 = (m_N2NPool.ContainsKey(ele.nodeId4)) ? m_N2NPool[ele.nodeId4] : 0;
                        #region pharse1
                        // The area key sets only the four plane numbers, so areas whose nodes have
                        // the same plane points share one AREA record whatever stories they lie
                        // on.
                        if (!m_PlaneNodeElementPool.ContainsKey(curPlaneNodes))
                        {
                            m_PlaneNodeElementPool.Add(curPlaneNodes, ele.ID);
                            if (curPlaneNodes.n4 != 0)
                            {
                                // Repeated plane numbers mean some corners lie above others at one
                                // plan point, as in a sorted wall with bottom points 5, 6 and top
                                // points 6, 5, where n2 == n3. Such quads are written as PANEL
                                // with offsets -1 -1 0 0 and the rest as FLOOR with all offsets 0.
                                // The n3/n4 pair is not among the compared pairs.
                                if (curPlaneNodes.n1 == curPlaneNodes.n2 || curPlaneNodes.n1 == curPlaneNodes.n3 || curPlaneNodes.n1 == curPlaneNodes.n4 || curPlaneNodes.n2 == curPlaneNodes.n3 || curPlaneNodes.n2 == curPlaneNodes.n4)
                                {
                                    m_sAconnect.AppendFormat(new CultureInfo("en-US"), "  AREA \"{0}\"  {1}  4  \"{2}\"  \"{3}\"  \"{4}\"  \"{5}\"  -1  -1  0  0 \r\n", ele.ID, "PANEL", curPlaneNodes.n1, curPlaneNodes.n2, curPlaneNodes.n3, curPlaneNodes.n4);
                                }
                                else
                                {
                                    m_sAconnect.AppendFormat(new CultureInfo("en-US"), "  AREA \"{0}\"  {1}  4  \"{2}\"  \"{3}\"  \"{4}\"  \"{5}\"  0  0  0  0 \r\n", ele.ID, "FLOOR", curPlaneNodes.n1, curPlaneNodes.n2, curPlaneNodes.n3, curPlaneNodes.n4);
                                }

                            }
                            else
                            {
                                // Triangles use the name of the element's type value as the area
                                // type and write three zero offsets.
                                m_sAconnect.AppendFormat(new CultureInfo("en-US"), "  AREA \"{0}\"  {1}  3  \"{2}\"  \"{3}\"  \"{4}\"  0  0  0 \r\n", ele.ID, ele.elementType, curPlaneNodes.n1, curPlaneNodes.n2, curPlaneNodes.n3);
                            }
                        }
                        #endregion
                        #region pharse2
                        // As for lines, the assign names the representative connectivity ID; area
                        // assigns have no story-span filter, so every area that reaches this point
                        // gets one.
                        m_E2EPool.Add(ele.ID, m_PlaneNodeElementPool[curPlaneNodes]);
                        if (m_E2EPool.ContainsKey(ele.ID))
                        {
                            // The thickness is found by proId. The section name written is its ID
                            // followed by strType, and the assign goes on the story of node 1.
                            Thickness thickness = ((ThicknessConverter)EtabsService.FindConvert("THICKNESS")).GetByID(ele.proId);
                            string strThicknessID = thickness.ID.ToString() + thickness.strType;

                            m_sAassign.AppendFormat(new CultureInfo("en-US"), "  AREAASSIGN  \"{0}\"  \"{1}\"  SECTION \"{2}\"  OBJMESHTYPE \"NOAUTOMESH\"\r\n", m_E2EPool[ele.ID], m_Node2StoryPool[ele.nodeId1], strThicknessID);

                        }

                        #endregion
                    }

                }
                #endregion
                // Relies on ExportData being called exactly Count times.
                AppendOnLast:
                if (m_nCurCount == Count)
                {
                    // Blocks are written in this order: line connectivities, area connectivities,
                    // line assigns, area assigns, each followed by a blank line. This puts every
                    // LINE or AREA row ahead of the assigns that name it, which is the order
                    // import needs.
                    modelBuilder.Append(m_sLconnect);
                    modelBuilder.Append("\r\n");
                    modelBuilder.Append(m_sAconnect);
                    modelBuilder.Append("\r\n");
                    modelBuilder.Append(m_sLassign);
                    modelBuilder.Append("\r\n");
                    modelBuilder.Append(m_sAassign);
                    modelBuilder.Append("\r\n");
                }
            

        }
        #endregion
        #region PrivateMethod
        /// <summary>
        /// Every type other than BRACE, COLUMN included, becomes BEAM, and BRACE becomes
        /// TENSTRBRACE, so on export an imported column is written with the BEAM keyword. The
        /// element is updated through ref and also returned.
        /// </summary>
        public Element GiveLineElementType(AbsEtabsConverter.LineElementInfo LEI, ref Element CurEle)
        {
            string strType = LEI.sType;
            switch (strType)
            {
                case "COLUMN":
                    {
                        CurEle.elementType = ElementType.BEAM;
                        break;
                    }
                case "BEAM":
                    {
                        CurEle.elementType = ElementType.BEAM;
                        break;
                    }
                case "BRACE":
                    {
                        CurEle.elementType = ElementType.TENSTRBRACE;
                        break;
                    }
                default:
                    {
                        CurEle.elementType = ElementType.BEAM;
                        break;
                    }
            }
            return CurEle;

        }
        /// <summary>
        /// In the row layout that export writes, token 4 is the value after SECTION and token 6 the
        /// value after ANG. A section name that SectionConverter does not know is no error: proId
        /// and matlId stay as they were and only the angle is set. A known section missing from
        /// m_FrameSectionPool sets iferror, since the material name comes from that pool, while an
        /// unknown material name just leaves matlId unset.
        /// </summary>
        public void GiveLineElementProperty(ref Element CurElement, ref bool iferror, string[] datalist)
        {
            string strMatl = "";
            Section curSection = ((SectionConverter)EtabsService.FindConvert("SECTION")).GetByName(datalist[4]);
            if (curSection != null)
            {
                CurElement.proId = curSection.ID;
                if (m_FrameSectionPool.ContainsKey(datalist[4]))
                {
                    strMatl = m_FrameSectionPool[datalist[4]].sMaterial;
                }
                else
                {
                    iferror = true;
                    return;
                }
                Material curMatl = ((MaterialConverter)EtabsService.FindConvert("MATERIAL")).GetByName(strMatl);
                if (curMatl != null)
                {
                    CurElement.matlId = curMatl.ID;
                }
            }
            CurElement.angle = ConvertTool.ParseDouble(datalist[6]);

            if (CurElement.elementType == ElementType.COMPSTRBRACE)
            {
                CurElement.iSub = 1;
            }


        }
        /// <summary>
        /// RAMP and FLOOR both become FLOOR with iSub 1, and a floor whose resolved node IDs
        /// contain any equal pair is rejected. PANEL and every other type become QUAD with iSub 2
        /// and iWallMembID 1, with no duplicate check. For a three-node floor, nodeId4 takes part
        /// in the comparisons with whatever value it holds after resolution.
        /// </summary>
        public void GiveAreaElementType(AbsEtabsConverter.AreaElementInfo PAE, ref Element CurEle, ref bool iferror)
        {
            string strType = PAE.sType;
            switch (strType)
            {
                case "RAMP":
                case "FLOOR":
                    {
                        CurEle.elementType = ElementType.FLOOR;
                        CurEle.iSub = 1;
                        if (CurEle.nodeId1 == CurEle.nodeId2 || CurEle.nodeId1 == CurEle.nodeId3 || CurEle.nodeId1 == CurEle.nodeId4 || CurEle.nodeId2 == CurEle.nodeId3 || CurEle.nodeId2 == CurEle.nodeId4 || CurEle.nodeId3 == CurEle.nodeId4)
                        {
                            iferror = true;
                        }

                        break;
                    }
                case "PANEL":
                    {
                        CurEle.elementType = ElementType.QUAD;
                        CurEle.iSub = 2;
                        CurEle.iWallMembID = 1;

                        break;
                    }
                default:
                    {
                        CurEle.elementType = ElementType.QUAD;
                        CurEle.iSub = 2;
                        CurEle.iWallMembID = 1;
                        break;
                    }
            }
            return;

        }
        /// <summary>
        /// Token 4 is looked up through GetByForeignID, not by name as sections are. An unknown
        /// thickness leaves the element unchanged and is no error. A known one missing from
        /// m_ThicknessPool sets iferror, and an unknown material name leaves matlId unset.
        /// </summary>
        public void GiveAreaElementProperty(ref Element CurElement, ref bool iferror, string[] datalist)
        {
            string strMatl = "";
            Thickness thickness = ((ThicknessConverter)EtabsService.FindConvert("THICKNESS")).GetByForeignID(datalist[4]);
            if (thickness != null)
            {
                CurElement.proId = thickness.ID;
                if (m_ThicknessPool.ContainsKey(datalist[4]))
                {
                    strMatl = m_ThicknessPool[datalist[4]].sMaterial;
                }
                else
                {
                    iferror = true;
                    return;
                }
                Material curMatl = ((MaterialConverter)EtabsService.FindConvert("MATERIAL")).GetByName(strMatl);
                if (curMatl != null)
                {
                    CurElement.matlId = curMatl.ID;
                }
            }

        }
        /// <summary>
        /// For ifLower "1", node 1 comes from the story whose ID is one less than the assigned
        /// story's, and node 2 from the assigned story. Example: an assigned story with ID 7 and
        /// line nodes "A" and "B" looks up "A" on story ID 6 and "B" on story ID 7. With no story
        /// at ID - 1 the row fails at once. If only one node is missing, iferror is set but the
        /// other node ID may already have been written.
        /// </summary>
        public void ReturnLineTrueNodeID1(AbsEtabsConverter.LineElementInfo LEI, ref bool iferror, ref Element CurEle, string[] datalist)
        {

            Story curstory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByForeignID(datalist[2]);
            Story LowerStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID - 1);
            if (LowerStory == null)
            {
                iferror = true;
                return;
            }

            NodeInformation LowerNInfor = new NodeInformation();
            // m_NodeMapPool keys pair a story foreign ID with a plane node foreign ID, so the same
            // plane node resolves to a different real node on each story.
            LowerNInfor.ExistInStory = LowerStory.ForeignID;
            LowerNInfor.PlaneNodeForeignID = LEI.snode1;
            NodeInformation UpperNInfor = new NodeInformation();
            UpperNInfor.ExistInStory = datalist[2];
            UpperNInfor.PlaneNodeForeignID = LEI.snode2;

            if (m_NodeMapPool.ContainsKey(LowerNInfor)) CurEle.nodeId1 = m_NodeMapPool[LowerNInfor]; else iferror = true;
            if (m_NodeMapPool.ContainsKey(UpperNInfor)) CurEle.nodeId2 = m_NodeMapPool[UpperNInfor]; else iferror = true;

        }
        /// <summary>
        /// For ifLower "0", both ends come from the assigned story with no story lookup, so this
        /// case cannot fail on a missing neighbouring story.
        /// </summary>
        public void ReturnLineTrueNodeID0(AbsEtabsConverter.LineElementInfo LEI, ref bool iferror, ref Element CurEle, string[] datalist)
        {

            NodeInformation LowerNInfor = new NodeInformation();
            LowerNInfor.ExistInStory = datalist[2];
            LowerNInfor.PlaneNodeForeignID = LEI.snode1;
            NodeInformation UpperNInfor = new NodeInformation();
            UpperNInfor.ExistInStory = datalist[2];
            UpperNInfor.PlaneNodeForeignID = LEI.snode2;

            if (m_NodeMapPool.ContainsKey(LowerNInfor)) CurEle.nodeId1 = m_NodeMapPool[LowerNInfor]; else iferror = true;
            if (m_NodeMapPool.ContainsKey(UpperNInfor)) CurEle.nodeId2 = m_NodeMapPool[UpperNInfor]; else iferror = true;

        }
        /// <summary>
        /// For ifLower "-1", node 1 comes from the story whose ID is one more than the assigned
        /// story's, and node 2 from the assigned story. With no story at ID + 1 the row fails.
        /// </summary>
        public void ReturnLineTrueNodeID11(AbsEtabsConverter.LineElementInfo LEI, ref bool iferror, ref Element CurEle, string[] datalist)
        {

            Story curstory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByForeignID(datalist[2]);
            Story UpperStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID + 1);
            if (UpperStory == null)
            {
                iferror = true;
                return;
            }

            NodeInformation LowerNInfor = new NodeInformation();
            LowerNInfor.ExistInStory = UpperStory.ForeignID;
            LowerNInfor.PlaneNodeForeignID = LEI.snode1;
            NodeInformation UpperNInfor = new NodeInformation();
            UpperNInfor.ExistInStory = datalist[2];
            UpperNInfor.PlaneNodeForeignID = LEI.snode2;

            if (m_NodeMapPool.ContainsKey(LowerNInfor)) CurEle.nodeId1 = m_NodeMapPool[LowerNInfor]; else iferror = true;
            if (m_NodeMapPool.ContainsKey(UpperNInfor)) CurEle.nodeId2 = m_NodeMapPool[UpperNInfor]; else iferror = true;

        }
        /// <summary>
        /// Rotates the four node IDs cyclically, keeping their winding, so that nodes 1 and 2
        /// become the adjacent pair that both lie at the lowest Z. Pairs are tried in the order
        /// (1,2), (2,3), (3,4), (4,1), and the first match wins. The second node of that pair must
        /// share X with the node that follows it, and Z and X are compared exactly. Example: Z = 3,
        /// 0, 0, 3 picks (2,3), requires X3 == X4 and gives the order 2, 3, 4, 1. If no adjacent
        /// pair sits at the minimum, as for a quad with a single lowest corner, iferror is set and
        /// the order is left untouched.
        /// </summary>
        public void SortNodesSequence(ref Element CurElement, ref bool iferror)
        {
            int nNode1ID = CurElement.nodeId1;
            int nNode2ID = CurElement.nodeId2;
            int nNode3ID = CurElement.nodeId3;
            int nNode4ID = CurElement.nodeId4;

            Node curnode1 = ((NodeConverter)EtabsService.FindConvert("NODE")).GetByID(nNode1ID);
            Node curnode2 = ((NodeConverter)EtabsService.FindConvert("NODE")).GetByID(nNode2ID);
            Node curnode3 = ((NodeConverter)EtabsService.FindConvert("NODE")).GetByID(nNode3ID);
            Node curnode4 = ((NodeConverter)EtabsService.FindConvert("NODE")).GetByID(nNode4ID);
            double[] Znodes = { curnode1.Z, curnode2.Z, curnode3.Z, curnode4.Z };

            if (curnode1.Z == curnode2.Z && curnode2.Z == Znodes.Min())
            {
                if (curnode2.X != curnode3.X)
                {
                    iferror = true;
                    return;
                }
            }
            else if (curnode2.Z == curnode3.Z && curnode3.Z == Znodes.Min())
            {
                if (curnode3.X != curnode4.X)
                {
                    iferror = true;
                    return;
                }
                CurElement.nodeId1 = nNode2ID;
                CurElement.nodeId2 = nNode3ID;
                CurElement.nodeId3 = nNode4ID;
                CurElement.nodeId4 = nNode1ID;
            }
            else if (curnode3.Z == curnode4.Z && curnode4.Z == Znodes.Min())
            {
                if (curnode4.X != curnode1.X)
                {
                    iferror = true;
                    return;
                }
                CurElement.nodeId1 = nNode3ID;
                CurElement.nodeId2 = nNode4ID;
                CurElement.nodeId3 = nNode1ID;
                CurElement.nodeId4 = nNode2ID;

            }
            else if (curnode4.Z == curnode1.Z && curnode1.Z == Znodes.Min())
            {
                if (curnode1.X != curnode2.X)
                {
                    iferror = true;
                    return;
                }
                CurElement.nodeId1 = nNode4ID;
                CurElement.nodeId2 = nNode1ID;
                CurElement.nodeId3 = nNode2ID;
                CurElement.nodeId4 = nNode3ID;

            }
            else
            {
                iferror = true;
                return;
            }


        }
        /// <summary>
        /// Nodes 1 and 2 may sit on a neighbouring story, while nodes 3 and 4 always come from the
        /// assigned story. If either offset is "1", nodes 1 and 2 come from the story with ID one
        /// less; otherwise, if either is "-1", from the story with ID one more; otherwise all four
        /// come from the assigned story. "1" is tested first, so offsets "1" and "-1" together take
        /// the lower story. A missing neighbouring story fails at once, while missing nodes set
        /// iferror only after all four lookups have been tried.
        /// </summary>
        public void ReturnAreaTrueNodeID4(string[] datalist, AbsEtabsConverter.AreaElementInfo PAE, ref Element CurElement, ref bool iferror)
        {
            Story curstory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByForeignID(datalist[2]);

            if (PAE.ifLower1 == "1" || PAE.ifLower2 == "1")
            {
                Story LowerStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID - 1);

                if (LowerStory == null)
                {
                    iferror = true;
                    return;
                }

                NodeInformation LowerN1Infor = new NodeInformation();
                LowerN1Infor.PlaneNodeForeignID = PAE.snode1;
                LowerN1Infor.ExistInStory = LowerStory.ForeignID;
                NodeInformation LowerN2Infor = new NodeInformation();
                LowerN2Infor.PlaneNodeForeignID = PAE.snode2;
                LowerN2Infor.ExistInStory = LowerStory.ForeignID;
                NodeInformation UpperN3Infor = new NodeInformation();
                UpperN3Infor.PlaneNodeForeignID = PAE.snode3;
                UpperN3Infor.ExistInStory = datalist[2];
                NodeInformation UpperN4Infor = new NodeInformation();
                UpperN4Infor.PlaneNodeForeignID = PAE.snode4;
                UpperN4Infor.ExistInStory = datalist[2];

                if (m_NodeMapPool.ContainsKey(LowerN1Infor)) CurElement.nodeId1 = m_NodeMapPool[LowerN1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(LowerN2Infor)) CurElement.nodeId2 = m_NodeMapPool[LowerN2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN3Infor)) CurElement.nodeId3 = m_NodeMapPool[UpperN3Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN4Infor)) CurElement.nodeId4 = m_NodeMapPool[UpperN4Infor]; else iferror = true;

            }
            else if (PAE.ifLower1 == "-1" || PAE.ifLower2 == "-1")
            {
                Story UpperStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID + 1);

                if (UpperStory == null)
                {
                    iferror = true;
                    return;
                }

                NodeInformation LowerN1Infor = new NodeInformation();
                LowerN1Infor.PlaneNodeForeignID = PAE.snode1;
                LowerN1Infor.ExistInStory = UpperStory.ForeignID;
                NodeInformation LowerN2Infor = new NodeInformation();
                LowerN2Infor.PlaneNodeForeignID = PAE.snode2;
                LowerN2Infor.ExistInStory = UpperStory.ForeignID;
                NodeInformation UpperN3Infor = new NodeInformation();
                UpperN3Infor.PlaneNodeForeignID = PAE.snode3;
                UpperN3Infor.ExistInStory = datalist[2];
                NodeInformation UpperN4Infor = new NodeInformation();
                UpperN4Infor.PlaneNodeForeignID = PAE.snode4;
                UpperN4Infor.ExistInStory = datalist[2];

                if (m_NodeMapPool.ContainsKey(LowerN1Infor)) CurElement.nodeId1 = m_NodeMapPool[LowerN1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(LowerN2Infor)) CurElement.nodeId2 = m_NodeMapPool[LowerN2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN3Infor)) CurElement.nodeId3 = m_NodeMapPool[UpperN3Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN4Infor)) CurElement.nodeId4 = m_NodeMapPool[UpperN4Infor]; else iferror = true;
            }
            else
            {
                NodeInformation N1Infor = new NodeInformation();
                N1Infor.PlaneNodeForeignID = PAE.snode1;
                N1Infor.ExistInStory = datalist[2];
                NodeInformation N2Infor = new NodeInformation();
                N2Infor.PlaneNodeForeignID = PAE.snode2;
                N2Infor.ExistInStory = datalist[2];
                NodeInformation N3Infor = new NodeInformation();
                N3Infor.PlaneNodeForeignID = PAE.snode3;
                N3Infor.ExistInStory = datalist[2];
                NodeInformation N4Infor = new NodeInformation();
                N4Infor.PlaneNodeForeignID = PAE.snode4;
                N4Infor.ExistInStory = datalist[2];

                if (m_NodeMapPool.ContainsKey(N1Infor)) CurElement.nodeId1 = m_NodeMapPool[N1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(N2Infor)) CurElement.nodeId2 = m_NodeMapPool[N2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(N3Infor)) CurElement.nodeId3 = m_NodeMapPool[N3Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(N4Infor)) CurElement.nodeId4 = m_NodeMapPool[N4Infor]; else iferror = true;
            }
        }
        /// <summary>
        /// Applies the same story rule as the four-node case to three nodes: nodes 1 and 2 may come
        /// from the neighbouring story, and node 3 always comes from the assigned story. For
        /// triangles AddToAreaElePool fills only ifLower1, so ifLower2 holds whatever a new
        /// AreaElementInfo starts with.
        /// </summary>
        public void ReturnAreaTrueNodeID3(string[] datalist, AbsEtabsConverter.AreaElementInfo PAE, ref Element CurElement, ref bool iferror)
        {
            Story curstory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByForeignID(datalist[2]);

            if (PAE.ifLower1 == "1" || PAE.ifLower2 == "1")
            {
                Story LowerStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID - 1);

                if (LowerStory == null)
                {
                    iferror = true;
                    return;
                }

                NodeInformation LowerN1Infor = new NodeInformation();
                LowerN1Infor.PlaneNodeForeignID = PAE.snode1;
                LowerN1Infor.ExistInStory = LowerStory.ForeignID;
                NodeInformation LowerN2Infor = new NodeInformation();
                LowerN2Infor.PlaneNodeForeignID = PAE.snode2;
                LowerN2Infor.ExistInStory = LowerStory.ForeignID;
                NodeInformation UpperN3Infor = new NodeInformation();
                UpperN3Infor.PlaneNodeForeignID = PAE.snode3;
                UpperN3Infor.ExistInStory = datalist[2];

                if (m_NodeMapPool.ContainsKey(LowerN1Infor)) CurElement.nodeId1 = m_NodeMapPool[LowerN1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(LowerN2Infor)) CurElement.nodeId2 = m_NodeMapPool[LowerN2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN3Infor)) CurElement.nodeId3 = m_NodeMapPool[UpperN3Infor]; else iferror = true;


            }
            else if (PAE.ifLower1 == "-1" || PAE.ifLower2 == "-1")
            {
                Story UpperStory = ((StoryConverter)EtabsService.FindConvert("STORY")).GetByID(curstory.ID + 1);

                if (UpperStory == null)
                {
                    iferror = true;
                    return;
                }

                NodeInformation LowerN1Infor = new NodeInformation();
                LowerN1Infor.PlaneNodeForeignID = PAE.snode1;
                LowerN1Infor.ExistInStory = UpperStory.ForeignID;
                NodeInformation LowerN2Infor = new NodeInformation();
                LowerN2Infor.PlaneNodeForeignID = PAE.snode2;
                LowerN2Infor.ExistInStory = UpperStory.ForeignID;
                NodeInformation UpperN3Infor = new NodeInformation();
                UpperN3Infor.PlaneNodeForeignID = PAE.snode3;
                UpperN3Infor.ExistInStory = datalist[2];


                if (m_NodeMapPool.ContainsKey(LowerN1Infor)) CurElement.nodeId1 = m_NodeMapPool[LowerN1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(LowerN2Infor)) CurElement.nodeId2 = m_NodeMapPool[LowerN2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(UpperN3Infor)) CurElement.nodeId3 = m_NodeMapPool[UpperN3Infor]; else iferror = true;

            }
            else
            {
                NodeInformation N1Infor = new NodeInformation();
                N1Infor.PlaneNodeForeignID = PAE.snode1;
                N1Infor.ExistInStory = datalist[2];
                NodeInformation N2Infor = new NodeInformation();
                N2Infor.PlaneNodeForeignID = PAE.snode2;
                N2Infor.ExistInStory = datalist[2];
                NodeInformation N3Infor = new NodeInformation();
                N3Infor.PlaneNodeForeignID = PAE.snode3;
                N3Infor.ExistInStory = datalist[2];

                if (m_NodeMapPool.ContainsKey(N1Infor)) CurElement.nodeId1 = m_NodeMapPool[N1Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(N2Infor)) CurElement.nodeId2 = m_NodeMapPool[N2Infor]; else iferror = true;
                if (m_NodeMapPool.ContainsKey(N3Infor)) CurElement.nodeId3 = m_NodeMapPool[N3Infor]; else iferror = true;

            }
        }

        /// <summary>
        /// Row layout: token 1 is the name, 2 the type, 3 and 4 the two plane node names and 5 the
        /// offset of node 1. The first LINE row with a given name wins, and later rows with that
        /// name are ignored.
        /// </summary>
        public void AddToLineElePool(string[] datalist)
        {
            AbsEtabsConverter.LineElementInfo curLineEle = new AbsEtabsConverter.LineElementInfo();
            curLineEle.sType = datalist[2];
            curLineEle.snode1 = datalist[3];
            curLineEle.snode2 = datalist[4];
            curLineEle.ifLower = datalist[5];

            string strLineName = datalist[1];
            if (!m_LineElementPool.ContainsKey(strLineName)) m_LineElementPool.Add(strLineName, curLineEle);
        }
        /// <summary>
        /// The point count in token 3 sets the layout. The node names come next, then one offset
        /// for triangles or two for quads. Other counts keep only the count, and later assigns of
        /// that name are skipped.
        /// </summary>
        public void AddToAreaElePool(string[] datalist)
        {
            string strAreaName = datalist[1];
            switch (datalist[3])
            {
                case "3":
                    {
                        AbsEtabsConverter.AreaElementInfo curArea = new AbsEtabsConverter.AreaElementInfo();
                        curArea.sType = datalist[2];
                        curArea.snPoint = datalist[3];
                        curArea.snode1 = datalist[4];
                        curArea.snode2 = datalist[5];
                        curArea.snode3 = datalist[6];
                        curArea.ifLower1 = datalist[7];

                        // As with lines, the first definition of a name is kept.
                        if (!m_AreaElementPool.ContainsKey(strAreaName)) m_AreaElementPool.Add(strAreaName, curArea);
                        break;
                    }
                case "4":
                    {
                        AbsEtabsConverter.AreaElementInfo curArea = new AbsEtabsConverter.AreaElementInfo();
                        curArea.sType = datalist[2];
                        curArea.snPoint = datalist[3];
                        curArea.snode1 = datalist[4];
                        curArea.snode2 = datalist[5];
                        curArea.snode3 = datalist[6];
                        curArea.snode4 = datalist[7];
                        curArea.ifLower1 = datalist[8];
                        curArea.ifLower2 = datalist[9];

                        if (!m_AreaElementPool.ContainsKey(strAreaName)) m_AreaElementPool.Add(strAreaName, curArea);
                        break;

                    }
                default:
                    {
                        // Other counts are pooled with their count alone, so that their assigns
                        // are skipped.
                        AbsEtabsConverter.AreaElementInfo curArea = new AbsEtabsConverter.AreaElementInfo();
                        curArea.snPoint = datalist[3];
                        if (!m_AreaElementPool.ContainsKey(strAreaName)) m_AreaElementPool.Add(strAreaName, curArea);
                        break;
                    }

            }


        }
        #endregion
        #region Privatefield
        /// <summary>
        /// Export buffers, one each for line connectivities, line assigns, area assigns and area
        /// connectivities, kept apart so they can be written block by block on the last call.
        /// </summary>
        private StringBuilder m_sLassign = new StringBuilder();
        private StringBuilder m_sLconnect = new StringBuilder();
        private StringBuilder m_sAassign = new StringBuilder();
        private StringBuilder m_sAconnect = new StringBuilder();
        /// <summary>
        /// Counts ExportData calls; it is compared with 1 to find the first call and with Count to
        /// find the last.
        /// </summary>
        private int m_nCurCount = 0;
        #endregion
        #region PublicMethod
        /// <summary>
        /// Scans m_aSIObjects by index, comparing each element's ID with strNodeID, and returns the
        /// first match or null. The cost grows with the number of elements.
        /// </summary>
        public Element GetByID(int strNodeID)
        {
            int nCount = m_aSIObjects.Count;
            for (int i = 0; i < nCount; i++)
            {
                Element curele = m_aSIObjects.GetByIndex(i) as Element;
                if (curele.ID.CompareTo(strNodeID) == 0)
                {
                    return curele;

                }
            }
            return null;
        }
        /// <summary>
        /// The material of the first line (bLine) or area element that uses property proId; 1
        /// when no such element has one.
        /// </summary>
        public int GetMatlIdByProId(int proId, bool bLine)
        {
            // A matlId of 0 counts as unset, so elements without a material are passed over, and
            // the first match in Values order wins.
            foreach (Element curele in m_aSIObjects.Values)
                if (curele.proId == proId && curele.IsLineElem() == bLine && curele.matlId != 0)
                    return curele.matlId;
            return 1;
        }
        #endregion

    }
}
