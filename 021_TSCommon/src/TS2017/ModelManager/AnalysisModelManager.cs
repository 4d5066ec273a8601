/*
 * Moves structural data between a Tekla Structures analysis model and two in-memory DBPool stores.
 * The Read overloads walk analysis parts, nodes and node links. They fill m_TsTeklaPool with
 * members, plates, nodes, supports, releases, rigid links, materials, sections and beam offsets,
 * and they read each referenced node the first time it is used. InsertNewMembers creates model
 * beams for output-pool members flagged CREATE and records them in member2beam. UpdateAnalMembers
 * must run after it in the same session; it pushes section, material, position, release and
 * support changes to those new beams and to existing beams found by member ID. Section IDs come
 * from a running counter cached per profile and offset code, and the beta angle plus
 * Depth/Plane/rotation settings translate section orientation between the two sides.
 */
using System;
using System.Collections.Generic;
using TSCommon;
using TSCommon.Object;
using TSCommon.View;
using Tekla.Structures;
using Tekla.Structures.Analysis;
using Tekla.Structures.Model;
using TS2017.BrireDor;
using Material = TSCommon.Object.Material;

namespace TS2017.ModelManager
{
    /// <summary>
    /// Holds the state of one session: the read pool, the output pool, the section caches and the
    /// member-to-beam map built by InsertNewMembers. A read pass and the write passes that follow
    /// it share all of these through the same instance.
    /// </summary>
    public class AnalysisModelManager
    {
        /// <summary>
        /// Caches the Section built by SectMethod.CreateSectionForMember, keyed by the analysis
        /// bar's start-profile ID. GetTeklaSectID fills it and GetSectID reads it; GetSectID throws
        /// KeyNotFoundException if the ID was never added.
        /// </summary>
        private Dictionary<int, Section> m_TSTempTeklaSect;
        /// <summary>
        /// Maps a start-profile ID and an offset code to the section ID issued for that pair. One
        /// profile used with two offsets yields two SectPro entries, and a repeated pair reuses the
        /// first ID.
        /// </summary>
        private Dictionary<int, Dictionary<T_SectOffset, int>> m_TSTempSect;
        /// <summary>
        /// Links each output-pool Member to the Beam inserted for it during InsertNewMembers.
        /// UpdateAnalMembers uses it to reach new beams without a model lookup, and clears it once
        /// the pass succeeds.
        /// </summary>
        private Dictionary<Member, Beam> member2beam = new Dictionary<Member, Beam>();
        /// <summary>
        /// Holds the last section ID issued; GetSectID pre-increments it, so after a reset the
        /// first section gets 1.
        /// </summary>
        private int sectId;

        /// <summary>
        /// Receives everything the Read overloads take from the model; ModifyMembers and GetMember
        /// look up the old values here.
        /// </summary>
        public DBPool m_TsTeklaPool;

        /// <summary>
        /// Holds the data to be written back. This class only reads and clears it, taking members,
        /// nodes, materials, sections, releases, supports and offsets from it.
        /// </summary>
        public DBPool m_TsOutPool;

        /// <summary>
        /// Starts with empty pools and caches and the section counter at zero.
        /// </summary>
        public AnalysisModelManager()
        {
            m_TsTeklaPool = new DBPool();
            m_TsOutPool = new DBPool();
            m_TSTempSect = new Dictionary<int, Dictionary<T_SectOffset, int>>();
            m_TSTempTeklaSect = new Dictionary<int, Section>();
            sectId = 0;
        }

        public void Init()
        {
            // Clears both pools and restarts section numbering; the two section caches stay filled
            // until AfterClear is called.
            m_TsTeklaPool.Clear();
            m_TsOutPool.Clear();
            sectId = 0;
        }

        /*!
        **
        **
        **	描述: 初始化数据库
        **
        **	备注: 添加构件前应先调用
        **
        */
        public void InitWrite()
        {
            // Only the output pool is emptied, so data read earlier stays available to
            // ModifyMembers as the old state.
            m_TsOutPool.Clear();
        }

        /*!
        **
        **
        **	描述: 清除临时数据库
        **
        **	备注: 添加构件前应先调用
        **
        */
        public void AfterClear()
        {
            // Drops the section caches. The next GetSectID for any profile then builds fresh
            // SectPro entries, with new IDs taken from the running counter.
            m_TSTempSect.Clear();
            m_TSTempTeklaSect.Clear();
        }

