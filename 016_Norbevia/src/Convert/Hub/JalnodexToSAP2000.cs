/*
 * Copies a structural model held by a JalnodexConvertService into the managers of a
 * SAP2000ConvertService. Convert2Sap2000 is the entry point: it runs one stage per kind of data,
 * and each stage reads a pool or map from the source service and adds its items to the matching
 * manager fetched from the target. Most stages pass items through unchanged. Sections get their
 * database sizes rescaled to the current length unit, elements get a group name, and loads get IDs
 * from the target manager's current count, so each ID depends on what was added before it. The
 * class is reached through a lazily created shared instance.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;

using norbevia.convert;
using norbevia.convert.jalnodex;
using Norbevia.DataBase.Jalnodex;
using DataBaseXml;
using Norbevia.Convert.SAP2000;

namespace Norbevia.Convert.Hub
{
    public class JalnodexToSAP2000
    { 
        /// <summary>
        /// Backing field for Instance; it stays null until the getter is first read.
        /// </summary>
        private static JalnodexToSAP2000 _Instance;

        /// <summary>
        /// Creates the instance on first read and returns that same object on every later read.
        /// </summary>
        public static JalnodexToSAP2000 Instance
        {
            get 
            {
                if(_Instance == null)
                    _Instance = new JalnodexToSAP2000();
                return _Instance; 
            }
        }

        /// <summary>
        /// Runs the stages in a fixed sequence. SAP2000Converter is passed by ref, but no stage
        /// reassigns it; every change goes through the managers it returns.
        /// </summary>
        public void Convert2Sap2000(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            ConvertUnit(JalnodexMgr, ref SAP2000Converter);
            ConvertNode(JalnodexMgr, ref SAP2000Converter);
            ConvertGridLine(JalnodexMgr, ref SAP2000Converter);
            ConvertMaterial(JalnodexMgr, ref SAP2000Converter);
            ConvertSection(JalnodexMgr, ref SAP2000Converter);
            ConvertThickness(JalnodexMgr, ref SAP2000Converter);
            ConvertElement(JalnodexMgr, ref SAP2000Converter);
            ConvertConstraint(JalnodexMgr, ref SAP2000Converter);
            ConvertRigidLink(JalnodexMgr, ref SAP2000Converter);
            ConvertLoadCase(JalnodexMgr, ref SAP2000Converter);
            ConvertPointLoad(JalnodexMgr, ref SAP2000Converter);
            ConvertLineLoad(JalnodexMgr, ref SAP2000Converter);
            ConvertAreaLoad(JalnodexMgr, ref SAP2000Converter);
        }

        private void ConvertUnit(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            // The unit is built from the source's design force and length strings and added once
            // per conversion.
            Unit unit = new Unit(JalnodexMgr.strDes_Force, JalnodexMgr.strDes_Length);
            SAP2000Converter.GetUnitMgr().Add(unit);
        }

        private void ConvertNode(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool Nodes = JalnodexMgr.GetNodePool();
            // Pool items are stored as the keys of NorbeviaDataPool, so iteration walks Keys and
            // ignores the values.
            foreach (IJalnodexObject item in Nodes.Keys)
            {
                 SAP2000Converter.GetNodeMgr().Add(item);
            }
        }

        private void ConvertGridLine(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool GLines = JalnodexMgr.GetGridLinePool();
            foreach (IJalnodexObject item in GLines.Keys)
            {
                SAP2000Converter.GetGridLineMgr().Add(item);
            }
        }

        private void ConvertMaterial(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool Matls = JalnodexMgr.GetMatlPool();
            foreach (IJalnodexObject item in Matls.Keys)
            {
                SAP2000Converter.GetMaterialMgr().Add(item);
            }
        }

        private void ConvertSection(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool Sections = JalnodexMgr.GetSectionPool();

            // The section database path has to be set here, before the GetData lookups in the loop
            // below read from it.
            SectionDBMgr.INST.SetXmlFilePath(norbevia.util.AppPathService.INST.DataSectionXmlPath);

            double dMulti = 1;
            // The length unit comes from the global IUnitMgr, not from JalnodexMgr.strDes_Length,
            // which ConvertUnit uses. Lowercasing and trimming let " MM " match "mm".
            string sUnit = IUnitMgr.Instance().GeomUnitMgr.DesUnit_Length.ToLower().Trim();
            // The multiplier turns millimetre sizes into the target unit. For example, a 300 mm
            // size becomes 0.3 for "m", 30 for "cm" and about 11.811 for "in". Any unit not listed
            // gives -1.
            switch (sUnit)
            {
                case "m":
                    dMulti = 1e-3;
                    break;
                case "mm":
                    dMulti = 1;
                    break;
                case "cm":
                    dMulti = 1e-1;
                    break;
                case "in":
                    dMulti = 3.937E-2;
                    break;
                case "ft":
                    dMulti = 3.2808E-3;
                    break;
                default:
                    dMulti = -1;
                    break;
            }

            foreach (IJalnodexObject item in Sections.Keys)
            {
                Section m_Section = (Section)item;
                // Only GENERAL sections whose first part reports DBType 1 have their sizes looked
                // up and rescaled. All other sections are added exactly as they came.
                if ((m_Section.type == SectionType.GENERAL) && (m_Section.m_Sect1.DBType() == 1)) // DB 단면이고
                {
                    SectionData m_Info = new SectionData();
                    SectionDBMgr.INST.GetData(m_Section.m_Sect1.strName, ref m_Info);
                    // Only indexes 0 to 9 of dSizeList are multiplied, so the loop reads ten
                    // entries from the list that GetData filled.
                    for (int i = 0; i < 10; i++)
                    {
                        m_Info.dSizeList[i] *= dMulti;
                    }
                    // The rescaled list replaces the section's dSize before the section is handed
                    // to the section manager.
                    m_Section.m_Sect1.dSize = m_Info.dSizeList;
                }

                SAP2000Converter.GetSectionMgr().Add(item);
            }
        }

        /// <summary>
        /// Element에는 Line Element, Plane Element가 있으나 Sap2000에서는 2차원 면요소가 존재하지 않음
        /// 따라서 Plane Element의 경우 Area Groip 이라는 이름의 Group이 사용됨.
        /// </summary>
        private void ConvertElement(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool Elements = JalnodexMgr.GetElementPool();
            foreach (IJalnodexObject item in Elements.Keys)
            {
                // The group name is set on this new Element built from the pool item, and it is
                // this copy that gets added.
                Element m_Elem = new Element(item as Element);
                //Plane Element의 경우 Group Name을 임의로 Area로 시작하게 정의, section Group Name과 다르게 정의
                if (m_Elem.elementType == ElementType.PLANAR || m_Elem.elementType == ElementType.PLANE_STRESS ||
                    m_Elem.elementType == ElementType.SOLID)
                {
                    // Planar, plane-stress and solid elements are also registered through
                    // AddGroupName. For element 12 the group is "Area12"; any other element type
                    // gets "Frame12" with no AddGroupName call.
                    SAP2000Converter.GetElementMgr().AddGroupName("Area", item.ID.ToString(), item.ID);
                    m_Elem.strGroup = "Area" + item.ID.ToString();
                }
                else
                { 
                    m_Elem.strGroup = "Frame" + item.ID.ToString();
                }
                SAP2000Converter.GetElementMgr().Add(m_Elem);
            }
        }

        private void ConvertThickness(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            // Thickness items are forwarded unchanged, in pool key order.
            NorbeviaDataPool Elements = JalnodexMgr.GetThicknessPool();
            foreach (IJalnodexObject item in Elements.Keys)
            {
                SAP2000Converter.GetThicknessMgr().Add(item);
            }
        }

        private void ConvertConstraint(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool Constraints = JalnodexMgr.GetConstraintPool();
            foreach (IJalnodexObject item in Constraints.Keys)
            {
                SAP2000Converter.GetConstraintMgr().Add(item);
            }
        }

        private void ConvertRigidLink(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool RigidLinks = JalnodexMgr.GetRigidlinkPool();
            foreach (IJalnodexObject item in RigidLinks.Keys)
            {
                SAP2000Converter.GetRigidLinkMgr().Add(item);
            }
        }

        private void ConvertLoadCase(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool LoadCase = JalnodexMgr.GetSTLDCasePool();
            foreach (IJalnodexObject item in LoadCase.Keys)
            {
               SAP2000Converter.GetLoadCaseMgr().Add(item);
            }
        }

        private void ConvertPointLoad(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            // Point loads come grouped in a map rather than a pool, and the map key becomes each
            // load's group.
            Dictionary<string, List<ConLoad>> PointLoads = JalnodexMgr.GetConLoadMap();
            foreach (string Key in PointLoads.Keys)
            {
                for (int i = 0; i < PointLoads[Key].Count; i++)
                {
                    ConLoad pointLoad = PointLoads[Key][i];
                    pointLoad.strGroup = Key;

                    // The ID is read before Add, so the count plus one is the next number.
                    // Starting from an empty manager, IDs run 1, 2, 3 across all keys.
                    pointLoad.ID = SAP2000Converter.GetPointLoadMgr().GetCount() + 1;
                    SAP2000Converter.GetPointLoadMgr().Add(pointLoad);
                }
            }
        }
        private void ConvertLineLoad(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            Dictionary<string, List<BeamLoad>> LineLoads = JalnodexMgr.GetBeamLoadMap();
            foreach (string Key in LineLoads.Keys)
            {
                for (int i = 0; i < LineLoads[Key].Count; i++)
                {
                    BeamLoad lineLoad = LineLoads[Key][i];

                    lineLoad.strGroup = Key;
                    // Numbered the same way as point loads, but from the line-load manager's own
                    // count, so both sequences can start at 1.
                    lineLoad.ID = SAP2000Converter.GetLineLoadMgr().GetCount() + 1;
                    SAP2000Converter.GetLineLoadMgr().Add(lineLoad);
                }
            }
        }
        /// <summary>
        /// Commits the load being built, then returns a fresh load rebuilt from the source flrLoad
        /// fields. Add must come before Count is read, or the new load would repeat the committed
        /// load's ID.
        /// </summary>
        private FloorLoad AddAndCopyFloorLoad(SAP2000ConvertService SAP2000Converter, FloorLoad flrLoad, FloorLoad m_flrLoad)
        {
            SAP2000Converter.GetAreaLoadMgr().Add(m_flrLoad);
            FloorLoad next = new FloorLoad(flrLoad.strName, flrLoad.iDist, flrLoad.dAngle, flrLoad.iSBeam, flrLoad.dSbang, flrLoad.dSbuw, flrLoad.strDir,
                                                                        flrLoad.bProj, flrLoad.strDesc, flrLoad.strGroup, ref flrLoad.lstKey);
            next.ID = SAP2000Converter.GetAreaLoadMgr().Count + 1;
            return next;
        }

        private void ConvertAreaLoad(JalnodexConvertService JalnodexMgr, ref SAP2000ConvertService SAP2000Converter)
        {
            NorbeviaDataPool FloorLoadPool = JalnodexMgr.GetFloorLoadPool();
            foreach (IJalnodexObject loadItem in FloorLoadPool.Keys)
            {
                FloorLoad flrLoad = loadItem as FloorLoad;
                // The type pool is scanned once per floor load. Every type whose strName equals
                // the floor load's name produces its own area loads, so two types with the same
                // name give two sets.
                NorbeviaDataPool FloorLoadTypePool = JalnodexMgr.GetFloorLoadTypePool();
                foreach(IJalnodexObject typeloadItem in FloorLoadTypePool.Keys)
                {
                    FloorLoadType floorLoadtype = typeloadItem as FloorLoadType;
                    if (floorLoadtype.strName != flrLoad.strName)
                        continue;
                    FloorLoad m_flrLoad = new FloorLoad(flrLoad.strName, flrLoad.iDist, flrLoad.dAngle, flrLoad.iSBeam, flrLoad.dSbang, flrLoad.dSbuw, flrLoad.strDir,
                                                                                flrLoad.bProj, flrLoad.strDesc, flrLoad.strGroup, ref flrLoad.lstKey);
                    m_flrLoad.ID = SAP2000Converter.GetAreaLoadMgr().Count + 1;
                    // Cases are checked from 1 to 4 and one area load is added per non-empty
                    // case, carrying that case and its load.
                    bool bCaseSet = false;
                    if (floorLoadtype.strCase1 != "")
                    {
                        m_flrLoad.strGroup = floorLoadtype.strCase1;
                        m_flrLoad.dAngle = floorLoadtype.dLoad1;
                        bCaseSet = true;
                    }
                    // Example: if only cases 1 and 3 are set, case 1 fills the first copy. Case 3
                    // commits that copy through AddAndCopyFloorLoad, and the fresh copy takes case
                    // 3, which is added after case 4 is checked.
                    if (floorLoadtype.strCase2 != "")
                    {
                        if (bCaseSet) m_flrLoad = AddAndCopyFloorLoad(SAP2000Converter, flrLoad, m_flrLoad);
                        m_flrLoad.strGroup = floorLoadtype.strCase2;
                        m_flrLoad.dAngle = floorLoadtype.dLoad2;
                        bCaseSet = true;
                    }
                    if (floorLoadtype.strCase3 != "")
                    {
                        if (bCaseSet) m_flrLoad = AddAndCopyFloorLoad(SAP2000Converter, flrLoad, m_flrLoad);
                        m_flrLoad.strGroup = floorLoadtype.strCase3;
                        m_flrLoad.dAngle = floorLoadtype.dLoad3;
                        bCaseSet = true;
                    }
                    // Case 4 does not set bCaseSet because nothing after it reads the flag.
                    if (floorLoadtype.strCase4 != "")
                    {
                        if (bCaseSet) m_flrLoad = AddAndCopyFloorLoad(SAP2000Converter, flrLoad, m_flrLoad);
                        m_flrLoad.strGroup = floorLoadtype.strCase4;
                        m_flrLoad.dAngle = floorLoadtype.dLoad4;
                    }
                    // Adds the last load that was filled. If all four cases are empty, this is
                    // still reached, and the copy is added with flrLoad's own group and dAngle.
                    SAP2000Converter.GetAreaLoadMgr().Add(m_flrLoad);
                }
            }

            Dictionary<string, List<Pressure>> Loads = JalnodexMgr.GetPressureMap();
            foreach (string Key in Loads.Keys)
            {
                foreach (Pressure m_Load in Loads[Key])
                {
                    // The load value is dPU when it is non-zero, otherwise dP1. For example, dP1 =
                    // 2 and dPU = 0 give 2, while dPU = -3 gives -3.
                    double dU = m_Load.dP1;

                    if (Math.Abs(m_Load.dPU) > 0)
                    {
                        dU = m_Load.dPU;
                    }

                    // Element and load types are compared as exact, case-sensitive strings.
                    // Pressures matching none of the branches add nothing.
                    if (m_Load.strEtyp == "PLATE")
                    {
                        if (m_Load.strLType == "FACE")
                        {
                            // Mapping : 면적하중
                            FloorLoad floorLoad = new FloorLoad();
                            floorLoad.ID = SAP2000Converter.GetAreaLoadMgr().Count + 1;
                            // Face loads use iDist 5, while edge loads below use the edge number
                            // plus 5.
                            floorLoad.iDist = 5;
                            floorLoad.strGroup = Key;
                            floorLoad.strDir = m_Load.strDir;
                            // The element key goes into the first slot of lstKey, and the pressure
                            // value is stored in dAngle.
                            floorLoad.lstKey[0] = m_Load.nElemK;
                            floorLoad.dAngle = dU;
                            SAP2000Converter.GetAreaLoadMgr().Add(floorLoad);
                        }
                        else if (m_Load.strLType == "EDGE")
                        {
                            // Edge pressures need a positive edge number. For example, edge 2
                            // gives iDist 7, and an edge of 0 or less is skipped.
                            if (m_Load.nEdge <= 0) continue;
                            // Mapping : 면변분포하중(FLOOR_EDGELOAD)
                            FloorLoad floorLoad = new FloorLoad();
                            floorLoad.ID = SAP2000Converter.GetAreaLoadMgr().Count + 1;
                            floorLoad.iDist = m_Load.nEdge + 5;
                            floorLoad.strGroup = Key;
                            floorLoad.strDir = m_Load.strDir;
                            floorLoad.lstKey[0] = m_Load.nElemK;
                            floorLoad.dAngle = dU;
                            SAP2000Converter.GetAreaLoadMgr().Add(floorLoad);
                        }

                    }
                    else if (m_Load.strEtyp == "PLANE")
                    {
                        // Plane pressures are handled like plate edge pressures: a non-positive
                        // edge is skipped, and the rest get iDist equal to the edge number plus 5.
                        if (m_Load.nEdge <= 0) continue;
                        FloorLoad floorLoad = new FloorLoad();
                        floorLoad.ID = SAP2000Converter.GetAreaLoadMgr().Count +  1;
                        floorLoad.iDist = m_Load.nEdge + 5;
                        floorLoad.strGroup = Key;
                        floorLoad.strDir = m_Load.strDir;
                        floorLoad.lstKey[0] = m_Load.nElemK;
                        floorLoad.dAngle = dU;
                        // Each pressure adds one area load, numbered from the same area-load count
                        // as the floor loads above, so its IDs continue after theirs.
                        SAP2000Converter.GetAreaLoadMgr().Add(floorLoad);
                    }
                }
            }
        }
    }
}
