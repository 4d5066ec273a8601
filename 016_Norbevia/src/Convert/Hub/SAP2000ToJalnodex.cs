/*
 * Converts a SAP2000 model held by SAP2000ConvertService into a new JalnodexConvertService,
 * through one shared instance reached via Instance. Convert2Jalnodex builds the target service,
 * caches the reverse node map, then copies nodes, grid lines, materials, sections, thicknesses,
 * elements, constraints, rigid links, load cases, loads and stories in a fixed order. Plate
 * elements with four or more nodes are projected onto their own plane and cut into triangles, and
 * the map from each original element ID to its triangle IDs is handed from ConvertElement to
 * ConvertAreaLoad so that pressures land on every piece. ConvertAreaLoad also reads
 * m_ReversNodeMap, so both must be filled before it runs.
 */
using System.Collections;
using System;
using System.Collections.Generic;
using norbevia.convert.jalnodex;

using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Geometry2D;

using Norbevia.Convert.SAP2000;
using Norbevia.DataBase.Jalnodex;

using norbevia.convert;

namespace Norbevia.Convert.Hub
{
    /// <summary>
    /// Holds no model data of its own beyond m_ReversNodeMap, which each Convert2Jalnodex call
    /// overwrites.
    /// </summary>
    public class SAP2000ToJalnodex
    {
        /// <summary>
        /// Created on the first read of Instance and reused by every later caller.
        /// </summary>
        private static SAP2000ToJalnodex _Instance;
        public static SAP2000ToJalnodex Instance
        {
            get 
            {
                if (_Instance == null)
                {
                    _Instance = new SAP2000ToJalnodex();
                }
                return _Instance; 
            }
        }

        /// <summary>
        /// Maps node IDs to SAP2000 joint names; ConvertAreaLoad uses it to find per-joint area
        /// load values.
        /// </summary>
        private Dictionary<int, string> m_ReversNodeMap;
        /// <summary>
        /// Any service the caller passed in JalnodexMgr is replaced by a new one through the ref
        /// parameter, so the result is always a fresh target model.
        /// </summary>
        public void Convert2Jalnodex(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            JalnodexMgr = new JalnodexConvertService("8.0.0", "KN", "M");
            JalnodexMgr.InitialSrcUnit("KN", "M");

            // Must run before ConvertAreaLoad, which indexes this map.
            m_ReversNodeMap = AbsSAP2000Converter.ReverseNodeMap();

            ConvertNode(SAP2000Converter, ref JalnodexMgr);
            ConvertGridLine(SAP2000Converter, ref JalnodexMgr);
            ConvertMaterial(SAP2000Converter, ref JalnodexMgr);
            ConvertSection(SAP2000Converter, ref JalnodexMgr);
            ConvertThickness(SAP2000Converter, ref JalnodexMgr);
            // Filled by ConvertElement and read by ConvertAreaLoad, so the element step must come
            // before the area load step.
            Dictionary<int, List<int>> mapSplit = null;
            ConvertElement(SAP2000Converter, ref JalnodexMgr, out mapSplit);
            ConvertConstraint(SAP2000Converter, ref JalnodexMgr);
            ConvertRigidLink(SAP2000Converter, ref JalnodexMgr);
            ConvertLoadCase(SAP2000Converter, ref JalnodexMgr);
            ConvertPointLoad(SAP2000Converter, ref JalnodexMgr);
            ConvertLineLoad(SAP2000Converter, ref JalnodexMgr);
            ConvertAreaLoad(SAP2000Converter, ref JalnodexMgr, mapSplit);
            ConvertStory(SAP2000Converter, ref JalnodexMgr);
        }

        /// <summary>
        /// Copies every non-null node unchanged.
        /// </summary>
        private void ConvertNode(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetNodeMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Node node = (Node)iter.Current;
                if (node != null)
                {
                    JalnodexMgr.AddNode(node);
                }
            }
        }