        /// <summary>
        /// Reads one analysis part. Each bar is split into members between consecutive positions,
        /// and the part's areas are read as plates only when it has no bars. Member i of a bar runs
        /// from Positions[i] to Positions[i + 1], so a bar with positions A, B and C gives members
        /// A–B and B–C.
        /// </summary>
        public void Read(AnalysisPart analysisPart)
        {
            // Stays true only when the part has no bars, so a part with bars is never read as a
            // plate.
            var bPlate = true;

            // The physical model object supplies the Position used for the section offset code,
            // and, when it is a Beam, the end offsets.
            var teklaPart = TSManager.INST.GetModelObject(analysisPart.PartID.ID);

            foreach (AnalysisBar analysisBar in analysisPart.AnalysisBars)
            {
                // Every member of this bar shares the section built from the bar's start profile.
                var teklaSectID = GetTeklaSectID(analysisBar);

                bPlate = false;

                // Index of the current member's start position. It advances for every member,
                // skipped ones included, so positions stay paired with members.
                int nodeCount = 0;

                foreach (AnalysisMember analysisMember in analysisBar.Members)
                {
                    Member membTemp = new Member();

                    membTemp.ID = (int)analysisMember.ID.ID;
                    membTemp.Number = analysisMember.Label.Number;
                    membTemp.Type = (AnalysisEntity.TypeEnum)analysisBar.AnalysisType;
                    // CheckNodeId reads a node into m_TsNodePool the first time it is met, so
                    // members can refer to nodes that were not read separately.
                    membTemp.StartNodeID = CheckNodeId(analysisBar.Positions[nodeCount].Node);
                    membTemp.EndNodeID = CheckNodeId(analysisBar.Positions[nodeCount + 1].Node);

                    // A zero-length member whose two ends share one node ID is dropped, but the
                    // position index still moves on.
                    if (membTemp.StartNodeID == membTemp.EndNodeID)
                    {
                        nodeCount++;
                        continue;
                    }

                    // Releases are stored only for beam-type bars, and only when at least one end
                    // has a component whose type code is not 1; if both ends report 1 everywhere,
                    // no entry is made.
                    if (membTemp.Type == AnalysisEntity.TypeEnum.ANALYSIS_TYPE_BEAM)
                    {
                        FrameRls TSFrameRlss = new FrameRls();

                        TSFrameRlss.StartConnect = CreateConnect(analysisPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity);
                        TSFrameRlss.EndConnect = CreateConnect(analysisPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity);

                        if (CheckFrameRls(TSFrameRlss.StartConnect) || CheckFrameRls(TSFrameRlss.EndConnect))
                        {
                            TSFrameRlss.ID = membTemp.ID;
                            m_TsTeklaPool.m_TsFrameRlsPool[TSFrameRlss.ID] = TSFrameRlss;
                        }
                    }

                    // Verticality is judged on the rounded X and Y of the two analysis nodes, and
                    // the same flag drives both the offset code and the beta angle.
                    var bVertical = IsVertical(analysisBar.Positions[nodeCount].Node, analysisBar.Positions[nodeCount + 1].Node);

                    // The pooled section ID depends on both the profile and the offset code, so
                    // two members with one profile but different positions get different section
                    // IDs.
                    membTemp.SectID = GetSectID(teklaSectID, teklaPart.Position, bVertical);
                    membTemp.MatID = CreateMaterial(analysisPart);

                    // CalcBetaAngle needs SectID to be set already, because it reads the section
                    // type from m_TSSect.
                    membTemp.BetaAngle = CalcBetaAngle(analysisBar.Positions[nodeCount].Node.Position, analysisBar.Positions[nodeCount + 1].Node.Position,
                        analysisPart.UpDirection, membTemp.SectID, bVertical);
                    m_TsTeklaPool.m_TsMembPool[membTemp.ID] = membTemp;
                    // Links the member to its physical part, so ModifyCon can find it later by
                    // member ID.
                    TSManager.INST.member2Part[(int)membTemp.ID] = (int)analysisPart.PartID.ID;
                    // Offsets are recorded only when the model object is a Beam; other part kinds
                    // give null here and are skipped.
                    var beam = teklaPart as Tekla.Structures.Model.Beam;
                    if (beam != null)
                    {
                        // A BeamOff entry is stored only if at least one of the six offset
                        // components is non-zero, using exact comparison.
                        if (!(beam.StartPointOffset.Dx.Equals(0.0) && beam.StartPointOffset.Dy.Equals(0.0) &&
                            beam.StartPointOffset.Dz.Equals(0.0) && beam.EndPointOffset.Dx.Equals(0.0) &&
                            beam.EndPointOffset.Dy.Equals(0.0) && beam.EndPointOffset.Dz.Equals(0.0)))
                        {
                            var beamOff = new BeamOff
                            {
                                ID = membTemp.ID,
                                StartPointOffset = { X = beam.StartPointOffset.Dx, Y = beam.StartPointOffset.Dy, Z = beam.StartPointOffset.Dz },
                                EndPointOffset = { X = beam.EndPointOffset.Dx, Y = beam.EndPointOffset.Dy, Z = beam.EndPointOffset.Dz }
                            };
                            m_TsTeklaPool.m_TsBeamOffPool[membTemp.ID] = beamOff;
                        }
                    }

                    nodeCount++;

                }
            }

            // Plates come from the part's areas and keep the node order of each area outline.
            if (bPlate)
            {
                foreach (AnalysisArea analysisArea in analysisPart.AnalysisAreas)
                {
                    Plate plateTemp = new Plate();
                    plateTemp.Number = analysisArea.Label.Number;
                    plateTemp.ID = (int)analysisArea.ID.ID;
                    plateTemp.Type = (AnalysisEntity.TypeEnum)analysisArea.AnalysisType;
                    plateTemp.MatID = CreateMaterial(analysisPart);
                    plateTemp.Thickness = analysisArea.Thickness;

                    foreach (AnalysisPosition position in analysisArea.Area.Positions)
                    {
                        plateTemp.Nodes.Add(CheckNodeId(position.Node));
                    }

                    // Holes are optional, and a hole polygon with no positions adds no opening, so
                    // every stored opening has at least one node ID.
                    if (analysisArea.AreaHoles != null)
                    {
                        foreach (Tekla.Structures.Analysis.AnalysisAreaPolygon tekAreaHole in analysisArea.AreaHoles)
                        {
                            var tsHole = new List<int>();

                            var bHole = false;

                            foreach (AnalysisPosition position in tekAreaHole.Positions)
                            {
                                bHole = true;
                                tsHole.Add(CheckNodeId(position.Node));
                            }

                            if (bHole)
                            {
                                plateTemp.Openings.Add(tsHole);
                            }
                        }
                    }

                    // Entries are keyed by area ID, so reading the same area twice replaces the
                    // earlier plate.
                    m_TsTeklaPool.m_TsPlatePool[plateTemp.ID] = plateTemp;
                }
            }
        }

        /// <summary>
        /// Copies one analysis node's coordinates, ID, label number and supports into m_TsNodePool,
        /// replacing any node stored under the same ID.
        /// </summary>
        public void Read(AnalysisNode analysisNode)
        {
            Node tNode = new Node();
            tNode.Pos.X = analysisNode.Position.X;
            tNode.Pos.Y = analysisNode.Position.Y;
            tNode.Pos.Z = analysisNode.Position.Z;

            tNode.ID = (int)analysisNode.ID.ID;
            tNode.Number = analysisNode.Label.Number;

            // Also places the node in m_TsConstraintPool when any of its six supports is non-zero.
            AssignNodeRestraintToAppNode(tNode, analysisNode);

            m_TsTeklaPool.m_TsNodePool[tNode.ID] = tNode;
        }

        /// <summary>
        /// Stores a node link whose two end nodes are read on demand and whose two end
        /// connectivities are converted by CreateConnect; a link with the same ID replaces the
        /// earlier one.
        /// </summary>
        public void Read(AnalysisNodeLink analysisNodeLink)
        {
            RigidLink tLink = new RigidLink();
            tLink.ID = (int)analysisNodeLink.ID.ID;

            tLink.TeklaStartNodeID = CheckNodeId(analysisNodeLink.StartNode);
            tLink.TeklaEndNodeID = CheckNodeId(analysisNodeLink.EndNode);

            tLink.StartConnect = CreateConnect(analysisNodeLink.StartConnectivity);
            tLink.EndConnect = CreateConnect(analysisNodeLink.EndConnectivity);

            m_TsTeklaPool.m_TsRigidLinkPool[tLink.ID] = tLink;
        }

