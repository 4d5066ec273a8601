/*
 * Reads SAP2000 frame and area connectivity, section assignment and insertion point rows into
 * Element objects, and writes those elements back out as five SAP2000 tables. On import,
 * ImportData splits each line on ';' and passes each piece to a reader chosen by Command.
 * Connectivity rows create elements whose IDs come from the shared group-name map and whose joints
 * are resolved through m_NodeMap. Assignment rows later find those elements by their
 * "Frame"/"Area" group name and set proId and matlId, so joints, sections, thicknesses and
 * materials must already be loaded before the matching rows here. On export, each call appends
 * rows to per-table buffers, and the buffers are joined into the model only on the call whose
 * running count equals Count.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;
using Norbevia.Convert.SAP2000;
using BELSAZO.Common;

namespace Norbevia.Convert.SAP2000
{
    public class ElementConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Keys are the lowercased type plus flag, e.g. "Frame" + "12" gives "frame12". Frames and
        /// areas share this one map, so their IDs run in a single sequence in the order first seen:
        /// Frame 1 gets 1, Frame 2 gets 2, and Area 1 gets 3.
        /// </summary>
        private Dictionary<string,int> m_mapGroup2ID = new Dictionary<string,int>();

        /// <summary>
        /// Frame tables are built up in these buffers during export and copied into the model only
        /// after the last element.
        /// </summary>
        private StringBuilder m_sSectConnectivity = new StringBuilder();
        private StringBuilder m_sSectAssignments = new StringBuilder();

        /// <summary>
        /// Area tables are buffered the same way and flushed together with the frame tables.
        /// </summary>
        private StringBuilder m_sThikConnectivity = new StringBuilder();
        private StringBuilder m_sThikAssignments = new StringBuilder();

        private StringBuilder m_sOffSetAssignments = new StringBuilder();//偏心

        /// <summary>
        /// Counts ExportData calls. A value of 1 triggers the table headers, and reaching Count
        /// triggers the flush; it is never reset.
        /// </summary>
        int m_nCurCount = 0;
        /// <summary>
        /// Matches the type+flag pair case-insensitively and returns its stored ID, or 0 when the
        /// pair was never added.
        /// </summary>
        public int GetIDByGroupName(string strType,string strFlag)
        {
            string strKey = MakeGroupName(strType, strFlag);
            if (m_mapGroup2ID.ContainsKey(strKey))
                return m_mapGroup2ID[strKey];
            return 0;
        }
        /// <summary>
        /// Looks up a full group name such as "Frame12" after lowercasing it; 0 means not found.
        /// </summary>
        public int GetIDByGroupName(string strGroupName)
        {
            string strKey = strGroupName.ToLower();
            if (m_mapGroup2ID.ContainsKey(strKey))
                return m_mapGroup2ID[strKey];
            return 0;
        }
        /// <summary>
        /// Proposes map size + 1 as the next ID, so the first three distinct names get 1, 2 and 3.
        /// If the name already exists, the proposed ID is dropped and the stored one is returned.
        /// </summary>
        public int AddGroupName(string strType, string strFlag)
        {
            int nID = m_mapGroup2ID.Count + 1;
            return AddGroupName(strType, strFlag, nID);
        }
        /// <summary>
        /// Adding an existing name keeps its first ID, so a repeated Frame or Area name always
        /// yields the same element ID.
        /// </summary>
        public int AddGroupName(string strType, string strFlag,int nID)
        {
            string strKey = MakeGroupName(strType, strFlag);
            
            if (m_mapGroup2ID.ContainsKey(strKey))
                return m_mapGroup2ID[strKey]; //有了

            m_mapGroup2ID.Add(strKey,nID);
            return nID;
        }

        private string MakeGroupName(string strType, string strFlag)
        {
            return (strType + strFlag).ToLower();
        }

        /// <summary>
        /// Searches the loaded elements in order, comparing strGroup, which holds the type prefix
        /// plus the SAP2000 name with its case kept. Returns the first match or null. With
        /// bCaseSensitive false, both sides are lowercased before each comparison.
        /// </summary>
        public Element GetByName(string strElemName,bool bCaseSensitive=true)
        {
            int nCnt = this.m_aSIObjects.Count;
            for(int i=0;i<nCnt;i++)
            {
                Element elem = this.m_aSIObjects.GetByIndex(i) as Element;
                string strGroupName = elem.strGroup;
                if(!bCaseSensitive)
                {
                    strGroupName = strGroupName.ToLower();
                    strElemName = strElemName.ToLower();
                }
                if(strGroupName.CompareTo(strElemName)==0)
                {
                    return elem;
                }
            }
            return null;
        }

        /// <summary>
        /// Element numbers are the IDs themselves, so this returns its input unchanged.
        /// </summary>
        public int GetNoById(int nID)
        {
            return nID;
        }

        /// <summary>
        /// Finds the first element with at least three nodes whose node list contains every key in
        /// lstKey, in any order; frames, with two nodes, are never matched. Example: keys {5,6,7}
        /// match an area with nodes [7,5,6,9]. An empty key array matches the first such element. A
        /// result of 0 means no match with a positive ID.
        /// </summary>
        public int GetAreaNoBy4NodeK(ref int[] lstKey)
        {
            int nElemID = 0;
            int nCnt = this.m_aSIObjects.Count;
            for (int i = 0; i < nCnt; i++)
            {
                Element elem = this.m_aSIObjects.GetByIndex(i) as Element;
                if (elem.GetNodeCount() >= 3)//至少三点
                {
                    List<int> lstNodes = elem.GetNodeList();
                    bool bIsFind = true;
                    for (int j = 0; j < lstKey.GetLength(0); j++)
                    {
                        if (!lstNodes.Contains(lstKey[j]))
                        {
                            bIsFind = false;
                        }
                    }
                    if (bIsFind)
                    {
                        nElemID = GetNoById(elem.ID);
                        if (nElemID > 0)
                            return nElemID;
                    }
                }
            }
            return nElemID;
        }

        protected override void ImportData(List<string> arrLine)
        {
           
            Element curElem = null;
            int nCnt = arrLine.Count;
            // Tracks elements already added during this import. An area repeated on a later row
            // then only adds joints to the first element instead of creating a second one.
            Dictionary<int, Element> mapElem = new Dictionary<int, Element>();
            for (int i=0;i<nCnt;i++)
            {
                //整行字符串
                string strLront = arrLine[i];
                // One line may hold several rows separated by ';', and empty pieces are skipped.
                string[] vals = SplitAndTrim(strLront, ";");
                foreach(string v in vals)
                {
                    if (v.Length < 1)
                        continue;
                    if (Command == EConventCmd.FrameConnect || Command == EConventCmd.AreaConnect)
                    {
                        ReadDataConnect(ref curElem, v, ref mapElem);
                    }else if(Command == EConventCmd.FrameSectAssign || Command == EConventCmd.AreaSectAssign)
                    {
                        ReadDataSectAssign(v);
                    }else if(Command == EConventCmd.AreaOffSetAssign)
                    {
                        ReadDataOffSetAssign(v);
                    }
                    // curElem is set only by connectivity rows. After each one, the element is
                    // added to the collection the first time its ID appears.
                    if (curElem != null)
                    {
                        if(!mapElem.ContainsKey(curElem.ID))
                        {
                            this.Add(curElem);
                            mapElem.Add(curElem.ID,curElem);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Must be called once per element, Count times in all. The first call writes the five
        /// table headers, and the call that makes m_nCurCount equal Count appends the buffers to
        /// modelBuilder; earlier calls leave modelBuilder untouched.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            m_nCurCount++;
            if(m_nCurCount == 1)
            {
                // The en-US culture keeps number formatting independent of the machine's locale.
                m_sSectConnectivity.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"CONNECTIVITY - FRAME\"\r\n");
                m_sSectAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"FRAME SECTION ASSIGNMENTS\"\r\n");

                m_sThikConnectivity.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"CONNECTIVITY - AREA\"\r\n");
                m_sThikAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"AREA SECTION ASSIGNMENTS\"\r\n");

                m_sOffSetAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"FRAME INSERTION POINT ASSIGNMENTS\"\r\n");
            }

            Element elem = (Element)item;
            // Truss, column, beam, brace and void types go to the frame tables, while plate, wall
            // and the two plane types go to the area tables. Any other type writes nothing but
            // still counts toward the flush.
            if (elem.elementType == ElementType.TRUSS || elem.elementType == ElementType.COLUMN || elem.elementType == ElementType.BEAM
                    || elem.elementType == ElementType.LINEARBRACE || elem.elementType == ElementType.VOIDELEMENT) //和STAAD的梁单元区分类似
            {
                // Frames are written under their numeric element ID, so a frame imported as "B7"
                // and given ID 3 is exported as Frame=3.
                Section sect = (Section)SAP2000Service.GetSectionMgr().Get(elem.proId);
                Material mtl = (Material)SAP2000Service.GetMaterialMgr().Get(elem.matlId);
                string strSAPSectShape = GetSAP2000SectShapeByJalnodexShape(sect.strShape);
                //连接
                m_sSectConnectivity.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Frame={0}   JointI={1}   JointJ={2}   IsCurved=No\r\n", elem.ID, elem.nodeId1, elem.nodeId2);
                // The section name is wrapped in double quotes; the material name is written as
                // stored.
                m_sSectAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Frame={0}   SectionType={1}   AnalSect={2}   MatProp={3}\r\n", elem.ID, strSAPSectShape,"\"" + sect.strFullName + "\"", mtl.strName);
                // An Offtype that is not one of the nine two-letter codes is written as the
                // centroid, 10.
                string strSAPOffCnt = GetSAP2000OffSetType(sect.Offtype);
                //偏心
                m_sOffSetAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Frame={0}   CardinalPt={1}   Mirror2=No   Transform=Yes\r\n", elem.ID, strSAPOffCnt);

            }else if(elem.elementType == ElementType.PLATE || elem.elementType == ElementType.WALL || elem.elementType == ElementType.PLSTRS || elem.elementType == ElementType.PLSTRN)//和STAAD的板类型进行区分
            {
                // Area rows always list four joints from nodeId1..nodeId4, while NumJoints reports
                // GetNodeCount().
                Thickness th = (Thickness)SAP2000Service.GetThicknessMgr().Get(elem.proId);
                Material mtl = (Material)SAP2000Service.GetMaterialMgr().Get(elem.matlId);

                //连接
                m_sThikConnectivity.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Area={0}   NumJoints={1}   Joint1={2}   Joint2={3}   Joint3={4}   Joint4={5}\r\n", elem.ID, elem.GetNodeCount(), elem.nodeId1, elem.nodeId2, elem.nodeId3, elem.nodeId4);
                m_sThikAssignments.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Area={0}   Section={1}   MatProp={2}\r\n", elem.ID, th.DBName, mtl.strName);

            }
            // Tables are appended in fixed order (frame connectivity, frame sections, area
            // connectivity, area sections, insertion points) with blank lines between them. An
            // empty table still gets its header.
            if(m_nCurCount == Count)
            {
                modelBuilder.Append(m_sSectConnectivity);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sSectAssignments);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sThikConnectivity);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sThikAssignments);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sOffSetAssignments);
            }
        }
      
        ////////////////////////////////////////////////////////////////////////////////
        private void ReadDataConnect(ref Element data,string strText, ref Dictionary<int, Element> mapElem)
        {
            // A fresh Element is created for every row. For an area already read, it is swapped
            // below for the existing element.
            data = new Element();
            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);

                // Frame rows always become COLUMN elements, whatever the member is. JointI and
                // JointJ are resolved to node IDs by joint name, so those names must already be in
                // m_NodeMap from the joint import.
                if(map.ContainsKey("Frame"))
                {
                    data.ID  = this.AddGroupName("Frame", GetMapStringValueByStringKey("Frame", map));
                    data.strGroup = "Frame" + map["Frame"];
                    data.elementType = ElementType.COLUMN;
                    data.nodeId1 = m_NodeMap[map["JointI"]];//通过名称获取节点以前保存的ID
                    data.nodeId2 = m_NodeMap[map["JointJ"]];
                }else if(map.ContainsKey("Area"))
                {
                    // Because AddGroupName returns the stored ID for a name already seen, mapElem
                    // can tell a continuation row from a new area.
                    data.ID= this.AddGroupName("Area", GetMapStringValueByStringKey("Area", map));

                    if (mapElem.ContainsKey(data.ID))
                    {
                        data = mapElem[data.ID];
                        // Continuation rows only append Joint1..Joint4 to m_lstNodes, stopping at
                        // the first missing key. nodeId1..4 are not changed, and the early return
                        // keeps the element's current proId and matlId.
                        for (int k = 0; k < 4; k++)
                        {
                            string strKey = "Joint" + (k + 1).ToString();
                            if (!map.ContainsKey(strKey))
                                break;
                            int nNodeID = m_NodeMap[map["Joint" + (k + 1).ToString()]];
                            data.m_lstNodes.Add(nNodeID);
                        }
                        return;
                    }
                    else
                    {
                    data.strGroup = "Area" + map["Area"];
                    data.elementType = ElementType.PLATE;
                    data.iSub = 1;//默认就说平面（程序里默认没有墙或楼板的概念，全都默认楼板）
                    //节点可能有3个或者4个
                    int nCntNode = GetMapIntValueByStringKey("NumJoints", map);
                    // NumJoints is capped at 4. NumJoints=3 loads Joint1..Joint3, and NumJoints=6
                    // loads only Joint1..Joint4, into both the numbered node slots and m_lstNodes.
                    nCntNode = Math.Min(nCntNode,4);
                    for (int k = 0; k < nCntNode; k++)
                    {
                        int nNodeID = m_NodeMap[map["Joint" + (k + 1).ToString()]];//通过名称获取节点以前保存的ID
                        data.SetNodeIDbyNum(k + 1, nNodeID);
                        data.m_lstNodes.Add(nNodeID);
                    }
                    }
                }
            //临时先赋予1
            data.proId = 1;
            // These defaults hold until a section assignment row overrides them.
            data.matlId = 1;
            
        }

        /// <summary>
        /// Runs on section assignment rows and needs the element already read from the connectivity
        /// table. The element is found by "Frame" or "Area" plus the name, case-sensitively.
        /// </summary>
        private void ReadDataSectAssign(string strText)
        {
            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);
            if (map.ContainsKey("Frame"))
            {
                Element elem = (Element)this.GetByName("Frame"+map["Frame"],true);
                Section sect = SAP2000Service.GetSectionMgr().GetByName(map["AnalSect"],true);
                Material mtl = null;
                // For frames MatProp is optional. Without it, or when no material has that name,
                // the material comes from the default name the section manager gives for AnalSect.
                if(map.ContainsKey("MatProp"))
                {
                    mtl = SAP2000Service.GetMaterialMgr().GetByName(map["MatProp"],true);
                }
                if(mtl==null)
                {
                    string strMtl = SAP2000Service.GetSectionMgr().GetDefaultyName(map["AnalSect"]);
                    mtl = SAP2000Service.GetMaterialMgr().GetByName(strMtl,true);
                }

                // Both IDs are reset to 1 first, so a failed section or material lookup leaves 1
                // rather than an older value.
                elem.proId = 1;
                elem.matlId = 1;
                if (sect != null)
                {
                    elem.proId = sect.ID;
                }
                if(mtl!=null)
                {
                    elem.matlId = mtl.ID;
                }
            }
            else if (map.ContainsKey("Area"))
            {
                Element elem = (Element)this.GetByName("Area"+map["Area"],true);
                Thickness th = SAP2000Service.GetThicknessMgr().GetByName(map["Section"],true);
                // Areas read MatProp unconditionally. When no material matches, they fall back to
                // the thickness manager's default material name for the section.
                Material mtl = SAP2000Service.GetMaterialMgr().GetByName(map["MatProp"],true);
                if (mtl == null)
                {
                    string strMtl = SAP2000Service.GetThicknessMgr().GetDefaultyName(map["Section"]);
                    mtl = SAP2000Service.GetMaterialMgr().GetByName(strMtl, true);
                }
                elem.proId = 1;
                elem.matlId = 1;
                if (th != null)
                {
                    elem.proId = th.ID;
                }
                if (mtl != null)
                {
                    elem.matlId = mtl.ID;
                }
            }
        }

        /// <summary>
        /// The insertion point is stored on the frame's Section, found through proId, so section
        /// assignments must be read first. Frames sharing a section share one insertion point, and
        /// the last row read for any of them sets it.
        /// </summary>
        private void ReadDataOffSetAssign(string strText)
        {
            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);
            if (map.ContainsKey("Frame"))
            {
                Element elem = (Element)this.GetByName("Frame" + map["Frame"],true);
                Section sect = (Section)SAP2000Service.GetSectionMgr().Get(elem.proId);

                if(sect!=null)
                {
                    sect.Offtype = GetJalnodexOffSetType( map["CardinalPt"]);
                }
            }
        }

        /// <summary>
        /// Codes are a horizontal letter L, C or R followed by a vertical B, C or T, mapped to
        /// quoted SAP2000 cardinal points 1 to 9. For example, "RT" gives "\"9 (top right)\"", and
        /// unknown codes give the centroid, 10.
        /// </summary>
        private string GetSAP2000OffSetType(string sJalnodexOffSetType)
        {
            string sRes = "\"10 (centroid)\"";
            switch(sJalnodexOffSetType)
            {
                case "LB":
                    sRes="\"1 (bottom left)\"";
                    break;
                case "CB":
                    sRes="\"2 (bottom center)\"";break;
                case "RB":
                    sRes="\"3 (bottom right)\"";break;
                case "LC":
                    sRes="\"4 (middle left)\"";break;
                case "CC":
                    sRes="\"5 (middle center)\"";break;
                case "RC":
                    sRes="\"6 (middle right)\"";break;
                case "LT":
                    sRes="\"7 (top left)\"";break;
                case "CT":
                    sRes="\"8 (top center)\"";break;
                case "RT":
                    sRes="\"9 (top right)\"";break;
                default:
                    break;

            }
            return sRes;
        }

        /// <summary>
        /// Inverse of GetSAP2000OffSetType, except that 5, 10 and any unmatched text all become
        /// "CC". A centroid on import is therefore exported as 5, middle center.
        /// </summary>
        private string GetJalnodexOffSetType(string sSAPOffSetType)
        {
            string sJalnodexOffType = "CC";
            switch(sSAPOffSetType)
            {
                case "1 (bottom left)":
                    sJalnodexOffType = "LB";
                    break;
                case "2 (bottom center)":
                    sJalnodexOffType = "CB";
                    break;
                case "3 (bottom right)":
                    sJalnodexOffType = "RB";
                    break;
                case "4 (middle left)":
                    sJalnodexOffType = "LC";
                    break;
                case "5 (middle center)":
                    sJalnodexOffType = "CC";
                    break;
                case "6 (middle right)":
                    sJalnodexOffType = "RC";
                    break;
                case "7 (top left)":
                    sJalnodexOffType = "LT";
                    break;
                case "8 (top center)":
                    sJalnodexOffType = "CT";
                    break;
                case "9 (top right)":
                    sJalnodexOffType = "RT";
                    break;
                case "10 (centroid)":
                    sJalnodexOffType = "CC";
                    break;
                default:
                    break;
            }
            return sJalnodexOffType;
        }
    }
}