        /// <summary>
        /// Entries from every GridLine object are appended in order, x values and y values
        /// separately, each cast to double.
        /// </summary>
        private void ConvertGridLine(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetGridLineMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                GridLine gridLine = (GridLine)iter.Current;
                for (int i = 0; i < gridLine.xlist.Count; i++)
                {
                    JalnodexMgr.AddGridLineX((double)gridLine.xlist[i]);
                }
                for (int i = 0; i < gridLine.ylist.Count; i++)
                {
                    JalnodexMgr.AddGridLineY((double)gridLine.ylist[i]);
                }
            }
        }

        /// <summary>
        /// The SAP2000 material name is used as the key into MapMaterialService, and the mapped
        /// material, not the source one, is added; materials with an empty name are skipped.
        /// </summary>
        private void ConvertMaterial(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetMaterialMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Material mat = (Material)iter.Current;
                if (mat.strName != "")
                {
                    string materialName = mat.strName;

                    Material mapMat = MapMaterialService.INST.FindDataByMapName(materialName);
                    JalnodexMgr.AddMatl(mapMat);
                }
            }
        }

        /// <summary>
        /// Sections are looked up by full name in MapSectionService; a section with no mapping is
        /// left out, and a mapped one takes the source section's offset type before it is added.
        /// </summary>
        private void ConvertSection(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetSectionMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Section section = (Section)iter.Current;
                if (section.strFullName != "")
                {
                    Section mapsection = MapSectionService.INST.FindDataByMapName(section.strFullName);

                    if (mapsection != null)
                    {
                        mapsection.Offtype = section.Offtype;
                        JalnodexMgr.AddSection(mapsection);
                    }
                }
            }
        }

        /// <summary>
        /// Plates with four or more nodes are routed to SplitSlabAdd2Gen; every other non-null
        /// element is added as is. nSplitNum starts at zero on each call, so the first extra
        /// triangle ID is 100001.
        /// </summary>
        private void ConvertElement(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr, out Dictionary<int, List<int>> mapSplit)
        {
            int nSplitNum = 0;
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetElementMgr()).GetValuesEnumerator();
            mapSplit = new Dictionary<int, List<int>>();
            while (iter.MoveNext())
            {
                Element elmt = (Element)iter.Current;
                if (elmt != null)
                {
                    if (elmt.elementType == ElementType.PLATE && elmt.m_lstNodes.Count >= 4)
                    {
                        SplitSlabAdd2Gen(elmt, SAP2000Converter, ref JalnodexMgr, ref mapSplit, ref nSplitNum);
                    }
                    else
                    {
                        JalnodexMgr.AddElement(elmt);
                    }
                }
            }
        }

        /// <summary>
        /// Each thickness is copied, given the type "VALUE", and marked bSame when the outer
        /// thickness is below 1e-3 in magnitude, e.g. dThickOut 0.0005 gives true and 0.2 gives
        /// false.
        /// </summary>
        private void ConvertThickness(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetThicknessMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Thickness tk = (Thickness)iter.Current;
                if (tk != null)
                {
                    Thickness newTk = new Thickness(tk);
                    newTk.strType = "VALUE";
                    newTk.bSame = Math.Abs(newTk.dThickOut) < 1e-3;
                    JalnodexMgr.AddThickness(newTk);
                }
            }
        }

        /// <summary>
        /// Copies every non-null constraint unchanged.
        /// </summary>
        private void ConvertConstraint(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetConstraintMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Constraint item = (Constraint)iter.Current;
                if (item != null)
                {
                    JalnodexMgr.AddConstraint(item);
                }
            }
        }

        /// <summary>
        /// Copies every non-null rigid link unchanged.
        /// </summary>
        private void ConvertRigidLink(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetRigidLinkMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                Rigidlink item = (Rigidlink)iter.Current;
                if (item != null)
                {
                    JalnodexMgr.AddRigidlink(item);
                }
            }
        }

        /// <summary>
        /// Copies every non-null load case; later load steps look cases up by name, so this step
        /// must precede them.
        /// </summary>
        private void ConvertLoadCase(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetLoadCaseMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                STLDCase sld = (STLDCase)iter.Current;
                if (sld != null)
                {
                    JalnodexMgr.AddSTLDCase(sld);
                }
            }
        }

        /// <summary>
        /// Point loads find their case by strGroup and are skipped when that case has no name; each
        /// is rebuilt from node and force components with an empty last argument, then ID, Status
        /// and ForeignID are carried over.
        /// </summary>
        private void ConvertPointLoad(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetPointLoadMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                ConLoad con = (ConLoad)iter.Current;
                STLDCase sld = SAP2000Converter.GetLoadCaseMgr().GetByName(con.strGroup, true);
                if (sld.strName != null && sld.strName != "")
                {
                    if (con != null)
                    {
                        ConLoad load = new ConLoad(con.nNodeK, con.dFx, con.dFy, con.dFz, con.dMx, con.dMy, con.dMz, String.Empty);

                        load.ID = con.ID;
                        load.Status = con.Status;
                        load.ForeignID = con.ForeignID;

                        JalnodexMgr.AddLoad(sld, load);
                    }
                }
            }
        }

        /// <summary>
        /// Line loads find their case by strDesc, not strGroup, and are added with the case as
        /// returned.
        /// </summary>
        private void ConvertLineLoad(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            IEnumerator iter = ((AbsSAP2000Converter)SAP2000Converter.GetLineLoadMgr()).GetValuesEnumerator();
            while (iter.MoveNext())
            {
                BeamLoad bm = (BeamLoad)iter.Current;
                STLDCase sld = SAP2000Converter.GetLoadCaseMgr().GetByName(bm.strDesc, true);
                if (bm != null)
                {
                    JalnodexMgr.AddLoad(sld, bm);
                }
            }
        }

        /// <summary>
        /// Entries with iDist below 5 become floor loads with a matching floor load type; iDist 5
        /// or more become plate pressures, 5 for the face and above 5 for an edge, e.g. iDist 7
        /// gives edge 2.
        /// </summary>
        private void ConvertAreaLoad(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr, Dictionary<int, List<int>> mapSplit)
        {
            AreaLoadConverter AreaLoadMgr = SAP2000Converter.GetAreaLoadMgr();

            IEnumerator eArea = ((AbsSAP2000Converter)AreaLoadMgr).GetValuesEnumerator();
            while (eArea.MoveNext())
            {
                FloorLoad floor = (FloorLoad)eArea.Current;
                if (floor.iDist < 5)
                {
                    // The element is found through the first key, and its node IDs then overwrite
                    // the keys; for more than four nodes the full node list replaces
                    // GetNodeListPure.
                    Element elem = (Element)((AbsSAP2000Converter)SAP2000Converter.GetElementMgr()).Get(floor.lstKey[0]);
                    List<int> dNodes = elem.GetNodeListPure();
                    if (elem.m_lstNodes.Count > 4)
                    {
                        dNodes = new List<int>(elem.m_lstNodes);
                    }

                    
                    // Writes by index, so lstKey must already hold at least as many entries as
                    // dNodes.
                    for (int i = 0; i < dNodes.Count; i++)
                    {
                        floor.lstKey[i] = dNodes[i];
                    }

                    // The same "roof" plus ID name labels both the floor load and its floor load
                    // type.
                    floor.strName = "roof" + floor.ID;
                    // The copy's angle is zeroed after construction, while the floor load type
                    // below still takes floor.dAngle.
                    FloorLoad floor2 = new FloorLoad(floor.strName, floor.iDist, floor.dAngle, floor.iSBeam, floor.dSbang, floor.dSbuw, floor.strDir, floor.bProj, floor.strDesc, "", ref floor.lstKey);
                    floor2.dAngle = 0;
                    if (floor2 != null)
                    {
                        JalnodexMgr.AddFloorLoad(floor2);
                    }

                    STLDCase sld = SAP2000Converter.GetLoadCaseMgr().GetByName(floor.strGroup, true);

                    // A floor load type is added only when the pool does not yet hold this load
                    // case's ID as a value, so at most one type is created per case through this
                    // check.
                    if (!JalnodexMgr.GetFloorLoadTypePool().ContainsValue(sld.ID))
                    {
                        FloorLoadType flt = new FloorLoadType(floor.strName, "", sld.strName, floor.dAngle, false, "", 0, false, "", 0, false, "", 0, false);

                        JalnodexMgr.AddFloorLoadType(flt);
                    }
                }
                else
                {
                    // In this branch floor.dAngle carries the uniform pressure value, stored in
                    // dPU.
                    Pressure pPress = new Pressure();

                    pPress.nElemK = floor.lstKey[0];
                    pPress.strEtyp = "PLATE";
                    pPress.strCmd = "PRES";
                    pPress.dPU = floor.dAngle;
                    pPress.strDir = floor.strDir;
                    if (floor.iDist == 5)
                    {
                        pPress.strLType = "FACE";
                    }
                    else
                    {
                        pPress.nEdge = floor.iDist - 5;
                        pPress.strLType = "EDGE";
                    }

                    // A split element gets its whole list of triangle IDs; an unsplit one gets
                    // just its own ID.
                    List<int> listIDs = new List<int>();
                    if (!mapSplit.ContainsKey(pPress.nElemK))
                    {
                        listIDs.Add(pPress.nElemK);
                    }
                    else
                    {
                        listIDs = new List<int>(mapSplit[pPress.nElemK]);
                    }

                    // Joint-varying pressure applies only to unsplit elements with a strDesc that
                    // is neither empty nor "None": dPU is zeroed and the first four nodes give dP1
                    // to dP4, each the joint value times floor.dAngle, e.g. 0.5 times 10 gives 5.
                    if (listIDs.Count == 1)
                    {
                        if (floor.strDesc != "None" && floor.strDesc.Length > 0)
                        {
                            Element elem = (Element)((AbsSAP2000Converter)SAP2000Converter.GetElementMgr()).Get(floor.lstKey[0]);
                            if (elem != null)
                            {
                                List<int> dNodes = elem.GetNodeListPure();
                                if (elem.m_lstNodes.Count > 4)
                                {
                                    dNodes = new List<int>(elem.m_lstNodes);
                                }

                                pPress.dPU = 0;

                                for (int i = 0; i < dNodes.Count; i++)
                                {
                                    int ndID = (int)dNodes[i];

                                    // The indexer throws if a node ID is absent from the reverse
                                    // map, so every node of such an element must have been mapped.
                                    string jointName = m_ReversNodeMap[ndID];
                                    double jointassinVal = 0;
                                    if (!String.IsNullOrEmpty(jointName))
                                    {
                                        // Joint assignment value scaled by floor.dAngle.
                                        jointassinVal = AreaLoadMgr.GetJointAssinVal(jointName, floor.strDesc) * floor.dAngle;
                                    }

                                    if (i == 0)
                                    {
                                        pPress.dP1 = jointassinVal;
                                    }
                                    if (i == 1)
                                    {
                                        pPress.dP2 = jointassinVal;
                                    }
                                    if (i == 2)
                                    {
                                        pPress.dP3 = jointassinVal;
                                    }
                                    if (i == 3)
                                    {
                                        pPress.dP4 = jointassinVal;
                                    }
                                }
                            }
                        }
                    }

                    // 0인 하중은 제외한다
                    if (Math.Abs(pPress.dPU) < 0.00000001 &&
                        Math.Abs(pPress.dP1) < 0.00000001 &&
                        Math.Abs(pPress.dP2) < 0.00000001 &&
                        Math.Abs(pPress.dP3) < 0.001 &&
                        Math.Abs(pPress.dP4) < 0.00000001)
                    {
                        // Skipping here also avoids the load case lookup for this entry.
                        continue;
                    }

                    // Pressures find their case by strGroup.
                    STLDCase sld = SAP2000Converter.GetLoadCaseMgr().GetByName(floor.strGroup, true);

                    if (listIDs.Count == 1)
                    {
                        JalnodexMgr.AddPressure(sld, pPress);
                    }
                    else
                    {
                        // Each triangle gets its own copy with only nElemK changed, e.g. element
                        // 12 split into 12 and 100001 yields two equal pressures.
                        foreach (int id in listIDs)
                        {
                            Pressure pNewPress = new Pressure(pPress);
                            pNewPress.nElemK = id;
                            JalnodexMgr.AddPressure(sld, pNewPress);
                        }
                    }
                    
                }
            }
        }

        /// <summary>
        /// GetJalnodexStorys returns the story names in order and fills storyDic with their
        /// elevations, so every returned name must be a key in that dictionary.
        /// </summary>
        private void ConvertStory(SAP2000ConvertService SAP2000Converter, ref JalnodexConvertService JalnodexMgr)
        {
            Dictionary<string, double> storyDic = new Dictionary<string, double>();
            List<string> storys = SAP2000Converter.GetJalnodexStorys(ref storyDic);
            for (int i = 0; i < storys.Count; ++i)
            {
                Story newStory = new Story();
                newStory.name = storys[i];
                // Elevations come from the dictionary filled by GetJalnodexStorys, keyed by story name.
                newStory.elevation = storyDic[newStory.name];

                JalnodexMgr.AddStory(newStory);
            }
        }

        /// <summary>
        /// Takes the first two nodes, then the first later node at least 1e-3 from the line through
        /// them, e.g. (0,0,0), (1,0,0), (2,0,0), (2,1,0) skips the third and uses the fourth.
        /// Returns null if a node is missing or all nodes lie on one line.
        /// </summary>
        Plane3D calPlan(Element elemt, SAP2000ConvertService sapServer)
        {
            Point3D p1 = new Point3D();
            int nNodeNum = 0;
            Point3D p2 = new Point3D();
            Point3D p3 = new Point3D();

            for (int i = 0; i < elemt.m_lstNodes.Count; ++i)
            {
                Node node = ((AbsSAP2000Converter)sapServer.GetNodeMgr()).Get(elemt.m_lstNodes[i]) as Node;
                if (node == null)
                {
                    return null;
                }

                if (nNodeNum == 0)
                {
                    p1 = new Point3D(node.X, node.Y, node.Z);
                    nNodeNum++;
                }
                else if (nNodeNum == 1)
                {
                    p2 = new Point3D(node.X, node.Y, node.Z);
                    nNodeNum++;
                }
                else
                {
                    p3 = new Point3D(node.X, node.Y, node.Z);
                    Line3D line3d = new Line3D(p1, p2);
                    //验证点是否在线上
                    if (line3d.GetDistanceToPoint(p3) >= 1e-3)
                    {
                        nNodeNum++;
                        break;
                    }
                }
            }

            if (nNodeNum < 3)
            {
                return null;
            }

            return new Plane3D(p1, p2, p3);
        }

        /// <summary>
        /// Fans triangles from vertex 0, so n vertices give n-2 triangles, e.g. five vertices give
        /// (0,1,2), (0,2,3), (0,3,4); three or fewer vertices are returned as one piece. Bulges and
        /// attributes travel with each vertex.
        /// </summary>
        ArrayList ForceSlplite(Polyline2D Poly)
        {
            ArrayList arrPoly = new ArrayList();
            if (Poly.VertexCount <= 3)
            {
                arrPoly.Add(Poly);
            }
            else
            {
                for (int i = 2; i < Poly.VertexCount; i++)
                {
                    Polyline2D Poly2 = new Polyline2D();
                    Poly2.AddVertex(Poly.GetPoint(0), Poly.GetBulge(0), Poly.GetAttrib(0));
                    Poly2.AddVertex(Poly.GetPoint(i - 1), Poly.GetBulge(i - 1), Poly.GetAttrib(i - 1));
                    Poly2.AddVertex(Poly.GetPoint(i), Poly.GetBulge(i), Poly.GetAttrib(i));

                    arrPoly.Add(Poly2);
                }
            }

            return arrPoly;
        }

        /// <summary>
        /// If no plane can be found or a node is missing, the method returns before adding
        /// anything, so the element is left out of the target model entirely.
        /// </summary>
        private void SplitSlabAdd2Gen(Element elemt, SAP2000ConvertService sapServer, ref JalnodexConvertService jalnodexMgr, ref Dictionary<int, List<int>> mapSplit, ref int nSplitNum)
        {
            Plane3D plane = calPlan(elemt, sapServer);
            if (plane == null)
            {
                return;
            }

            Polyline2D polygon = new Polyline2D();
            for (int i = 0; i < elemt.m_lstNodes.Count; ++i)
            {
                Node node = ((AbsSAP2000Converter)sapServer.GetNodeMgr()).Get(elemt.m_lstNodes[i]) as Node;
                if (node == null)
                {
                    return;
                }

                Point3D newvert = new Point3D(node.X, node.Y, node.Z);
                // Converts the node into the plane's coordinate system and keeps only x and y; the
                // node ID is stored as the vertex attribute so each triangle can name its nodes.
                Point3D pt3d = plane.GetCoord(newvert);
                Point2D pt2d = new Point2D(pt3d.x, pt3d.y);
                polygon.AddVertex(pt2d, 0, elemt.m_lstNodes[i]);
            }

            polygon.Close();

            ArrayList arrPoly;
            // Fan splitting is used only when Triangulate reports failure.
            if (!polygon.Triangulate(out arrPoly))
            {
                arrPoly = ForceSlplite(polygon);
            }

            int nNew = 0;
            for (int i = 0; i < arrPoly.Count; ++i)
            {
                Polyline2D polyTri = (Polyline2D)arrPoly[i];
                // Only three-vertex pieces become elements, and those whose corners lie on one
                // line within 1e-9 are dropped.
                if (polyTri.VertexCount == 3)
                {
                    Point2D p1 = polyTri.GetPoint(0);
                    Point2D p2 = polyTri.GetPoint(1);
                    Point2D p3 = polyTri.GetPoint(2);
                    if (BELSAZO.Common.Geometry2D.GeometryEngine2D.IsOnLine(p1, p2, p3, 1E-9) == true)
                    {
                        continue;
                    }

                    // Starts from a copy of the source plate so its other properties carry over,
                    // then clears all eight node fields and the node list before the three
                    // triangle nodes are set.
                    Element ele = new Element(elemt);

                    ele.nodeId1 = 0;
                    ele.nodeId2 = 0;
                    ele.nodeId3 = 0;
                    ele.nodeId4 = 0;
                    ele.nodeId5 = 0;
                    ele.nodeId6 = 0;
                    ele.nodeId7 = 0;
                    ele.nodeId8 = 0;
                    ele.m_lstNodes.Clear();

                    ele.SetNodeIDbyNum(1, polyTri.GetAttrib(0));
                    ele.SetNodeIDbyNum(2, polyTri.GetAttrib(1));
                    ele.SetNodeIDbyNum(3, polyTri.GetAttrib(2));
                    // The first kept triangle keeps the source ID; later ones take 100000 plus a
                    // counter shared across the whole call, e.g. the second pieces of two split
                    // quads become 100001 and 100002.
                    if (nNew == 0)
                    {
                        ele.ID = elemt.ID;
                    }
                    else
                    {
                        nSplitNum++;
                        ele.ID = nSplitNum + 100000;
                    }
                    nNew++;

                    // The list records every piece, including the one that keeps the source ID,
                    // e.g. a quad 12 split in two maps to [12, 100001].
                    if (!mapSplit.ContainsKey(elemt.ID))
                    {
                        List<int> newList = new List<int>();
                        mapSplit.Add(elemt.ID, newList);
                    }
                    mapSplit[elemt.ID].Add(ele.ID);

                    jalnodexMgr.AddElement(ele);
                }
            }
        }
    }
}