        /// <summary>
        /// Creates one model beam for each output-pool member whose UpType has the CREATE bit, and
        /// records it in member2beam for UpdateAnalMembers. Members without a matching Material or
        /// SectPro in the output pool are passed over. Every path that does not throw returns true.
        /// </summary>
        public bool InsertNewMembers()
        {
            // Starting empty means member2beam holds only beams from this call.
            member2beam.Clear();
            // Uses position-based iteration: GetNextAssoc returns the current entry and moves pos
            // on, and a pos of 0 ends the loop.
            int pos = m_TsOutPool.m_TsMembPool.GetStartPosition();

            // The progress form is sized by the member count and is advanced with the iteration
            // position.
            WriteForm wf = new WriteForm(m_TsOutPool.m_TsMembPool.Count, "正在插入新建构件...");
            wf.Show();

            while (pos != 0)
            {
                Member m = (m_TsOutPool.m_TsMembPool.GetNextAssoc(ref pos) as Member);

                if (m == null)
                    continue;

                // Members without the CREATE bit are left for UpdateAnalMembers.
                if ((m.UpType & UPDateEnum.CREATE) <= 0)
                {
                    wf.setPos(pos);
                    continue;
                }

                // End nodes come from the output pool by the member's node IDs, and both must be
                // present there for the coordinates below.
                Node sNode = (m_TsOutPool.m_TsNodePool[m.StartNodeID] as Node);
                Node eNode = (m_TsOutPool.m_TsNodePool[m.EndNodeID] as Node);
                Material mat = m_TsOutPool.m_TSMat[m.MatID] as Material;
                SectPro sec = m_TsOutPool.m_TSSect[m.SectID] as SectPro;

                // A missing material or section skips the member without inserting a beam, so the
                // member is absent from member2beam.
                if (mat == null || sec == null)
                {
                    continue;
                }

                Beam beam = new Beam();
                beam.StartPoint = new Tekla.Structures.Geometry3d.Point(sNode.Pos.X, sNode.Pos.Y, sNode.Pos.Z);
                beam.EndPoint = new Tekla.Structures.Geometry3d.Point(eNode.Pos.X, eNode.Pos.Y, eNode.Pos.Z);

                // The profile string depends on both the section and the material category, so the
                // material has to be resolved first.
                beam.Profile.ProfileString = SectMethod.ProfileToTekla(sec.RegularSect, mat.Category);
                beam.Material.MaterialString = mat.Name;

                // Position starts centred. SetTeklaSectionPos sets Depth and Plane from the
                // section offset code, and the vertical or horizontal adjustment then flips them
                // and the rotation according to section type.
                Position.DepthEnum depth = Position.DepthEnum.MIDDLE;
                Position.PlaneEnum plane = Position.PlaneEnum.MIDDLE;
                double offsetDepth = 0;
                double offsetRot = m.BetaAngle;

                // Example: for a section type other than C, L or T with offset LEFT_TOP on a
                // horizontal member, this gives Depth BEHIND and Plane LEFT, and the horizontal
                // adjustment leaves both unchanged.
                SetTeklaSectionPos(sec.RegularSect.Type, sec.OffSet, ref depth, ref plane, ref offsetDepth);

                // Verticality here uses the output-pool node positions, rounded as in IsVertical.
                if (IsVertical(sNode, eNode))
                {
                    AdjustSectionForVerticalMember(sec.RegularSect.Type, ref depth, ref plane, ref offsetRot);
                }
                else
                {
                    AdjustSectionForHorizontalMember(sec.RegularSect.Type, ref depth, ref plane, ref offsetRot);
                }

                beam.Position.Depth = depth;
                beam.Position.Plane = plane;
                // Rotation is fixed to TOP, so all section turning is carried by RotationOffset,
                // which starts from the member's beta angle.
                beam.Position.Rotation = Position.RotationEnum.TOP;
                beam.Position.RotationOffset = offsetRot;
                beam.Position.DepthOffset = offsetDepth;

                // Offsets are copied onto the beam before Insert, so the new beam is created with
                // them.
                ModifyOffs(beam, m.ID);

                beam.Insert();
                // A member is recorded only after Insert, so a member skipped above has no entry
                // here and UpdateAnalMembers handles it by ID.
                member2beam[m] = beam;

                wf.setPos(pos);
            }

            wf.Close();

            return true;
        }

        /// <summary>
        /// Runs the second write pass over every output-pool member. New beams in member2beam get
        /// releases and supports; other members get ModifyMembers when any UpType bit is set, and
        /// ModifyCon in every case. It must run after InsertNewMembers in the same session, because
        /// the map it relies on is filled there and cleared here.
        /// </summary>
        public bool UpdateAnalMembers()
        {
            int pos = m_TsOutPool.m_TsMembPool.GetStartPosition();
            pos = m_TsOutPool.m_TsMembPool.GetStartPosition();

            WriteForm wf = new WriteForm(m_TsOutPool.m_TsMembPool.Count, "正在修改构件分析属性...");
            wf.Show();

            try
            {
                while (pos != 0)
                {
                    Member m = (m_TsOutPool.m_TsMembPool.GetNextAssoc(ref pos) as Member);

                    if (m == null)
                        continue;

                    // New beams get releases and supports through the beam from this insert.
                    // Existing beams are found by member ID.
                    if ((m.UpType & UPDateEnum.CREATE) > 0 && member2beam.ContainsKey(m))
                    {
                        // ModifyRls runs before ModifyCon. With the CREATE bit set and no release
                        // entry, it makes both ends fully RIGID.
                        ModifyRls(m, member2beam[m]);
                        ModifyCon(m, member2beam[m]);
                    }
                    else
                    {
                        // An UpType of 0 marks a member with no property change, which still gets
                        // its node supports written.
                        if (m.UpType > 0)
                        {
                            // The bool result is not checked, so a member not found in the model
                            // or the read pool still goes on to ModifyCon.
                            ModifyMembers(m);
                        }

                        ModifyCon(m);
                    }

                    wf.setPos(pos);
                }
            }
            catch (Exception)
            {
                // A model call that throws stops the pass, and the update is reported as failed.
                wf.Close();
                return false;
            }

            wf.Close();
            // The map is cleared only on success; after a failure it keeps this run's beams until
            // the next InsertNewMembers clears it.
            member2beam.Clear();
            return true;
        }

        /// <summary>
        /// Applies material, section and position changes from an output-pool member to the beam
        /// TSManager.INST.GetTeklaBeam returns for its ID, then calls ModifyRls. It returns false
        /// without modifying anything when the beam, the read member or a needed section is
        /// missing.
        /// </summary>
        public bool ModifyMembers(Member member)
        {
            Beam teklaBeam = TSManager.INST.GetTeklaBeam(member.ID);
            // Members are matched by ID in both the model and the read pool. Unknown members
            // are left unchanged and return false.
            if (teklaBeam == null || !m_TsTeklaPool.m_TsMembPool.Contains(member.ID))
            {
                return false;
            }

            Member oldMemb = (m_TsTeklaPool.m_TsMembPool[member.ID] as Member);

            Material mat;
            // The new material is used only when the MAT bit is set and the output pool holds it;
            // otherwise the material recorded for the member when it was read is reused.
            if ((member.UpType & UPDateEnum.MAT) > 0 && m_TsOutPool.m_TSMat.Contains(member.MatID))
            {
                mat = m_TsOutPool.m_TSMat[member.MatID] as Material;
            }
            else
            {
                if (oldMemb == null)
                {
                    return false;
                }
                mat = m_TsTeklaPool.m_TSMat[oldMemb.MatID] as Material;
            }

            // SEC and ROTATION both recompute the beam position, but only SEC replaces the
            // profile. A ROTATION-only change keeps the current profile and applies the new beta
            // angle and offsets.
            if ((member.UpType & (UPDateEnum.SEC | UPDateEnum.ROTATION)) > 0)
            {
                if (!m_TsOutPool.m_TSSect.Contains(member.SectID))
                {
                    return false;
                }

                var sect = m_TsOutPool.m_TSSect[member.SectID] as SectPro;
                if ((member.UpType & UPDateEnum.SEC) > 0)
                {
                    teklaBeam.Profile.ProfileString = SectMethod.ProfileToTekla(sect.RegularSect, mat.Category);                    
                }

                Position.DepthEnum depth = Position.DepthEnum.MIDDLE;
                Position.PlaneEnum plane = Position.PlaneEnum.MIDDLE;
                double offsetDepth = 0;
                double offsetRot = member.BetaAngle;

                SetTeklaSectionPos(sect.RegularSect.Type, sect.OffSet, ref depth, ref plane, ref offsetDepth);

                // Verticality comes from the beam's current model end points, wrapped in temporary
                // Nodes so the Node overload of IsVertical can be used.
                var modelNodeStart = new Node();
                var modelNodeEnd = new Node();

                modelNodeStart.Pos.X = teklaBeam.StartPoint.X;
                modelNodeStart.Pos.Y = teklaBeam.StartPoint.Y;
                modelNodeStart.Pos.Z = teklaBeam.StartPoint.Z;

                modelNodeEnd.Pos.X = teklaBeam.EndPoint.X;
                modelNodeEnd.Pos.Y = teklaBeam.EndPoint.Y;
                modelNodeEnd.Pos.Z = teklaBeam.EndPoint.Z;

                if (IsVertical(modelNodeStart, modelNodeEnd))
                {
                    AdjustSectionForVerticalMember(sect.RegularSect.Type, ref depth, ref plane, ref offsetRot);
                }
                else
                {
                    AdjustSectionForHorizontalMember(sect.RegularSect.Type, ref depth, ref plane, ref offsetRot);
                }

                teklaBeam.Position.Depth = depth;
                teklaBeam.Position.Plane = plane;
                teklaBeam.Position.Rotation = Position.RotationEnum.TOP;
                teklaBeam.Position.RotationOffset = offsetRot;
                teklaBeam.Position.DepthOffset = offsetDepth;
            }

            // The material name is written on every call that gets this far, whether or not it
            // changed.
            teklaBeam.Material.MaterialString = mat.Name;

            // Modify has to run first, because ModifyRls then selects the analysis part by this
            // beam's identifier.
            teklaBeam.Modify();

            ModifyRls(member, teklaBeam);

            return true;
        }

        /// <summary>
        /// Writes bar end releases to the analysis part of the model beam, selected by model name
        /// and beam identifier. If the output pool has a FrameRls for the member and UpType has
        /// BARTYPE, STARTCONNECT or ENDCONNECT, all six connectivity types and spring values are
        /// written at both ends. Otherwise a CREATE member gets all twelve components set to RIGID,
        /// and any other member is left alone. Every path returns true.
        /// </summary>
        public bool ModifyRls(Member member, Beam beam)
        {
            AnalysisPart tTeklaPart = new AnalysisPart();
            tTeklaPart.AnalysisModelName = TSManager.INST.ModelName;
            tTeklaPart.PartID = beam.Identifier;
            // Select loads the part's current attributes. In the CREATE branch only the
            // connectivity types are set, so the spring values stay as Select loaded them.
            tTeklaPart.Select();

            var frameRlsExist = m_TsOutPool.m_TsFrameRlsPool.Contains(member.ID);
            UPDateEnum upType = UPDateEnum.BARTYPE | UPDateEnum.STARTCONNECT | UPDateEnum.ENDCONNECT;
            if (frameRlsExist && (member.UpType & upType) > 0)
            {
                var tRls = m_TsOutPool.m_TsFrameRlsPool[member.ID] as FrameRls;

                // Index order is Ux, Uy, Uz, Mx, My, Mz, matching CreateConnect, and the stored
                // int codes are cast straight back to ConnectivityEnum.
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[0] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeUx;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[1] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeUy;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[2] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeUz;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[3] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeMx;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[4] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeMy;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[5] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.StartConnect.TypeMz;

                // Spring values are written for all six components; CreateConnect stored 0.0 for
                // any component whose type was not SPRING.
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[0] = tRls.StartConnect.ValueUx;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[1] = tRls.StartConnect.ValueUy;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[2] = tRls.StartConnect.ValueUz;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[3] = tRls.StartConnect.ValueMx;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[4] = tRls.StartConnect.ValueMy;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Spring[5] = tRls.StartConnect.ValueMz;

                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[0] =
                    (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeUx;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[1] = (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeUy;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[2] = (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeUz;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[3] = (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeMx;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[4] = (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeMy;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[5] = (AnalysisConnectivity.ConnectivityEnum)tRls.EndConnect.TypeMz;

                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[0] = tRls.EndConnect.ValueUx;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[1] = tRls.EndConnect.ValueUy;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[2] = tRls.EndConnect.ValueUz;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[3] = tRls.EndConnect.ValueMx;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[4] = tRls.EndConnect.ValueMy;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Spring[5] = tRls.EndConnect.ValueMz;

                tTeklaPart.Modify();

            }
            else if ((member.UpType & UPDateEnum.CREATE) > 0)
            {
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[0] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[1] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[2] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[3] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[4] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarStartCondition.Connectivity.Connectivity[5] = AnalysisConnectivity.ConnectivityEnum.RIGID;

                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[0] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[1] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[2] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[3] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[4] = AnalysisConnectivity.ConnectivityEnum.RIGID;
                tTeklaPart.AnalysisPartBarAttributes.BarEndCondition.Connectivity.Connectivity[5] = AnalysisConnectivity.ConnectivityEnum.RIGID;

                tTeklaPart.Modify();
            }

            return true;
        }

        /// <summary>
        /// Writes node supports from the output constraint pool to the end nodes of the beam's
        /// analysis bars. Without a beam argument, the member must appear in
        /// TSManager.INST.member2Part and the beam is fetched by member ID; if either lookup fails,
        /// the method returns false.
        /// </summary>
        public bool ModifyCon(Member member, Beam beam = null)
        {
            if (beam == null)
            {
                if (!TSManager.INST.member2Part.ContainsKey(member.ID))
                {
                    return false;
                }

                beam = TSManager.INST.GetTeklaBeam(member.ID);
                if (beam == null)
                {
                    return false;
                }
            }

            // Nothing is selected or modified unless at least one of the member's end nodes has a
            // constraint entry.
            if (m_TsOutPool.m_TsConstraintPool.Contains(member.StartNodeID) || m_TsOutPool.m_TsConstraintPool.Contains(member.EndNodeID))
            {
                AnalysisPart tTeklaPart = new AnalysisPart();
                tTeklaPart.AnalysisModelName = TSManager.INST.ModelName;
                tTeklaPart.PartID = beam.Identifier;
                tTeklaPart.Select();

                // Each bar's first and last position nodes get the member's start and end
                // constraints, so a part split into several bars has every bar's ends set from the
                // same two nodes.
                var Bars = tTeklaPart.GetAnalysisBars();
                foreach (AnalysisBar Bar in Bars)
                {
                    AnalysisNode tTeklaStartNode = Bar.Positions[0].Node;
                    AnalysisNode tTeklaEndNode = Bar.Positions[Bar.Positions.Count - 1].Node;

                    tTeklaStartNode.AnalysisModelName = TSManager.INST.ModelName;
                    tTeklaEndNode.AnalysisModelName = TSManager.INST.ModelName;

                    // Select reads each node's current supports before they are overwritten and
                    // saved.
                    tTeklaStartNode.Select();
                    tTeklaEndNode.Select();

                    // An end with no Node in the constraint pool is skipped by the null check in
                    // AssignNodeConstraintToTeklaNode, but it is still passed to Modify.
                    AssignNodeConstraintToTeklaNode(ref tTeklaStartNode, (m_TsOutPool.m_TsConstraintPool[member.StartNodeID] as Node));
                    AssignNodeConstraintToTeklaNode(ref tTeklaEndNode, (m_TsOutPool.m_TsConstraintPool[member.EndNodeID] as Node));

                    tTeklaStartNode.Modify();
                    tTeklaEndNode.Modify();
                }
            }
            return true;
        }

        /// <summary>
        /// Copies a stored BeamOff onto the beam's start and end offsets; if there is no entry for
        /// the member ID, the offsets are not touched. It calls neither Modify nor Insert itself.
        /// </summary>
        public void ModifyOffs(Beam beam, int MemberID)
        {
            if (m_TsOutPool.m_TsBeamOffPool.Contains(MemberID))
            {
                BeamOff nBeamOff = m_TsOutPool.m_TsBeamOffPool[MemberID] as BeamOff;
                beam.StartPointOffset.Dx = nBeamOff.StartPointOffset.X;
                beam.StartPointOffset.Dy = nBeamOff.StartPointOffset.Y;
                beam.StartPointOffset.Dz = nBeamOff.StartPointOffset.Z;
                beam.EndPointOffset.Dx = nBeamOff.EndPointOffset.X;
                beam.EndPointOffset.Dy = nBeamOff.EndPointOffset.Y;
                beam.EndPointOffset.Dz = nBeamOff.EndPointOffset.Z;
            }
        }

        /// <summary>
        /// Maps each of the six support values to FREE when it is 0 and to FIXED otherwise, so a
        /// value of 2 is written as FIXED. A null node leaves the analysis node unchanged.
        /// </summary>
        private void AssignNodeConstraintToTeklaNode(ref AnalysisNode analysisNodeFromTekla, Node nodeFromModel)
        {
            if (nodeFromModel == null)
            {
                return;
            }

            analysisNodeFromTekla.Support.Support[0] = (nodeFromModel.Supports[0] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
            analysisNodeFromTekla.Support.Support[1] = (nodeFromModel.Supports[1] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
            analysisNodeFromTekla.Support.Support[2] = (nodeFromModel.Supports[2] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
            analysisNodeFromTekla.Support.Support[3] = (nodeFromModel.Supports[3] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
            analysisNodeFromTekla.Support.Support[4] = (nodeFromModel.Supports[4] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
            analysisNodeFromTekla.Support.Support[5] = (nodeFromModel.Supports[5] == 0 ? AnalysisSupport.SupportEnum.FREE : AnalysisSupport.SupportEnum.FIXED);
        }

        /// <summary>
        /// Reduces each of the six support enum values to 0 or 1: an enum value of 0 stays 0 and
        /// any other value becomes 1. Combined with AssignNodeConstraintToTeklaNode, any non-zero
        /// support read in is written back as FIXED.
        /// </summary>
        private void AssignNodeRestraintToAppNode(Node nodeFromModel, AnalysisNode analysisNode)
        {
            AnalysisSupport Pconstarint = analysisNode.Support;

            nodeFromModel.Supports = new List<int>()
            {
                (int)Pconstarint.Support[0] == 0 ? 0 : 1,
                (int)Pconstarint.Support[1] == 0 ? 0 : 1,
                (int)Pconstarint.Support[2] == 0 ? 0 : 1,
                (int)Pconstarint.Support[3] == 0 ? 0 : 1,
                (int)Pconstarint.Support[4] == 0 ? 0 : 1,
                (int)Pconstarint.Support[5] == 0 ? 0 : 1
            };

            // A node whose six values are all 0 gets no constraint entry. One non-zero value is
            // enough to add the entry, and the loop stops there.
            foreach (var pc in nodeFromModel.Supports)
            {
                if (pc == 1)
                {
                    m_TsTeklaPool.m_TsConstraintPool[nodeFromModel.ID] = nodeFromModel;
                    break;
                }
            }
        }

        /// <summary>
        /// Copies the six connectivity types as ints in the order Ux, Uy, Uz, Mx, My, Mz. Spring
        /// stiffness is taken only for components whose type is SPRING and is 0.0 elsewhere.
        /// </summary>
        private Connect CreateConnect(AnalysisConnectivity Condition)
        {
            Connect connect = new Connect
            {
                TypeUx = (int)Condition.Connectivity[0],
                TypeUy = (int)Condition.Connectivity[1],
                TypeUz = (int)Condition.Connectivity[2],
                TypeMx = (int)Condition.Connectivity[3],
                TypeMy = (int)Condition.Connectivity[4],
                TypeMz = (int)Condition.Connectivity[5],
                ValueUx = Condition.Connectivity[0] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[0] : 0.0,   //UX方向弹性连接刚度
                ValueUy = Condition.Connectivity[1] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[1] : 0.0,   //UY方向弹性连接刚度
                ValueUz = Condition.Connectivity[2] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[2] : 0.0,   //UZ方向弹性连接刚度
                ValueMx = Condition.Connectivity[3] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[3] : 0.0,   //MX方向弹性连接刚度
                ValueMy = Condition.Connectivity[4] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[4] : 0.0,   //MY方向弹性连接刚度
                ValueMz = Condition.Connectivity[5] == AnalysisConnectivity.ConnectivityEnum.SPRING ? Condition.Spring[5] : 0.0    //MZ方向弹性连接刚度
            };
            return connect;
        }

        /// <summary>
        /// Returns true when any of the six type codes differs from 1. A connect with all six codes
        /// at 1 counts as no release, so Read stores no FrameRls for it.
        /// </summary>
        private bool CheckFrameRls(Connect Con)
        {
            if (Con.TypeUx != 1 || Con.TypeUy != 1 || Con.TypeUz != 1 || Con.TypeMx != 1 || Con.TypeMy != 1 || Con.TypeMz != 1)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the node's ID, first reading the node into m_TsNodePool if that ID is not there
        /// yet, so each node is read at most once per pool fill.
        /// </summary>
        private int CheckNodeId(AnalysisNode analysisnode)
        {
            if (!m_TsTeklaPool.m_TsNodePool.Contains((int)analysisnode.ID.ID))
                Read((analysisnode));
            return (int)analysisnode.ID.ID;
        }

        /// <summary>
        /// Returns the pool ID of the part's material, building and storing a Material entry only
        /// when that ID is not yet in m_TSMat.
        /// </summary>
        private int CreateMaterial(AnalysisPart analysisPart)
        {
            if (m_TsTeklaPool.m_TSMat.Contains((int)analysisPart.Material.ID.ID))
                return (int)analysisPart.Material.ID.ID;

            Material matTemp = new Material();
            matTemp.ID = (int)analysisPart.Material.ID.ID;

            // An ID of 0 is stored under 9999 instead. Because the lookup above uses the raw ID, a
            // material with ID 0 is rebuilt and stored again on each call.
            if (matTemp.ID == 0)
            {
                matTemp.ID = 9999;
            }

            matTemp.Name = analysisPart.Material.Name;

            // An empty name becomes "undefined"; a null name is left as it is, since only
            // string.Empty is compared.
            if (matTemp.Name == string.Empty)
            {
                matTemp.Name = "undefined";
            }

            // Density is scaled by 1e-9 and modulus by 1e-6, so a density of 7850 becomes
            // 0.00000785 and a modulus of 210000000 becomes 210.
            matTemp.MassDensity = analysisPart.Material.Density / 1000000000.0;
            matTemp.PoissonRatio = analysisPart.Material.PoissonsRatio;
            matTemp.ThermaCoefficient = analysisPart.Material.ThermalDilatation;
            matTemp.YoungModulus = analysisPart.Material.ModulusOfElasticity / 1000000.0;

            // A zero modulus is replaced by 1.0, so no material stored here has a zero modulus.
            if (matTemp.YoungModulus == 0.0)
                matTemp.YoungModulus = 1.0;

            // Concrete maps to category 1, foundation soil to 2 and steel to 3; any other type
            // leaves Category as the new Material had it.
            switch (analysisPart.Material.MaterialType)
            {
                case AnalysisMaterial.MaterialTypeEnum.CONCRETE:
                    matTemp.Category = 1;
                    break;
                case AnalysisMaterial.MaterialTypeEnum.FOUNDATION_SOIL:
                    matTemp.Category = 2;
                    break;
                case AnalysisMaterial.MaterialTypeEnum.STEEL:
                    matTemp.Category = 3;
                    break;
            }
            m_TsTeklaPool.m_TSMat[matTemp.ID] = matTemp;

            return matTemp.ID;
        }

        /// <summary>
        /// Returns the pool section ID for a profile and offset pair, creating a SectPro the first
        /// time a pair is seen. GetTeklaSectID must have cached nID first, or the dictionary
        /// indexer throws KeyNotFoundException. On a fresh counter, profile 42 first used centred
        /// gets 1; used with RIGHT_TOP it gets 2; a further centred use returns 1 again.
        /// </summary>
        private int GetSectID(int nID, Position Pos, bool bVertical)
        {
            Section tTSect = m_TSTempTeklaSect[nID];

            T_SectOffset offsetCode = T_SectOffset.CENTER_CENTER;

            // GEN sections keep CENTER_CENTER. Other types take their code from the model Position
            // through the vertical or horizontal table.
            if (tTSect.Type != "GEN")
            {
                if (bVertical)
                {
                    offsetCode = GetNorbeviaSectionOffsetCodeForVerticalSection(Pos, tTSect.Type);
                }
                else
                {
                    offsetCode = GetNorbeviaSectionOffsetCodeForHorizontalSection(Pos, tTSect.Type);
                }
            }

            if (!m_TSTempSect.ContainsKey(nID))
            {
                m_TSTempSect[nID] = new Dictionary<T_SectOffset, int>();
            }


            if (!(m_TSTempSect[nID].ContainsKey(offsetCode)))
            {
                m_TSTempSect[nID][offsetCode] = ++sectId;
                var tResSect = new SectPro { RegularSect = tTSect, ID = sectId, OffSet = offsetCode };
                m_TsTeklaPool.m_TSSect[sectId] = tResSect;
            }

            return m_TSTempSect[nID][offsetCode];
        }

        /// <summary>
        /// Uses the start profile's ID as the cache key and builds the Section only the first time
        /// that ID is seen, so bars sharing a start profile share one Section object; the end
        /// profile plays no part.
        /// </summary>
        private int GetTeklaSectID(AnalysisBar analysisBar)
        {
            int tkSecID = (int)analysisBar.ProfileStart.ID.ID;

            if (!(m_TSTempTeklaSect.ContainsKey(tkSecID)))
            {
                m_TSTempTeklaSect[tkSecID] = SectMethod.CreateSectionForMember(analysisBar);
            }

            return tkSecID;
        }

        /// <summary>
        /// Returns true when both nodes exist and their X and Y round to the same whole numbers; Z
        /// is ignored and null nodes give false. Math.Round sends halves to even, so X values 10.4
        /// and 9.6 both give 10 and match, while 2.5 gives 2 and 3.5 gives 4.
        /// </summary>
        public bool IsVertical(Node startNode, Node endNode)
        {
            return (startNode != null && endNode != null) && (Math.Round(startNode.Pos.X) == Math.Round(endNode.Pos.X)
                && Math.Round(startNode.Pos.Y) == Math.Round(endNode.Pos.Y));
        }

        /// <summary>
        /// Applies the same test to analysis node positions and is used while reading; the Node
        /// overload serves the write passes.
        /// </summary>
        public bool IsVertical(AnalysisNode startNode, AnalysisNode endNode)
        {
            return null != startNode && null != endNode && (Math.Round(startNode.Position.X) == Math.Round(endNode.Position.X)
                && Math.Round(startNode.Position.Y) == Math.Round(endNode.Position.Y));
        }

        /// <summary>
        /// Translates a model Position into an offset code for a horizontal member, branching on
        /// Depth, then Rotation, then Plane. A Depth other than FRONT or MIDDLE falls to the last
        /// branch, and any Rotation or Plane not listed leaves CENTER_CENTER. For example, Depth
        /// MIDDLE, Rotation TOP and Plane LEFT give LEFT_CENTER.
        /// </summary>
        private T_SectOffset GetNorbeviaSectionOffsetCodeForHorizontalSection(Position Pos, string strtype)
        {
            var sectionOffsetCode = T_SectOffset.CENTER_CENTER;


            if (Pos.Depth == Position.DepthEnum.FRONT)							//	向前偏心
            {
                if (Pos.Rotation == Position.RotationEnum.FRONT)			//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)	//	中间
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)	//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)			//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)		//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                }

            }
            else if (Pos.Depth == Position.DepthEnum.MIDDLE)		//	中
            {
                if (Pos.Rotation == Position.RotationEnum.FRONT)		//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)	//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                }

            }
            else
            {														//	向后偏心
                if (Pos.Rotation == Position.RotationEnum.FRONT)			//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)		//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                }
            }

            // For L and C types the code is reflected through its integer value, with c becoming
            // 10 - c: a code whose value is 3 becomes 7, and one whose value is 5 stays 5. Which
            // named code that gives depends on how T_SectOffset is numbered.
            if (strtype == "L")
            {
                var offsetCodeInt = (int)sectionOffsetCode;
                sectionOffsetCode = (T_SectOffset)(10 - offsetCodeInt);
            }
            else if (strtype == "C")
            {
                var offsetCodeInt = (int)sectionOffsetCode;
                sectionOffsetCode = (T_SectOffset)(10 - offsetCodeInt);
            }

            return sectionOffsetCode;
        }

        /// <summary>
        /// Works as the vertical-member counterpart of the horizontal table, with its own
        /// assignments. For example, Depth FRONT, Rotation TOP and Plane MIDDLE give CENTER_TOP.
        /// Unlisted Rotation or Plane values leave CENTER_CENTER.
        /// </summary>
        private T_SectOffset GetNorbeviaSectionOffsetCodeForVerticalSection(Position Pos, string strtype)
        {
            var sectionOffsetCode = T_SectOffset.CENTER_CENTER;

            if (Pos.Depth == Position.DepthEnum.FRONT)							//	向前偏心
            {
                if (Pos.Rotation == Position.RotationEnum.FRONT)			//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }

                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)			//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)		//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                }


            }
            else if (Pos.Depth == Position.DepthEnum.MIDDLE)		//	中
            {
                if (Pos.Rotation == Position.RotationEnum.FRONT)		//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)	//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                }

            }
            else
            {														//	向后偏心
                if (Pos.Rotation == Position.RotationEnum.FRONT)			//	前面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.TOP)		//	顶面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BACK)		//	后面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)			//	中间
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_CENTER;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_BOTTOM;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                }
                else if (Pos.Rotation == Position.RotationEnum.BELOW)		//	底面
                {
                    if (Pos.Plane == Position.PlaneEnum.MIDDLE)		//	中间
                    {
                        sectionOffsetCode = T_SectOffset.CENTER_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.LEFT)	//	左侧
                    {
                        sectionOffsetCode = T_SectOffset.LEFT_TOP;
                    }
                    else if (Pos.Plane == Position.PlaneEnum.RIGHT)		//	右侧
                    {
                        sectionOffsetCode = T_SectOffset.RIGHT_TOP;
                    }
                }
            }

            // Here only T sections are reflected as 10 - c, whereas the horizontal table reflects
            // L and C.
            if (strtype == "T")
            {
                var offsetCodeInt = (int)sectionOffsetCode;
                sectionOffsetCode = (T_SectOffset)(10 - offsetCodeInt);
            }

            return sectionOffsetCode;
        }

        /// <summary>
        /// Turns an offset code back into model Depth and Plane. C sections use a table in which
        /// left/right and top/bottom map the opposite way from all other types, so LEFT_TOP gives
        /// FRONT and RIGHT for C but BEHIND and LEFT otherwise. An offset not in the switch leaves
        /// Depth and Plane as passed in.
        /// </summary>
        public void SetTeklaSectionPos(string strType, T_SectOffset offset, ref Position.DepthEnum Depth,
                                        ref Position.PlaneEnum Plane, ref double OffsetDepth)
        {
            if (strType == "C")
            {
                switch (offset)
                {
                    case T_SectOffset.LEFT_TOP:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                    case T_SectOffset.CENTER_TOP:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_TOP:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                    case T_SectOffset.LEFT_BOTTOM:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                    case T_SectOffset.CENTER_BOTTOM:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_BOTTOM:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                    case T_SectOffset.LEFT_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                    case T_SectOffset.CENTER_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                }
            }
            else
            {
                switch (offset)
                {
                    case T_SectOffset.LEFT_TOP:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                    case T_SectOffset.CENTER_TOP:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_TOP:
                        Depth = Position.DepthEnum.BEHIND;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                    case T_SectOffset.LEFT_BOTTOM:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                    case T_SectOffset.CENTER_BOTTOM:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_BOTTOM:
                        Depth = Position.DepthEnum.FRONT;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                    case T_SectOffset.LEFT_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.LEFT;
                        break;
                    case T_SectOffset.CENTER_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.MIDDLE;
                        break;
                    case T_SectOffset.RIGHT_CENTER:
                        Depth = Position.DepthEnum.MIDDLE;
                        Plane = Position.PlaneEnum.RIGHT;
                        break;
                }
            }

            // OffsetDepth is negated for every type except L; callers here pass 0, so the value
            // stays zero.
            if (strType != "L")
            {
                OffsetDepth = (-1) * OffsetDepth;
            }
        }

        /// <summary>
        /// Applies vertical-member corrections after SetTeklaSectionPos. T adds 180 to the rotation
        /// offset and C is unchanged. Any other type exchanges LEFT with RIGHT and FRONT with
        /// BEHIND while MIDDLE stays, so Depth FRONT with Plane LEFT ends as BEHIND with RIGHT.
        /// </summary>
        public void AdjustSectionForVerticalMember(string strType, ref Position.DepthEnum Depth, ref Position.PlaneEnum Plane,
                                                    ref double OffsetRotation)
        {
            Position.PlaneEnum tPlane = Plane;
            Position.DepthEnum tDepth = Depth;

            if (strType == "T")
            {
                OffsetRotation = OffsetRotation + 180;
            }
            else if (strType == "C")
            {
                // NOP
            }
            else
            {
                if (tPlane == Position.PlaneEnum.MIDDLE) { }
                else if (tPlane == Position.PlaneEnum.RIGHT)
                {
                    tPlane = Position.PlaneEnum.LEFT;
                }
                else if (tPlane == Position.PlaneEnum.LEFT)
                {
                    tPlane = Position.PlaneEnum.RIGHT;
                }

                if (tDepth == Position.DepthEnum.MIDDLE) { }
                else if (tDepth == Position.DepthEnum.FRONT)
                {
                    tDepth = Position.DepthEnum.BEHIND;
                }
                else if (tDepth == Position.DepthEnum.BEHIND)
                {
                    tDepth = Position.DepthEnum.FRONT;
                }
            }
            Plane = tPlane;
            Depth = tDepth;
        }

        /// <summary>
        /// Applies horizontal-member corrections. C adds 180 to the rotation offset. L subtracts
        /// 180 and exchanges LEFT with RIGHT and FRONT with BEHIND. All other types pass through. A
        /// beta angle of 180 on an L section therefore becomes a rotation offset of 0.
        /// </summary>
        public void AdjustSectionForHorizontalMember(string strType, ref Position.DepthEnum Depth, ref Position.PlaneEnum Plane,
                                                        ref double OffsetRotation)
        {
            Position.PlaneEnum tPlane = Plane;
            Position.DepthEnum tDepth = Depth;

            if (strType == "C")
            {
                OffsetRotation = OffsetRotation + 180;
            }
            else if (strType == "L")
            {
                OffsetRotation = OffsetRotation - 180;
                if (tPlane == Position.PlaneEnum.MIDDLE) { }
                else if (tPlane == Position.PlaneEnum.RIGHT)
                {
                    tPlane = Position.PlaneEnum.LEFT;
                }
                else if (tPlane == Position.PlaneEnum.LEFT)
                {
                    tPlane = Position.PlaneEnum.RIGHT;
                }

                if (tDepth == Position.DepthEnum.MIDDLE) { }
                else if (tDepth == Position.DepthEnum.FRONT)
                {
                    tDepth = Position.DepthEnum.BEHIND;
                }
                else if (tDepth == Position.DepthEnum.BEHIND)
                {
                    tDepth = Position.DepthEnum.FRONT;
                }
            }
            Plane = tPlane;
            Depth = tDepth;
        }

        /// <summary>
        /// Computes a × b, here the member axis crossed with another vector, together with its
        /// length. For example, (1000, 0, 0) × (0, 0, 1) gives (0, -1000, 0) with length 1000.
        /// </summary>
        private void CrossProduct(double localX_X, double localX_Y, double localX_Z, double up_X, double up_Y, double up_Z,
                                    ref double uplocalZ0_X, ref double uplocalZ0_Y, ref double uplocalZ0_Z, ref double uplocalZ0_Length)
        {

            uplocalZ0_X = (localX_Y * up_Z) - (localX_Z * up_Y);

            uplocalZ0_Y = (localX_Z * up_X) - (localX_X * up_Z);

            uplocalZ0_Z = (localX_X * up_Y) - (localX_Y * up_X);

            uplocalZ0_Length = Math.Sqrt(uplocalZ0_X * uplocalZ0_X + uplocalZ0_Y * uplocalZ0_Y + uplocalZ0_Z * uplocalZ0_Z);
        }

        /// <summary>
        /// Computes the same cross product without the length; it is used where only the sign of
        /// the result against the axis matters.
        /// </summary>
        private void CrossProduct(double localX_X, double localX_Y, double localX_Z, double up_X, double up_Y, double up_Z,
                                    ref double uplocalZ0_X, ref double uplocalZ0_Y, ref double uplocalZ0_Z)
        {

            uplocalZ0_X = (localX_Y * up_Z) - (localX_Z * up_Y);

            uplocalZ0_Y = (localX_Z * up_X) - (localX_X * up_Z);

            uplocalZ0_Z = (localX_X * up_Y) - (localX_Y * up_X);
        }

        /// <summary>
        /// Reads the type string of a section that GetSectID has already stored in
        /// m_TsTeklaPool.m_TSSect.
        /// </summary>
        private string GetSectType(int sectID)
        {
            return (m_TsTeklaPool.m_TSSect[sectID] as SectPro).RegularSect.Type;
        }

        /// <summary>
        /// Derives the member rotation in degrees, in [0, 360), from the member axis, the part's up
        /// direction and the section type. Columns use atan2 of the axis × up vector. Other members
        /// take the angle between axis × up and axis × global Z, with the sign set by the axis
        /// direction. The result snaps to a whole degree when within 0.01, then shifts for T, L and
        /// C sections before wrapping.
        /// </summary>
        private double CalcBetaAngle(Tekla.Structures.Geometry3d.Vector startNode, Tekla.Structures.Geometry3d.Vector endNode, Tekla.Structures.Geometry3d.Vector upDirection, int sectID, bool bVertical)
        {
            double betaAngle = 0.0;

            //!矢量判等的阈值
            double tolerance = 0.000001;

            // This is the snap threshold in degrees used near the end: 44.995 becomes 45, because
            // floor(45.005) is 45 and the gap is under 0.01, while 44.5 stays 44.5.
            double pi_2 = 0.01;

            //!构件局部X轴矢量
            double localX_X = endNode.X - startNode.X;
            double localX_Y = endNode.Y - startNode.Y;
            double localX_Z = endNode.Z - startNode.Z;

            //!弧度->度
            double RtoD = 180.0 / Math.PI;

            //! 用户定义的矢量
            double up_X = upDirection.X;
            double up_Y = upDirection.Y;
            double up_Z = upDirection.Z;

            double uplocalZ0_Length = 0.0;
            double uplocalZ0_X = 0.0;
            double uplocalZ0_Y = 0.0;
            double uplocalZ0_Z = 0.0;

            //【立柱】构件局部 X 轴矢量在平面 XY 的投影为零，垂直于水平面
            bool bColumn = Math.Sqrt(localX_X * localX_X + localX_Y * localX_Y) < tolerance;

            // If up is parallel to the member axis, the product's length is under tolerance and
            // the angle stays 0 before the type shifts below.
            CrossProduct(localX_X, localX_Y, localX_Z, up_X, up_Y, up_Z, ref uplocalZ0_X, ref uplocalZ0_Y, ref uplocalZ0_Z, ref uplocalZ0_Length);

            string szType = GetSectType(sectID);

            if (uplocalZ0_Length > tolerance)
            {
                // bColumn uses the exact XY length of the axis, while bVertical comes from rounded
                // coordinates, so a member whose ends differ by 0.3 in X counts as vertical but
                // not as a column.
                if (bColumn)
                {
                    // Column example: axis (0, 0, 3000) with up (1, 0, 0) gives axis × up = (0,
                    // 3000, 0), so atan2(0, 3000) is 0 and the angle is 180; a C section then
                    // turns it into -180.
                    betaAngle = -Math.Atan2(uplocalZ0_X, uplocalZ0_Y) * RtoD + 180;
                    if (szType == "C")
                    {
                        betaAngle *= -1;
                    }
                }
                else
                {                                                                               //【横梁】构件局部 X 轴矢量在平面 XY 的投影不为零
                    double CurUcsVec_Length = 0.0;
                    double CurUcsVec_X = 0.0;
                    double CurUcsVec_Y = 0.0;
                    double CurUcsVec_Z = 0.0;
                    double nLZmultUp_X = 0.0;
                    double nLZmultUp_Y = 0.0;
                    double nLZmultUp_Z = 0.0;

                    // The reference direction is the axis crossed with global Z, given as (0, 0,
                    // 1000). Its length is non-zero here because a non-column axis has an XY
                    // component.
                    CrossProduct(localX_X, localX_Y, localX_Z, 0, 0, 1000, ref CurUcsVec_X, ref CurUcsVec_Y, ref CurUcsVec_Z, ref CurUcsVec_Length);

                    double lengthProduct = uplocalZ0_Length * CurUcsVec_Length;
                    if (lengthProduct > 0.0)
                    {
                        // The cosine is clamped to [-1, 1] so that rounding error cannot make Acos
                        // return NaN.
                        double cosValue = (uplocalZ0_X * CurUcsVec_X + uplocalZ0_Y * CurUcsVec_Y + uplocalZ0_Z * CurUcsVec_Z) / lengthProduct;
                        if (cosValue > 1)
                            cosValue = 1.0;
                        else if (cosValue < -1)
                            cosValue = -1.0;
                        betaAngle = Math.Acos(cosValue) * RtoD;
                        // The sign depends on whether reference × (axis × up) points along the
                        // axis. For axis (1000, 0, 0) and up (0, 1, 0), axis × up is (0, 0, 1000)
                        // and the reference is (0, -1000000, 0). The cosine is 0, giving 90
                        // degrees, but the check product (-1000000000, 0, 0) opposes the axis,
                        // giving -90, which the wrap turns into 270. With up (0, 0, 1) the angle
                        // is 0.
                        CrossProduct(CurUcsVec_X, CurUcsVec_Y, CurUcsVec_Z, uplocalZ0_X, uplocalZ0_Y, uplocalZ0_Z, ref nLZmultUp_X, ref nLZmultUp_Y, ref nLZmultUp_Z);
                        if (nLZmultUp_X * localX_X + nLZmultUp_Y * localX_Y + nLZmultUp_Z * localX_Z < 0.0)
                            betaAngle = -betaAngle;
                    }
                }

                //去掉小数,够整接近
                double nBetaAngle2Int = Math.Floor(betaAngle + pi_2);
                if (Math.Abs(betaAngle - nBetaAngle2Int) < pi_2)
                    betaAngle = nBetaAngle2Int;
            }

            // T adds 180 on vertical members, L adds 180 on horizontal ones, and C negates (angle
            // + 360) when vertical or adds 180 otherwise; other types are unchanged. The while
            // loops then bring the result into [0, 360), so -90 becomes 270 and 540 becomes 180.
            if (szType == "T" && bVertical)
            {
                betaAngle += 180;
            }
            else if (szType == "L" && !bVertical)
            {
                betaAngle += 180;
            }
            else if (szType == "C")
            {
                if (bVertical)
                {
                    betaAngle += 360;
                    betaAngle = betaAngle * -1;
                }
                else
                {
                    betaAngle += 180;
                }
            }
            while (betaAngle >= 360) betaAngle -= 360;
            while (betaAngle < 0) betaAngle += 360;

            return betaAngle;
        }

        /// <summary>
        /// Returns the member read under this ID, or null when the pool entry is not a Member.
        /// </summary>
        public Member GetMember(int memberID)
        {
            return m_TsTeklaPool.m_TsMembPool[memberID] as Member;
        }
    }
}
