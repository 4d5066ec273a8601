/*
 * Converts a structural model in both directions between ISM objects and the program's own
 * database records, using the API and model handed to the constructor. One set of methods takes
 * records such as materials, sections, thicknesses, nodes and load cases and adds matching ISM
 * objects to that one model. The other set reads ISM members, supports and load cases back into
 * records. When reading back, IDs come from the sorted-list data pools passed in: nodes are
 * matched by coordinates, elements by comparison with elements rebuilt from member geometry,
 * materials by name, thicknesses by value, and sections through the public SectionMapData
 * dictionary. Element conversion therefore needs the node, material and thickness pools filled
 * first. The load readers also need the element pool, because they rebuild elements and look them
 * up there.
 */
#region Using

using System;
using System.Collections.Generic;

using Bentley.Structural.Ism.Api_3_0; //bentley specific
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

#endregion

namespace Norbevia.Convert.ISM
{
    /// <summary>
    /// One instance works on a single ISM model and API pair for its whole life, so every object it
    /// builds ends up in the same model.
    /// </summary>
    public class IsmDataCreator
    {
        #region 상수 및 멤버

        // Constants from initial Ism Converter code
        private const double EPSILON = 1e-8;

        /// <summary>
        /// Set once by the constructor and never replaced, so objects from every call land in the
        /// same model.
        /// </summary>
        private IIsmModel ismModel = null;
        private IIsmApi ismApi = null;

        /// <summary>
        /// Maps an ISM section object to the section ID that CreateElement writes into an element's
        /// proId, and no method of this class fills it. A curve member whose section is null or
        /// absent from this dictionary gets the ID 10000 instead.
        /// </summary>
        public Dictionary<IIsmSection, int> SectionMapData = new Dictionary<IIsmSection, int>();

        private static Nullable<bool>[] s_allFixed = new Nullable<bool>[] { true, true, true, true, true, true };
        /// <summary>
        /// Six rows, one per degree of freedom: R, S and T translation, then R, S and T rotation.
        /// Column 0 holds the property name for a member's start and column 1 the one for its end.
        /// GetIsmFixity, SetIsmFixity and CreateRigidlinkPoints all index it as [i, start ? 0 : 1]
        /// with i from 0 to 5.
        /// </summary>
        private static string[,] s_ismFixityParams = new string[,] {
            { "RAxisTranslationFixity1", "RAxisTranslationFixity2" },
            { "SAxisTranslationFixity1", "SAxisTranslationFixity2" },
            { "TAxisTranslationFixity1", "TAxisTranslationFixity2" },
            { "RAxisRotationFixity1", "RAxisRotationFixity2" },
            { "SAxisRotationFixity1", "SAxisRotationFixity2" },
            { "TAxisRotationFixity1", "TAxisRotationFixity2" }
        };
        private static string[,] s_rvtFixityParams = new string[,] {
            { "STRUCTURAL_BOTTOM_RELEASE_FX", "STRUCTURAL_START_RELEASE_FX" },
            { "STRUCTURAL_BOTTOM_RELEASE_FY", "STRUCTURAL_START_RELEASE_FY" },
            { "STRUCTURAL_BOTTOM_RELEASE_FZ", "STRUCTURAL_START_RELEASE_FZ" },
            { "STRUCTURAL_BOTTOM_RELEASE_MX", "STRUCTURAL_START_RELEASE_MX" },
            { "STRUCTURAL_BOTTOM_RELEASE_MY", "STRUCTURAL_START_RELEASE_MY" },
            { "STRUCTURAL_BOTTOM_RELEASE_MZ", "STRUCTURAL_START_RELEASE_MZ" },
            { "STRUCTURAL_TOP_RELEASE_FX", "STRUCTURAL_END_RELEASE_FX" },
            { "STRUCTURAL_TOP_RELEASE_FY", "STRUCTURAL_END_RELEASE_FY" },
            { "STRUCTURAL_TOP_RELEASE_FZ", "STRUCTURAL_END_RELEASE_FZ" },
            { "STRUCTURAL_TOP_RELEASE_MX", "STRUCTURAL_END_RELEASE_MX" },
            { "STRUCTURAL_TOP_RELEASE_MY", "STRUCTURAL_END_RELEASE_MY" },
            { "STRUCTURAL_TOP_RELEASE_MZ", "STRUCTURAL_END_RELEASE_MZ" }
        };
        private static string[,] s_rvtFixityTypeParams = new string[,] {
            { "STRUCTURAL_BOTTOM_RELEASE_TYPE", "STRUCTURAL_START_RELEASE_TYPE" },
            { "STRUCTURAL_TOP_RELEASE_TYPE", "STRUCTURAL_END_RELEASE_TYPE" }            
        };

        #endregion

        #region 생성

        /// <summary>
        /// Every later call works on these two references. The model may already hold objects, and
        /// the lookups in FindSurfaceMemberByPoint, CreateSTLDCase and CreateRigidlinkPoints search
        /// whatever it holds.
        /// </summary>
        public IsmDataCreator(IIsmApi ismApi, IIsmModel ismModel)
        {
            this.ismModel = ismModel;
            this.ismApi = ismApi;
        }
        #endregion

        #region ISM 생성 관련 함수

        /// <summary>
        /// Adds one ISM node at (x, y, z). CreateSTLDCase later finds curve members by testing
        /// whether their control points contain such a node's Location, so the coordinates must be
        /// the same ones used to build the members.
        /// </summary>
        public IIsmNode CreateNode(int no, double x, double y, double z)
        {
            IIsmNode node = ismModel.AddNode(null);
            node.CopyAllShadowProperties();
            var condition = (IIsmNodeBoundaryCondition)node.GetProperty("BoundaryCondition");
            node.Location = ismApi.NewPoint3D(x, y, z);
            return node;
        }

        /// <summary>
        /// The elevation stored here is what CreateStory(IIsmStory) reads back, and an unset
        /// elevation reads back as 0.
        /// </summary>
        public IIsmStory CreateStory(string name, double elevation, bool bFLDIAP)
        {
            var story = ismModel.AddStory(null);
            story.Name = name;
            story.ReferenceElevation = elevation;
            return story;
        }

        /// <summary>
        /// Any material type other than STEEL is written as concrete. Each property is set only
        /// when the source value exceeds 1e-5, so a zero or negative value leaves the ISM default
        /// in place rather than writing 0. Steel takes its unit mass from dMass and also gets a
        /// thermal coefficient. Concrete takes its unit mass from dDen and gets no thermal value.
        /// </summary>
        public IIsmMaterial CreateMaterial(Material data)
        {
            if (data.matType.Equals(MaterialType.STEEL))
            {
                var mat = ismModel.AddSteel(null);
                if (data.m_Mat1.dElast > 1e-5) mat.ElasticModulus = data.m_Mat1.dElast;
                // Poisson's ratio is capped at 0.5 for steel only: a source value of 0.6 is
                // written as 0.5, while 0.3 passes through unchanged. The concrete branch below
                // writes its value without the cap.
                if (data.m_Mat1.dPoisn > 1e-5) mat.PoissonsRatio = Math.Min(data.m_Mat1.dPoisn,0.5);
                if (data.m_Mat1.dMass > 1e-5) mat.UnitMass = data.m_Mat1.dMass;
                if (data.m_Mat1.dThermal > 1e-5) mat.ThermalExpansionCoefficient = data.m_Mat1.dThermal;

                mat.Name = data.strName;
                return mat;
            }
            else
            {
                var mat = ismModel.AddConcrete(null);
                if (data.m_Mat1.dElast > 1e-5) mat.SpecifiedElasticModulus = data.m_Mat1.dElast;
                if (data.m_Mat1.dPoisn > 1e-5) mat.PoissonsRatio = data.m_Mat1.dPoisn;
                if (data.m_Mat1.dDen > 1e-5) mat.UnitMass = data.m_Mat1.dDen;

                mat.Name = data.strName;
                return mat;
            }
        }

        /// <summary>
        /// The ISM table section name comes from the section mapping service, looked up by the
        /// section's full name with ElementType.BEAM for every section. The section is then added
        /// from the "GB" table under that name.
        /// </summary>
        public IIsmSection CreateSection(string mapName, Section sectionCode)
        {
            string name = norbevia.convert.MapSectionService.INST.FindMapName(sectionCode.strFullName, ElementType.BEAM);

            // An empty mapped name throws rather than adding a table section with no name, so one
            // unmapped section ends the call.
            if (name == "") { throw new Exception("创建截面失败，可能是截面映射时出错！"); }

            var ismSection = ismModel.AddTableSection("GB", name);
            return ismSection;
        }

        /// <summary>
        /// Builds a beam or column as a closed polyline through nodeLst, so CreateElement later
        /// sees the first point repeated at the end. The material cast throws InvalidCastException
        /// for anything that is not an IIsmCurveMemberMaterial. The steps run in this order: the
        /// section's offsets shift the location, the placement point is applied, orientation and
        /// use are chosen by element type, and the shadow placement point is copied last, after
        /// mirroring.
        /// </summary>
        public IIsmCurveMember CreateCurveMember(ElementType elemType, IIsmPoint3D[] nodeLst, IIsmMaterial matl, IIsmSection sect, Section jalnodexSect4Ism)
        {
            IIsmCurveMember ismCurveMember = ismModel.AddCurveMember(null);

            ismCurveMember.Material = (IIsmCurveMemberMaterial)matl;
            ismCurveMember.Section = sect;
            ismCurveMember.Location = ismApi.NewClosedPolyline3D(nodeLst);

            double dZoffset = 0, dYoffset = 0;
            IsmSectionPlacementPoint pt;
            // The arguments bind by position. dZoffset receives the callee's dOffsetY, which is
            // the section's dHOff_I, and dYoffset receives dOffsetZ, which is dVOff_I. pt receives
            // the placement point cast from the lateral offset type.
            GetJalnodexOffset4Ism(jalnodexSect4Ism, out pt, out dZoffset, out dYoffset);

            IIsmPoint3D vec;
            // Only a positive offset moves the member. The shift is the start direction crossed
            // with global X and scaled by the offset. For a unit direction along global Y, (0, 1,
            // 0) × (1, 0, 0) = (0, 0, -1), so an offset of 100 shifts the line by (0, 0, -100). A
            // member along global X gives a zero cross product and does not move.
            if (dZoffset > 0)
            {
                vec = ismCurveMember.Location.StartDirection.CrossProduct(ismApi.NewPoint3D(1, 0, 0)).Times(dZoffset);
                ismCurveMember.Location = ismCurveMember.Location.Offset(vec);
            }
            // Same step with global Y. A member along global X gives (1, 0, 0) × (0, 1, 0) = (0,
            // 0, 1), so an offset of 50 shifts it by (0, 0, 50), while a member along global Y
            // does not move. When both offsets are positive, both shifts apply in turn.
            if (dYoffset > 0)
            {
                vec = ismCurveMember.Location.StartDirection.CrossProduct(ismApi.NewPoint3D(0, 1, 0)).Times(dYoffset);
                ismCurveMember.Location = ismCurveMember.Location.Offset(vec);
            }

            // Set after the shifts. The value is whatever enum member the integer from
            // GetOffsetType casts to, because the callee's initial Centroid is always overwritten.
            ismCurveMember.PlacementPoint = pt;

            // Only COLUMN gets the vertical orientation (0, 0, 1) and the Column use. Every other
            // element type is made a beam with orientation (0, 1, 0).
            if (elemType == ElementType.COLUMN)
            {
                ismCurveMember.Orientation = ismApi.NewPoint3D(0, 0, 1);
                ismCurveMember.Use = IsmCurveMemberUse.Column;
            }
            else
            {
                ismCurveMember.Orientation = ismApi.NewPoint3D(0, 1, 0);
                ismCurveMember.Use = IsmCurveMemberUse.Beam;
            }
            ismCurveMember.MirrorShapeAboutYAxis = true;

            // 파라메트릭의 경우 CopyAllShadowProperties를 하면 원본의 Location을 간섭하므로(Placement Point 안맞음)
            // MirrorShapeAboutYAxis = true 설정 후 CopyShadowPlacementPointAndAdjustLocation 사용
            ismCurveMember.CopyShadowPlacementPointAndAdjustLocation();

            return ismCurveMember;
        }

        /// <summary>
        /// Builds a wall or deck whose boundary is a closed polyline through nodeLst. The material
        /// cast throws InvalidCastException for anything that is not an IIsmSurfaceMemberMaterial.
        /// CreateThickness and CreateElement(IIsmSurfaceMember) read back the thickness, offset and
        /// use written here, so those values must keep the forms the readers expect.
        /// </summary>
        public IIsmSurfaceMember CreateSurfaceMember(ElementType elemType, IIsmPoint3D[] nodeLst,
            IIsmMaterial matl, Thickness tk)
        {
            double d = tk.dThickIn;
            IIsmSurfaceMember ismSurfM = ismModel.AddSurfaceMember(null);
            ismSurfM.Material = (IIsmSurfaceMemberMaterial)matl;
            var thickList = new List<double>();
            ismSurfM.Boundary = ismApi.NewClosedPolyline3D(nodeLst);
            // Adds one equal entry per input point, so the averaging in CreateThickness and
            // CreateElement returns dThickIn itself: four entries of 200 sum as 50 + 50 + 50 + 50
            // = 200. The count follows nodeLst, including any repeated closing point.
            foreach (IIsmPoint3D node in nodeLst)
            {
                thickList.Add(d);
            }
            ismSurfM.Thickness = thickList;
            ismSurfM.SetUniformThickness(d);
            ismSurfM.PlacementSurface = IsmPlacementSurface.Center;
            
            // With the offset flag set, a positive offset selects the Top surface and zero or a
            // negative one selects Bottom, so 30 gives Top and -30 gives Bottom. CreateThickness
            // reads Offset[0] back and negates it unless the surface is Bottom.
            if (tk.bOFFSET)
            {
                var offset = tk.GetOffset();
                ismSurfM.Offset.Add(offset);
                ismSurfM.SetUniformOffset(offset);
                if (offset > 0.0)
                    ismSurfM.PlacementSurface = IsmPlacementSurface.Top;
                else
                    ismSurfM.PlacementSurface = IsmPlacementSurface.Bottom;
            }

            // Any element type other than WALL, PLANE included, becomes a deck. CreateThickness
            // maps the Wall use back to thickness ID 1 and every other use to 2.
            if (elemType == ElementType.WALL)
            {
                ismSurfM.Use = IsmSurfaceMemberUse.Wall;
            }
            else
            {
                ismSurfM.Use = IsmSurfaceMemberUse.Deck;
            }

            return ismSurfM;
        }

        /// <summary>
        /// Adds a load case and fills it from two lists, either of which may be null. A
        /// concentrated load is kept only when nodeMap has its nNodeK and some curve member in the
        /// model has that node's Location among its control points; otherwise it is skipped. A beam
        /// load is kept only when CurveMembermap has its nElemK. Each ISM load's Name is the source
        /// record's ID as text.
        /// </summary>
        public IIsmLoadCase CreateSTLDCase(string strName, LoadCaseType nType, string strDesc, List<ConLoad> conlst, List<BeamLoad> Beamlst, Dictionary<int, IIsmNode> nodeMap, Dictionary<int, IIsmCurveMember> CurveMembermap)
        {
            IIsmLoadCase ismLoggroup = ismModel.AddLoadCase(null);
            ismLoggroup.Name = strName;
            // GetLoadCause returns IsmLoadCause.Other for every type, so every case written here
            // has that cause.
            ismLoggroup.LoadCause = this.GetLoadCause(nType);

            IIsmPointForceMemberLoad pointForce;
            if (conlst != null)
            {
                foreach (ConLoad con in conlst)
                {
                    IIsmNode node;
                    if (!nodeMap.TryGetValue(con.nNodeK, out node))
                        continue;
                    // The curve members are scanned in model order and the loop stops at the first
                    // one touching the node. A node shared by several members therefore gets one
                    // point force, on whichever member the model lists first.
                    foreach (IIsmCurveMember curvemember in ismModel.GetCurveMembers())
                    {
                        var spanning = curvemember as IIsmSpanningMember;
                        if (!curvemember.Location.ControlPoints().Contains(node.Location))
                            continue;
                        pointForce = ismLoggroup.AddPointForce(spanning, null);
                        pointForce.Location = node.Location;
                        pointForce.Name = ((IJalnodexObject)con).ID.ToString();
                        pointForce.Force = ismApi.NewPoint3D(con.dFx, con.dFy, con.dFz);
                        pointForce.Moment = ismApi.NewPoint3D(con.dMx, con.dMy, con.dMz);
                        break;
                    }
                }
            }
            if (Beamlst != null)
            {
                foreach (BeamLoad beamforce in Beamlst)
                {
                    IIsmCurveMember member;
                    if (!CurveMembermap.TryGetValue(beamforce.nElemK, out member))
                     continue;

                    IIsmCurveForceMemberLoad curveForce = ismLoggroup.AddCurveForce(member, null);
                    curveForce.Location = member.Location;
                    curveForce.Name = ((IJalnodexObject)beamforce).ID.ToString();

                    // Only dVal1 and dVal2 are read. They become the two end values, Force0 and
                    // Force1 or Moment0 and Moment1, of a load over the whole member, and no
                    // distance value is used. A direction other than GX, GY or GZ, or a type other
                    // than BEAM or BEAM_T, leaves a curve force with only its location and name.
                    // CreateLineLoad reads these values back at distances 0 and 1.
                    if (beamforce.nType == LoadType.BEAM)
                    {
                        if (beamforce.strDir.Equals("GX"))
                        {
                            curveForce.Force0 = ismApi.NewPoint3D(beamforce.dVal1, 0, 0);
                            curveForce.Force1 = ismApi.NewPoint3D(beamforce.dVal2, 0, 0);
                        }
                        else if (beamforce.strDir.Equals("GY"))
                        {
                            curveForce.Force0 = ismApi.NewPoint3D(0, beamforce.dVal1, 0);
                            curveForce.Force1 = ismApi.NewPoint3D(0, beamforce.dVal2, 0);
                        }
                        else if (beamforce.strDir.Equals("GZ"))
                        {
                            curveForce.Force0 = ismApi.NewPoint3D(0, 0, beamforce.dVal1);
                            curveForce.Force1 = ismApi.NewPoint3D(0, 0, beamforce.dVal2);
                        }
                    }
                    else if (beamforce.nType == LoadType.BEAM_T)
                    {
                        // BEAM_T uses the same direction codes as BEAM but fills the moment pair.
                        // This matches the BEAM_T records that CreateLineLoad produces from
                        // Moment0 and Moment1.
                        if (beamforce.strDir.Equals("GX"))
                        {
                            curveForce.Moment0 = ismApi.NewPoint3D(beamforce.dVal1, 0, 0);
                            curveForce.Moment1 = ismApi.NewPoint3D(beamforce.dVal2, 0, 0);
                        }
                        else if (beamforce.strDir.Equals("GY"))
                        {
                            curveForce.Moment0 = ismApi.NewPoint3D(0, beamforce.dVal1, 0);
                            curveForce.Moment1 = ismApi.NewPoint3D(0, beamforce.dVal2, 0);
                        }
                        else if (beamforce.strDir.Equals("GZ"))
                        {
                            curveForce.Moment0 = ismApi.NewPoint3D(0, 0, beamforce.dVal1);
                            curveForce.Moment1 = ismApi.NewPoint3D(0, 0, beamforce.dVal2);
                        }
                    }
                }
            }
            return ismLoggroup;
        }

        /// <summary>
        /// Each flag fixes one degree of freedom of a new support at the node's location, in R, S,
        /// T translation then rotation order. CreateConstraint(IIsmPointSupport) reads the six
        /// flags back as 1 or 0 through Nullable.Value, so any flag left unset throws
        /// InvalidOperationException there.
        /// </summary>
        public IIsmPointSupport CreatePointSupportByConstraint(IIsmNode node, bool Rt, bool St, bool Tt, bool Rr, bool Sr, bool Tr)
        {
            IIsmPointSupport support = ismModel.AddPointSupport(null);
            support.Location = node.Location;
            support.RAxisTranslationFixed = Rt;
            support.SAxisTranslationFixed = St;
            support.TAxisTranslationFixed = Tt;
            support.RAxisRotationFixed = Rr;
            support.SAxisRotationFixed = Sr;
            support.TAxisRotationFixed = Tr;
            return support;
        }
        //233 신규 RIGIDLINK의 서브노드 미 연결 Spring(MGT로 옴기면서 조건식 추가됨)
        public IIsmNode CreateRigidlinkPoints(int nNodeK, string strName, string strDof, string strGroup, string MainId)
        {
            // Looks the node up by its ID written as text, so only an ISM node whose ID is the
            // decimal form of nNodeK is found; when none exists the method returns null.
            // CreateRigidlink(string, IList<IIsmNode>) later parses those same IDs back with
            // int.Parse.
            IIsmNode confirmNode = ismModel.FindNode(nNodeK.ToString());
            if (confirmNode == null) return null;
            else
            {
                bool[] allTrue = new bool[] { true, true, true, true, true, true };
                confirmNode.Name = strName;
                // With a DOF string, the node keeps strDof and strGroup. Without one, it keeps
                // only MainId, which is the property CreateRigidlink matches when it gathers the
                // nodes named "RigidlinkSub".
                if (strDof != null)
                {
                    confirmNode.SetCustomProperty("strDof", strDof);
                    confirmNode.SetCustomProperty("strGroup", strGroup);
                }
                else
                {
                    confirmNode.SetCustomProperty("MainId", MainId);
                }


                // Every curve member touching the node is updated. When the node is the member's
                // start point, all six start fixity properties are set to true. When it is the
                // second control point, which is the end of a member built from two points, all
                // six end properties are set. A member touching the node at both places gets both
                // sets.
                foreach (var member in ismModel.GetCurveMembers())
                {
                    if (confirmNode.Location.Equals(member.Location.StartPoint))
                    {
                        for (int i = 0; i < 6; ++i)
                            member.SetProperty(s_ismFixityParams[i, 0], true);
                    }
                   
                    if (confirmNode.Location.Equals(member.Location.ControlPoint(1)))//상세 트러스 좌굴해석
                    {
                        for (int i = 0; i < 6; ++i)
                            member.SetProperty(s_ismFixityParams[i, 1], true);
                    }
                }
            }
            return confirmNode;
        }

        /// <summary>
        /// The stiffness counterpart of CreatePointSupportByConstraint.
        /// CreateSpring(IIsmPointSupport) converts each of the six stiffnesses back with a (double)
        /// cast, which throws InvalidOperationException for a value left unset.
        /// </summary>
        public IIsmPointSupport CreatePointSupportBySpring(IIsmNode node, double Rt, double St, double Tt, double Rr, double Sr, double Tr)
        {
            IIsmPointSupport support = ismModel.AddPointSupport(null);
            support.Location = node.Location;
            support.RAxisTranslationStiffness = Rt;
            support.SAxisTranslationStiffness = St;
            support.TAxisTranslationStiffness = Tt;
            support.RAxisRotationStiffness = Rr;
            support.SAxisRotationStiffness = Sr;
            support.TAxisRotationStiffness = Tr;
            return support;
        }

        private IsmLoadCause GetLoadCause(LoadCaseType nType)
        {
            return IsmLoadCause.Other;
        }

        /// <summary>
        /// Maps a section shape code to an ISM parametric shape kind, for example "H" to WideFlange
        /// and "2L" to DoubleAngle. A null code gives the enum's zero value, and any unlisted code,
        /// like "SB", gives RectangularBar.
        /// </summary>
        private IsmParametricShapeKind GetIsmShape(SectionType type, string strShape)
        {
            IsmParametricShapeKind shape = IsmParametricShapeKind.RectangularBar;
            switch (strShape)
            {
                case null:
                    shape = default(IsmParametricShapeKind);
                    break;
                case "C":
                    shape = IsmParametricShapeKind.Channel;
                    break;
                case "2L":
                    shape = IsmParametricShapeKind.DoubleAngle;
                    break;
                case "P":
                    shape = IsmParametricShapeKind.Pipe;
                    break;
                case "B":
                    shape = IsmParametricShapeKind.Tube;
                    break;
                case "H":
                    shape = IsmParametricShapeKind.WideFlange;
                    break;
                case "L":
                    shape = IsmParametricShapeKind.Angle;
                    break;
                case "SR":
                    shape = IsmParametricShapeKind.RoundBar;
                    break;
                case "SB":
                    shape = IsmParametricShapeKind.RectangularBar;
                    break;
                case "T":
                    shape = IsmParametricShapeKind.Tee;
                    break;
                default:
                    shape = IsmParametricShapeKind.RectangularBar;
                    break;
            }
            return shape;
        }
        
        #endregion

        #region 제거 예정
        /// <summary>
        /// Writes the I-end flags to the member's start fixity and the J-end flags to its end
        /// fixity through SetIsmFixity, then copies the four reaction values. GetFrameRLS reads the
        /// same properties back into a new record.
        /// </summary>
        public void SetFrameRLS(ref IIsmCurveMember ismCurveMember, FrameRLS frameRLS)
        {
            SetIsmFixity(ref ismCurveMember, true, frameRLS.GetIFixFlags());
            SetIsmFixity(ref ismCurveMember, false, frameRLS.GetJFixFlags());
            ismCurveMember.ReactionForceAtStart = frameRLS.dFzi;
            ismCurveMember.ReactionForceAtEnd = frameRLS.dFzj;
            ismCurveMember.ReactionMomentAtStart = frameRLS.dMyi;
            ismCurveMember.ReactionMomentAtEnd = frameRLS.dMyj;
        }

        /// <summary>
        /// The reverse of SetFrameRLS. Fixity comes from the start and end columns of
        /// s_ismFixityParams, and reaction values left unset on the member come back as 0 through
        /// GetValueOrDefault.
        /// </summary>
        public FrameRLS GetFrameRLS(IIsmCurveMember ismCurveMember, int elemId)
        {
            bool[] fixityI = new bool[6];
            bool[] fixityJ = new bool[6];
            GetIsmFixity(ismCurveMember, true, out fixityI);
            GetIsmFixity(ismCurveMember, false, out fixityJ);
            FrameRLS data = new FrameRLS();
            data.iElemK = elemId;
            data.SetIFixFlags(fixityI);
            data.SetJFixFlags(fixityJ);
            data.dFzi = ismCurveMember.ReactionForceAtStart.GetValueOrDefault();
            data.dFzj = ismCurveMember.ReactionForceAtEnd.GetValueOrDefault();
            data.dMyi = ismCurveMember.ReactionMomentAtStart.GetValueOrDefault();
            data.dMyj = ismCurveMember.ReactionMomentAtEnd.GetValueOrDefault();
            return data;
        }

        //================= Imported from the previous version =================
        public void GetIsmFixity(IIsmCurveMember ismCurveMember, bool isStart, out bool[] fixity)
        {
            // Each property value is unboxed straight to bool. A fixity property that is unset
            // throws NullReferenceException, and one holding another type throws
            // InvalidCastException.
            fixity = new bool[6];
            for (int i = 0; i < 6; ++i)
                fixity[i] = (bool)ismCurveMember.GetProperty(s_ismFixityParams[i, isStart ? 0 : 1]);
        }

        /// <summary>
        /// Reads fixity[0] to fixity[5], so the array must hold at least six values; extra entries
        /// are ignored.
        /// </summary>
        public void SetIsmFixity(ref IIsmCurveMember ismCurveMember, bool isStart, bool[] fixity)
        {
            for (int i = 0; i < 6; ++i)
                ismCurveMember.SetProperty(s_ismFixityParams[i, isStart ? 0 : 1], fixity[i]);
        }

        #region Grid - Ism IIsmGrid, IIsmCartesianGrid
        /// <summary>
        /// 기본적인 Grid Line 생성하는 구현
        /// </summary>
        public void CreateGrid2Ism(NorbeviaDataPool GridLinePool)
        {
            //Grid Line의 Default MaximumExtent 정의...
            double MaximumExtent = 50;
            // 50 × 1000 gives a maximum extent of 50000, so every grid line runs from 0 to 50000
            // along the other axis whatever the model's size.
            double scale = 1000;
            MaximumExtent *= scale;

            // Create a cartesian grid
            //
            IIsmCartesianGrid ismCartesianGrid = ismModel.AddCartesianGrid(null);

            // Set the R axis of the grid
            //
            IIsmPoint3D rAxis = ismApi.NewPoint3D(0, 1, 0);
            // The global X vector is passed to SetRAxisSAxis first and the global Y vector second.
            IIsmPoint3D sAxis = ismApi.NewPoint3D(1, 0, 0);
            ismCartesianGrid.SetRAxisSAxis(sAxis, rAxis);

            // Set the origin of the grid
            //
            double originR = 0;
            double originS = 0;

            // Create all of the grid lines in the R direction
            foreach (IJalnodexObject key in GridLinePool.Keys)
            {
                // Every pool key is cast to GridLine, so any other kind of object in the pool
                // throws InvalidCastException. Each xlist value becomes one R grid line named
                // "M-X" and each ylist value one S grid line named "M-Y", so names repeat and
                // duplicate coordinates are not removed.
                GridLine glline = (GridLine)key;
                foreach (var item in glline.xlist)
                {
                    double offset = (double)item;
                    IIsmCartesianGridLine line = ismCartesianGrid.AddRGridLine(null);
                    line.CopyAllShadowProperties();
                    line.Coordinate = offset;        // Offset from other grid line or origin (along R).
                    line.MinimumExtent = 0;          // Minimum extent from the origin (along S).
                    line.MaximumExtent = MaximumExtent;          // Maximum extent from the origin (along S).
                    line.StartBubble = true;         // Draw bubble at start of grid line
                    line.EndBubble = false;          // Don't draw bubble at end of the grid line
                    line.Name = "M-X";
                }
                // Create all of the grid lines in the S axis
                foreach (var item in glline.ylist)
                {
                    double offset = (double)item;
                    IIsmCartesianGridLine line = ismCartesianGrid.AddSGridLine(null);
                    line.CopyAllShadowProperties();
                    line.Coordinate = offset;        // Offset from other grid line or origin (along R).
                    line.MinimumExtent = 0;          // Minimum extent from the origin (along S).
                    line.MaximumExtent = MaximumExtent;          // Maximum extent from the origin (along S).
                    line.StartBubble = true;         // Draw bubble at start of grid line
                    line.EndBubble = false;          // Don't draw bubble at end of the grid line
                    line.Name = "M-Y";
                }
            }

            // The origin is set after the lines are added and stays at (0, 0, 0), so the line
            // coordinates are measured from the global origin.
            ismCartesianGrid.Origin = ismApi.NewPoint3D(originR, originS, 0);

        }

        #endregion

        #region Load - Ism IIsmLoad
        /// <summary>
        /// Finds the load case by loadCaseId and the curve member whose ID equals nNodeK. It then
        /// attaches a point force to that member and returns it, writing none of the force or
        /// moment arguments.
        /// </summary>
        public IIsmPointForceMemberLoad CreateConLoad(string loadCaseId, string nNodeK, double dFx, double dFy, double dFz, double dMx, double dMy, double dMz, string strGroup)
        {
            /* Build the ISM artifact */
            IIsmLoadCase ismLoggroup = ismModel.FindLoadCase(loadCaseId);
            IIsmSpanningMember member = ismModel.FindCurveMember(nNodeK);
            IIsmPointForceMemberLoad pointForce = ismLoggroup.AddPointForce(member, null);

            return pointForce;
        }

        /// <summary>
        /// Same pattern for a curve force: the load case by ID, the member by nElemId, and the new
        /// force returned without values.
        /// </summary>
        public IIsmCurveForceMemberLoad CreateBeamLoad(string loadCaseId, string nElemId, string strCmd, LoadType nType, string strDir, bool bProj, double dDist1,
            double dVal1, double dDist2, double dVal2, double dDist3, double dVal3, double dDist4, double dVal4, string strDesc, string strGroup)
        {
            IIsmLoadCase ismLoggroup = ismModel.FindLoadCase(loadCaseId);
            IIsmSpanningMember member = ismModel.FindCurveMember(nElemId);
            IIsmCurveForceMemberLoad curveForce = ismLoggroup.AddCurveForce(member, null);

            return curveForce;
        }
        #endregion

        #region Constraints - Ism IIsmPointSupport
        /// <summary>
        /// Builds a record only; nothing is added to the ISM model.
        /// </summary>
        public Constraint CreateConstraint(int nNodeK, string ConstFlag, string strGroup)
        {
            return new Constraint(nNodeK, ConstFlag, strGroup);
        }
        #endregion
        #region Floor Load - Ism IIsmSurfaceMemberLoad, IIsmFloorMemberLoad, 
        //면하중은 해당 면의 방향벡터 계산이 필요함
        public FloorLoad CreateFloorLoad(string strName, int iDist, double dAngle, int iSBeam, double dSbang, double dSbuw, string strDir, bool bProj, string strDesc, string strGroup, ref int[] lstKey)
        {
            // Builds a record only. The key array is handed to the FloorLoad constructor by ref.
            return new FloorLoad(strName, iDist, dAngle, iSBeam, dSbang, dSbuw, strDir, bProj, strDesc, strGroup, ref lstKey);
        }

        public FloorLoadType CreateFloorLoadType(
            string strName,
            string strDesc,
            string strCase1,
            double dLoad1,
            bool bSub1,
            string strCase2,
            double dLoad2,
            bool bSub2,
            string strCase3,
            double dLoad3,
            bool bSub3,
            string strCase4,
            double dLoad4,
            bool bSub4)
        {

            return new FloorLoadType(strName, strDesc, strCase1, dLoad1, bSub1, strCase2, dLoad2, bSub2, strCase3, dLoad3, bSub3, strCase4, dLoad4, bSub4);
        }
        #endregion

        #region Frame Releases and Local-system stiffness - IIsmCurveMember의 ReactionForceAt... & FreedomAt...
        public FrameRLS CreateFrameRLS(int iElemK, bool bValue, string strFlagi, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi,
            string strFlagj, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, string strGroup)
        {
            return new FrameRLS(iElemK, bValue, strFlagi, dFxi, dFyi, dFzi, dMxi, dMyi, dMzi, strFlagj, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);
        }
        #endregion

        #region Rigid Link - 신규함수 / Ism 의 IIsmPointSupport
        public Rigidlink CreateRigidlink(int nMainNodeK, int nSubNodeK)
        {
            return new Rigidlink(nMainNodeK, nSubNodeK);
        }
        #endregion
        #region Section
        /// <summary>
        /// Adds a parametric section named strName whose shape kind comes from GetIsmShape, so
        /// strShape "P" yields Pipe and an unlisted code yields RectangularBar.
        /// </summary>
        public IIsmSection CreateSection(SectionType type, string strFlag, string strOffset, bool bSD, string strShape, string strCode, string strName)
        {
            IsmParametricShapeKind shape = GetIsmShape(type, strShape);
            IIsmSection section = ismModel.AddParametricSection(strName, shape);
            
            return section;
        }
        #endregion
        #region Spring Load - ISM의 IIsmSurfaceMemberLoad, CurveForce
        public Spring CreateSpring(int nNodeK, double dSDx, double dSDy, double dSDz, double dSRx, double dSRy, double dSRz, string strGroup)
        {
            return new Spring(nNodeK, dSDx, dSDy, dSDz, dSRx, dSRy, dSRz, strGroup);
        }
        #endregion
        #endregion

        #region ISM -> Norbevia

        /// <summary>
        /// The node gets ID 0. The readers in this class match pool nodes to ISM points by
        /// coordinates, through IsSame or CompareTo, never by this ID.
        /// </summary>
        public Node CreateNode(IIsmNode data)
        {
            //인스턴스 유무만파악하면 되지, 중복 데이터 검사를 필요 없음.

            return new Node(0, data.Location.X, data.Location.Y, data.Location.Z);
        }

        /// <summary>
        /// Builds one node per point from GetPointFromCurveMember. A member written by
        /// CreateCurveMember from points A and B yields A, B and A again, and a circular arc yields
        /// 19 nodes; repeated points are kept.
        /// </summary>
        public IList<Node> CreateNode(IIsmCurveMember data)
        {
            IList<Node> ret = new List<Node>();

            var nodes = GetPointFromCurveMember(data);

            foreach(var p in nodes)
            {
                ret.Add(new Node(0, p.X, p.Y, p.Z));
            }

            return ret;
        }

        /// <summary>
        /// The points of every region's boundary are appended in turn, so a point shared by two
        /// regions appears twice.
        /// </summary>
        public IList<Node> CreateNode(IIsmSurfaceMember data)
        {
            //surfacemember의 끝에는 처음값이 하나 추가될 필요 없음.
            IList<Node> ret = new List<Node>();

            var regions = data.AllRegions;
            IList<IIsmPoint3D> nodes;
            foreach (var r in regions)
            {
                nodes=r.Boundary.ControlPoints();
                foreach (var p in nodes)
                {
                    ret.Add(new Node(0, p.X, p.Y, p.Z));
                }
            }
            return ret;
        }

        /// <summary>
        /// Turns a curve member into one element per segment. Each end is resolved by scanning
        /// NodePool with IsSame, the material through GetMaterialKey and the section through
        /// SectionMapData. For the points A, B, A written by CreateCurveMember, i = 0 makes the
        /// segment A to B and i = 1 meets the closing test, so one element results; a 19-point arc
        /// gives 18.
        /// </summary>
        public IList<Element> CreateElement(IIsmCurveMember data, NorbeviaDataPool NodePool, NorbeviaDataPool MaterialPool, NorbeviaDataPool SectionPool)
        {
            IList<Element> ret = new List<Element>();

            var nodes = GetPointFromCurveMember(data);
            // Each pair of consecutive points yields a segment. A member written by
            // CreateCurveMember is a closed polyline, whose last point repeats the first: that
            // closing segment is left out.
            for (int i = 0; i < nodes.Count - 1; i++)
            {
                if (i + 1 == nodes.Count - 1 && nodes[i + 1].X == nodes[0].X && nodes[i + 1].Y == nodes[0].Y && nodes[i + 1].Z == nodes[0].Z) { break; }
                Element elem = new Element();
                elem.elementType = ElementType.COLUMN;
                Node node1 = new Node(0, nodes[i].X, nodes[i].Y, nodes[i].Z);
                Node node2 = new Node(0, nodes[i + 1].X, nodes[i + 1].Y, nodes[i + 1].Z);
                // The whole pool is scanned without breaking, so when several nodes match
                // the last one's ID is used.
                foreach (Node node in ((SortedList<IJalnodexObject, int>)NodePool).Keys)
                {
                    if (node.IsSame(node1))
                    {
                        elem.nodeId1 = ((IJalnodexObject)node).ID;
                    }
                    if (node.IsSame(node2))
                    {
                        elem.nodeId2 = ((IJalnodexObject)node).ID;
                    }
                }
                elem.matlId = 1;
                elem.matlId = GetMaterialKey(data.Material, MaterialPool);
                
                // The null test comes first because Dictionary.TryGetValue throws
                // ArgumentNullException on a null key. For a section missing from the map,
                // TryGetValue writes 0 and that is replaced by 10000, so both cases end at 10000.
                if (data.Section == null || !SectionMapData.TryGetValue(data.Section, out elem.proId)) elem.proId = 10000;

                // An end still at 0 found no pool node, so the element is dropped. This relies on
                // no pool node having the ID 0.
                if (elem.nodeId1 != 0 && elem.nodeId2 != 0)
                {
                    ret.Add(elem);
                }
            }
            return ret;
        }

        /// <summary>
        /// Builds one plate element per boundary region that has 4 or 5 control points; other
        /// regions are skipped. The thickness is the average of the member's thickness list: [200,
        /// 200, 300, 300] gives 50 + 50 + 75 + 75 = 250. For the element to get its type and proId,
        /// that average must equal a pool thickness's dThickIn exactly. Thickness ID 1 marks a wall
        /// and 2 a slab.
        /// </summary>
        public IList<Element> CreateElement(IIsmSurfaceMember data, NorbeviaDataPool NodePool, NorbeviaDataPool ThicknessPool, NorbeviaDataPool MaterialPool)
        {
            IList<double> thicknessList = data.Thickness;
            double totalThickness = 0;
            foreach (double thick in thicknessList)
            {
                totalThickness += thick / thicknessList.Count;
            }
            var ret = new List<Element>();
            var regions = data.AllRegions;
            IList<IIsmPoint3D> nodes;
            foreach (IIsmSurfaceMemberRegion r in regions)
            {
                Element elem = new Element();
                //ISM Surface Member는 IsmSurfaceMemberUse.In-PlaneStructure(Wall), IsmSurfaceMemberUse.OutOfPlaneStructure(Slab)
                //1:IsmSurfaceMemberUse.In-PlaneStructure(Wall), 2:IsmSurfaceMemberUse.OutOfPlaneStructure(Slab)
                elem.matlId = GetMaterialKey(data.Material, MaterialPool);
                
                //20140224 Wall 이랑 Slab의 element type을 구별함
                foreach (Thickness tk in ((SortedList<IJalnodexObject, int>)ThicknessPool).Keys)
                {
                    // The comparison is exact, with no tolerance. The scan does not stop at a
                    // match, so when several pool thicknesses share the value the last one's ID is
                    // kept. With no match, the element keeps its default type and a proId of 0.
                    if (tk.dThickIn.Equals(totalThickness))
                    {
                        //wall
                        if (1 == ((IJalnodexObject)tk).ID)
                        {
                            elem.elementType = ElementType.WALL;
                            elem.iSub = 2;
                            elem.iWallMembID = 1;
                        }
                            //slab
                        else if (2 == ((IJalnodexObject)tk).ID)
                        {
                            elem.elementType = ElementType.PLANE;
                            elem.iSub = 1;
                        }
                        elem.proId = ((IJalnodexObject)tk).ID;
                    }
                }

                nodes = r.Boundary.ControlPoints();
                int elemCnt = 0;
                // A closed four-corner boundary has 5 control points, the last repeating the
                // first. With 4 or 5 points, indices 0 to 3 fill nodeId1 to nodeId4; a fifth point
                // is matched and counted but fills no slot.
                if (nodes.Count != 4 && nodes.Count != 5)
                {
                    continue;
                }
                // i is always below nodes.Count, so i % nodes.Count equals i and each point's
                // position picks its slot. Every point must find a pool node for the count check
                // after the loop to pass.
                for (int i = 0; i < nodes.Count; i++)
                {
                    Node node = new Node(0, nodes[i].X, nodes[i].Y, nodes[i].Z);
                    foreach (Node xxxx in ((SortedList<IJalnodexObject, int>)NodePool).Keys)
                    {
                        if (xxxx.IsSame(node))
                        {
                            if (i % nodes.Count == 0)
                                elem.nodeId1 = ((IJalnodexObject)xxxx).ID;
                            if (i % nodes.Count == 1)
                                elem.nodeId2 = ((IJalnodexObject)xxxx).ID;
                            if (i % nodes.Count == 2)
                                elem.nodeId3 = ((IJalnodexObject)xxxx).ID;
                            if (i % nodes.Count == 3)
                                elem.nodeId4 = ((IJalnodexObject)xxxx).ID;
                            elemCnt++;
                            break;
                        }
                    }
                }
                //Element Node의 모든 정보가 채워져 있는지 확인
                if (elemCnt == (nodes.Count))
                    ret.Add(elem);
            }
            return ret;
        }

        /// <summary>
        /// Polyline and transition curves return their control points as they are. Any other curve
        /// is read as an IIsmCircularArc3D and sampled, so a curve of another kind makes arc null
        /// and throws NullReferenceException at arc.Length.
        /// </summary>
        private IList<IIsmPoint3D> GetPointFromCurveMember(IIsmCurveMember data)
        {
            if (data.Location.CurveType.Equals(IsmCurve3DType.TRANSITION) || data.Location.CurveType.Equals(IsmCurve3DType.POLYLINE))
            {
                return data.Location.ControlPoints();
            }
            else
            {
                //circuler인 curve는 18개로 분할하여 point정보를 취득
                List<IIsmPoint3D> nodes = new List<IIsmPoint3D>();
                IIsmCircularArc3D arc = data.Location as IIsmCircularArc3D;
                // The test !(i > 18) runs i from 0 to 18, so 19 points are taken at equal lengths
                // with both ends included. An arc 36 long gives points at 0, 2, 4 and so on up to
                // 36.
                for (int i = 0; !(i > 18); ++i)
                {
                    double t = arc.Length / 18.0 * i;
                    nodes.Add(arc.PointAlongLength(t));
                }
                return nodes;
            }
        }

        public Story CreateStory(IIsmStory data) //Base 존재하지 않아도 됨!
        {
            // A story with no reference elevation is read at 0, as GetJalnodexStorys reads it.
            return new Story(data.Name, data.ReferenceElevation.GetValueOrDefault(), false);
        }

        //2014 open api
        public Thickness CreateThickness(IIsmSurfaceMember data) //DIRC 정보가 없지만 ISM에서 사용하지 않으므로 괜찮다.
        {
            // The thickness is averaged the same way CreateElement averages it, so the two agree
            // on the value that CreateElement matches against dThickIn. An empty thickness list
            // gives 0.
            IList<double> thicknessList = data.Thickness;
            double totalThickness = 0;

            foreach (double thick in thicknessList)
            {
                totalThickness += thick / thicknessList.Count;
            }

            // The member's use gives the wall (1) or slab (2) thickness ID that CreateElement tests.
            int thicknessId = data.Use == IsmSurfaceMemberUse.Wall ? 1 : 2;

            Thickness ret = new Thickness(thicknessId, "VALUE", true, totalThickness, totalThickness);
            if (data.PlacementSurface != IsmPlacementSurface.Center )
            {
                ret.bOFFSET = true;
                ret.OffsetType = 1;
                // The offset comes from Offset[0]. It keeps its sign on a Bottom surface and is
                // negated on Top or any other non-Center surface, so a stored 40 reads back as -40
                // on Top. An Offset list that is empty but not null throws
                // ArgumentOutOfRangeException here.
                if (data.Offset != null)
                {
                    ret.OffsetValue = data.Offset[0];
                    if (data.PlacementSurface != IsmPlacementSurface.Bottom)
                        ret.OffsetValue = -1.0 * ret.OffsetValue;
                }
            }
            return ret;
        }

        public STLDCase CreateSTLDCase(IIsmLoadCase data)
        {
            LoadCaseType lcType;
            // A load case with no analysis kind counts as static. Static cases become type D,
            // every other kind becomes USER, and the description is empty.
            IsmAnalysisKind ismAnalKind = (data.AnalysisKind == null) ? IsmAnalysisKind.Static : (IsmAnalysisKind)data.AnalysisKind;
            if (ismAnalKind.Equals(IsmAnalysisKind.Static))
                lcType = LoadCaseType.D;
            else
                lcType = LoadCaseType.USER;
            return new STLDCase(data.Name, lcType, "");
        }

        /// <summary>
        /// Collects the point-force loads that have a location and skips every other load kind.
        /// Each pool node that IsSame matches with the location yields its own ConLoad carrying the
        /// load's force and moment, so two matching pool nodes give two records.
        /// </summary>
        public IList<ConLoad> CreateNodeLoad(IIsmLoadCase data, NorbeviaDataPool NodePool)
        {
            IList<ConLoad> ret = new List<ConLoad>();
            foreach (IIsmLoad load in data.Loads)
            {
                IIsmPointForceMemberLoad nodeForce = load as IIsmPointForceMemberLoad;
                if (nodeForce == null)
                    continue;

                if (nodeForce.Location == null)
                {
                    continue;
                }
                
                //IJalnodexObject에 대한 Compare 처리가 필요한데 그 값이 일치하면 ConLoad의 K값을 설정하여준다.
                Node node = new Node(0, nodeForce.Location.X, nodeForce.Location.Y, nodeForce.Location.Z);
                foreach (Node key in ((SortedList<IJalnodexObject, int>)NodePool).Keys)
                {
                    if (key.IsSame(node))
                    {
                        ConLoad con = new ConLoad(((IJalnodexObject)key).ID, nodeForce.Force.X, nodeForce.Force.Y, nodeForce.Force.Z, nodeForce.Moment.X, nodeForce.Moment.Y, nodeForce.Moment.Z, "0");
                        ret.Add(con);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Converts curve-force loads into beam loads for curve members, and into edge pressures
        /// returned through Preslist for surface members. Elements are rebuilt from each member's
        /// geometry with CreateElement and then looked up in ElemPool, so the element pool must
        /// hold elements built the same way. Each non-zero axis becomes its own record, forces as
        /// BEAM and moments as BEAM_T, with the end values at distances 0 and 1.
        /// </summary>
        public IList<BeamLoad> CreateLineLoad(IIsmLoadCase data,
            NorbeviaDataPool NodePool, NorbeviaDataPool ElemPool, NorbeviaDataPool MaterialPool, NorbeviaDataPool SectionPool, NorbeviaDataPool ThicknessPool,
            out List<Pressure> Preslist)
        {
            IList<BeamLoad> ret = new List<BeamLoad>();
            Preslist = new List<Pressure>();
            foreach (IIsmLoad load in data.Loads)
            {
                IIsmCurveForceMemberLoad beam = load as IIsmCurveForceMemberLoad;
                if (beam == null)
                    continue;

                IIsmSpanningMember member = beam.Member;
                if (!(member is IIsmCurveMember) && !(member is IIsmSurfaceMember))
                    continue;

                //<201407 RVT 보 하중이 할당되어있고 외부보가 사용된 벽체에 벽체하중을 재하 불가 문제 해결>
                //surface 하중을 ctype으로 확인하여 curve/surfacemember 판별문제 해결
                if (member is IIsmCurveMember)
                {
                    var curvemember = member as IIsmCurveMember;
                    IList<Element> nodes = CreateElement(curvemember, NodePool, MaterialPool, SectionPool);

                    foreach (Element element in nodes)
                    {
                        Element elem = element as Element;
                        int nflag = 0;
                        // A rebuilt element that matches no pool element is skipped. For a match,
                        // the scan that follows finds the pool entry with CompareTo == 0 to take
                        // its ID.
                        if (!((SortedList<IJalnodexObject, int>)ElemPool).ContainsKey((IJalnodexObject)elem))
                        {
                            continue;
                        }

                        foreach (IJalnodexObject key in ((SortedList<IJalnodexObject, int>)ElemPool).Keys)
                        {
                            Element member2 = (Element)key;
                            if (((IJalnodexObject)member2).CompareTo(elem) == 0)
                            {
                                nflag = ((IJalnodexObject)member2).ID;
                                break;
                            }
                        }
                        if (beam.Force0 != null && beam.Force1 != null)
                        {
                            // For example, Force0 (0, 0, -5) and Force1 (0, 0, -10) yield one GZ
                            // record with -5 at distance 0 and -10 at distance 1, and no GX or GY
                            // record.
                            if (Math.Abs(beam.Force0.X) > EPSILON || Math.Abs(beam.Force1.X) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM, "GX", false, 0, beam.Force0.X, 1, beam.Force1.X, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                            if (Math.Abs(beam.Force0.Y) > EPSILON || Math.Abs(beam.Force1.Y) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM, "GY", false, 0, beam.Force0.Y, 1, beam.Force1.Y, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                            if (Math.Abs(beam.Force0.Z) > EPSILON || Math.Abs(beam.Force1.Z) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM, "GZ", false, 0, beam.Force0.Z, 1, beam.Force1.Z, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                        }
                        if (beam.Moment0 != null && beam.Moment1 != null)
                        {
                            if (Math.Abs(beam.Moment0.X) > EPSILON || Math.Abs(beam.Moment1.X) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM_T, "GX", false, 0, beam.Moment0.X, 1, beam.Moment1.X, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                            if (Math.Abs(beam.Moment0.Y) > EPSILON || Math.Abs(beam.Moment1.Y) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM_T, "GY", false, 0, beam.Moment0.Y, 1, beam.Moment1.Y, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                            if (Math.Abs(beam.Moment0.Z) > EPSILON || Math.Abs(beam.Moment1.Z) > EPSILON)
                            {
                                BeamLoad bl = new BeamLoad(nflag, "BEAM", LoadType.BEAM_T, "GZ", false, 0, beam.Moment0.Z, 1, beam.Moment1.Z, 0, 0, 0, 0, "", "");
                                ret.Add(bl);
                            }
                        }
                    }
                }

                // Surface members get edge pressures: the edge of each rebuilt plate element that
                // holds the load's two points becomes nEdge.
                if (member is IIsmSurfaceMember)
                {
                    var surfacemember = member as IIsmSurfaceMember;
                    IList<Element> nodes = CreateElement(surfacemember, NodePool, ThicknessPool, MaterialPool);
                    foreach (Element element in nodes)
                    {
                        Element elem = element as Element;
                        int nflag = 0;
                        int nEdge = 1;

                        // The load's location must have exactly three control points, which is
                        // what a closed polyline through two points has and what CreateCurveForce
                        // writes. Any other count ends the element loop for this load without
                        // producing a pressure.
                        var load_ControlPoint = beam.Location.ControlPoints();

                        //벽체 면하중 certain Edge에 재하예정
                        if (load_ControlPoint.Count != 3)
                        {
                            break;
                        }
                        IIsmPoint3D startPoint = load_ControlPoint[0];
                        IIsmPoint3D endPoint = load_ControlPoint[1];

                        // Elements built from geometry that match no existing element are skipped;
                        // ContainsKey relies on the pool's IJalnodexObject comparison.
                        if (!((SortedList<IJalnodexObject, int>)ElemPool).ContainsKey((IJalnodexObject)elem))
                        {
                            continue;
                        }

                        foreach (IJalnodexObject key in ((SortedList<IJalnodexObject, int>)ElemPool).Keys)
                        {
                            Element member2 = (Element)key;
                            if (((IJalnodexObject)member2).CompareTo(elem) == 0)
                            {
                                nflag = ((IJalnodexObject)member2).ID;
                                // FindWallEdgebyNode returns the edge, 1 to 4, that holds both
                                // load points, or -1 when none does, and that value is stored as
                                // is.
                                nEdge = FindWallEdgebyNode(member2, NodePool, startPoint, endPoint);
                                break;
                            }
                        }
                        {
                            // A copy is added for each non-zero axis, so every entry keeps its
                            // own direction and values.
                            Pressure bl = new Pressure();
                            // EDGE together with nEdge tells which side of the plate carries the
                            // load. CreateFloorLoad uses FACE for a load over the whole plate.
                            bl.strCmd = "PRES";
                            bl.nElemK = nflag;
                            bl.strEtyp = "PLATE";
                            bl.strLType = "EDGE";
                            bl.nEdge = nEdge;

                            if (beam.Force0 != null && beam.Force1 != null)
                            {
                                if (Math.Abs(beam.Force0.X) > EPSILON || Math.Abs(beam.Force1.X) > EPSILON)
                                {
                                    bl.strDir = "GX";
                                    bl.dP1 = beam.Force0.X;
                                    bl.dP2 = beam.Force1.X;
                                    Preslist.Add(new Pressure(bl));
                                }
                                if (Math.Abs(beam.Force0.Y) > EPSILON || Math.Abs(beam.Force1.Y) > EPSILON)
                                {
                                    bl.strDir = "GY";
                                    bl.dP1 = beam.Force0.Y;
                                    bl.dP2 = beam.Force1.Y;
                                    Preslist.Add(new Pressure(bl));
                                }
                                if (Math.Abs(beam.Force0.Z) > EPSILON || Math.Abs(beam.Force1.Z) > EPSILON)
                                {
                                    bl.strDir = "GZ";
                                    bl.dP1 = beam.Force0.Z;
                                    bl.dP2 = beam.Force1.Z;
                                    Preslist.Add(new Pressure(bl));
                                }
                            }
                        }
                    }
                }
            }
            return ret;
        }
        /// <summary>
        /// Finds which edge of a four-node wall or plate holds both ends of a line load. Edge 1
        /// runs from node1 to node2, 2 from node2 to node3, 3 from node3 to node4 and 4 from node1
        /// to node4, the same numbering CreateCurveForce uses. The edges are tried in the order 3,
        /// 1, 2, 4 and the first one holding both points wins. Other element types, a missing
        /// corner node or no matching edge give -1.
        /// </summary>
        private int FindWallEdgebyNode(Element Elem, NorbeviaDataPool NodePool, IIsmPoint3D startPoint, IIsmPoint3D endPoint)
        {

            int ret = 0;
            if (Elem.elementType == ElementType.WALL || Elem.elementType == ElementType.PLANE)
            {
                Node node1 = null, node2 = null, node3 = null, node4 = null;
                // Matches on the pool's stored value, not the IJalnodexObject ID used elsewhere, so
                // node IDs must equal the pool values for this lookup to work.
                foreach (Node item in NodePool.Keys)
                {
                    if (NodePool[item] == Elem.nodeId1) node1 = item;
                    if (NodePool[item] == Elem.nodeId2) node2 = item;
                    if (NodePool[item] == Elem.nodeId3) node3 = item;
                    if (NodePool[item] == Elem.nodeId4) node4 = item;

                }
                // All four corner nodes are needed, so an element with an unresolved nodeId gives
                // -1.
                if (node1 == null || node2 == null || node3 == null || node4 == null) return -1;

                //하중의 두 점이 모두 놓인 edge를 찾는다.
                int index = 0;
                double iWH = 0d;
                // index counts how many of the two load points PointOnLine3D places on the line
                // through node3 and node4. Only both together select edge 3; the same counting
                // repeats for each following edge.
                if (BELSAZO.Common.MathTool.PointOnLine3D(startPoint.X, startPoint.Y, startPoint.Z, node3.X, node3.Y, node3.Z, node4.X, node4.Y, node4.Z, out iWH))
                {
                    index++;
                }
                if (BELSAZO.Common.MathTool.PointOnLine3D(endPoint.X, endPoint.Y, endPoint.Z, node3.X, node3.Y, node3.Z, node4.X, node4.Y, node4.Z, out iWH))
                {
                    index++;
                }
                if (index == 2)
                {
                    ret = 3;
                    return ret;
                }

                index = 0; iWH = 0d;
                if (BELSAZO.Common.MathTool.PointOnLine3D(startPoint.X, startPoint.Y, startPoint.Z, node1.X, node1.Y, node1.Z, node2.X, node2.Y, node2.Z, out iWH))
                {
                    index++;
                }
                if (BELSAZO.Common.MathTool.PointOnLine3D(endPoint.X, endPoint.Y, endPoint.Z, node1.X, node1.Y, node1.Z, node2.X, node2.Y, node2.Z, out iWH))
                {
                    index++;
                }
                if (index == 2)
                {
                    ret = 1;
                    return ret;
                }

                index = 0; iWH = 0d;
                if (BELSAZO.Common.MathTool.PointOnLine3D(startPoint.X, startPoint.Y, startPoint.Z, node2.X, node2.Y, node2.Z, node3.X, node3.Y, node3.Z, out iWH))
                {
                    index++;
                }
                if (BELSAZO.Common.MathTool.PointOnLine3D(endPoint.X, endPoint.Y, endPoint.Z, node2.X, node2.Y, node2.Z, node3.X, node3.Y, node3.Z, out iWH))
                {
                    index++;
                }
                if (index == 2)
                {
                    ret = 2;
                    return ret;
                }

                index = 0; iWH = 0d;
                if (BELSAZO.Common.MathTool.PointOnLine3D(startPoint.X, startPoint.Y, startPoint.Z, node1.X, node1.Y, node1.Z, node4.X, node4.Y, node4.Z, out iWH))
                {
                    index++;
                }
                if (BELSAZO.Common.MathTool.PointOnLine3D(endPoint.X, endPoint.Y, endPoint.Z, node1.X, node1.Y, node1.Z, node4.X, node4.Y, node4.Z, out iWH))
                {
                    index++;
                }
                if (index == 2)
                {
                    ret = 4;
                    return ret;
                }

            }
            return -1;
        }
        //Material
        //matType
        public Material CreateConMaterial(IIsmConcrete data)
        {
            // The material record comes from the mapping service, looked up by the ISM object's
            // name. CreateSTLMaterial does the same for steel, so the two differ only in their
            // input type.
            Material ret = norbevia.convert.MapMaterialService.INST.FindDataByMapName(((IIsmObject)data).Name);
            return ret;
        }
        public Material CreateSTLMaterial(IIsmSteel data)
        {
            Material ret = norbevia.convert.MapMaterialService.INST.FindDataByMapName(((IIsmObject)data).Name);
            return ret;
        }

        /// <summary>
        /// Returns the pool ID of the material whose name equals the mapped record's name. When no
        /// name matches, it returns 10000, the same fallback CreateElement uses for sections.
        /// </summary>
        private int GetMaterialKey(IIsmObject obj, NorbeviaDataPool MaterialPool)
        {
            IIsmConcrete concrete = obj as IIsmConcrete;
            IIsmSteel steel = obj as IIsmSteel;
            // Pool materials are matched by the name of the DB's material (its copy has no ID, so
            // CompareTo never matches); when the object is neither concrete nor steel, this empty
            // material's name is used.
            Material mat = new Material();
            if (concrete != null)
            {
                mat = CreateConMaterial(concrete);
            }
            if (steel != null)
            {
                mat = CreateSTLMaterial(steel);
            }
            foreach (Material key in ((SortedList<IJalnodexObject, int>)MaterialPool).Keys)
            {
                if (key.strName == mat.strName)
                {
                    return ((IJalnodexObject)key).ID;
                }
            }
            return 10000;
        }
        #region Constraint

        /// <summary>
        /// Returns a spring for the first pool node at the support's location, or null when none
        /// matches. The six stiffnesses are cast from nullable values, so one left unset throws
        /// InvalidOperationException.
        /// </summary>
        public Spring CreateSpring(IIsmPointSupport support, NorbeviaDataPool NodePool)
        {
            Node node = new Node(0, support.Location.X, support.Location.Y, support.Location.Z);
            foreach(Node k in NodePool.Keys)
            {
                if (k.IsSame(node))
                {
                    return new Spring(((IJalnodexObject)k).ID, (double)support.RAxisTranslationStiffness, (double)support.SAxisTranslationStiffness, (double)support.TAxisTranslationStiffness,
                        (double)support.RAxisRotationStiffness, (double)support.SAxisRotationStiffness, (double)support.TAxisRotationStiffness, "");
                }
            }
            return null;
        }

        /// <summary>
        /// Uses the same lookup as CreateSpring. Each fixed flag becomes 1 and each free one 0,
        /// read through Value, so a flag left unset throws InvalidOperationException.
        /// </summary>
        public Constraint CreateConstraint(IIsmPointSupport support, NorbeviaDataPool NodePool)
        {
            Node node = new Node(0, support.Location.X, support.Location.Y, support.Location.Z);
            foreach (Node k in NodePool.Keys)
            {
                if (k.IsSame(node))
                {
                    return new Constraint(((IJalnodexObject)k).ID, (support.RAxisTranslationFixed.Value) ? 1 : 0, (support.SAxisTranslationFixed.Value) ? 1 : 0, (support.TAxisTranslationFixed.Value) ? 1 : 0,
                        (support.RAxisRotationFixed.Value) ? 1 : 0, (support.SAxisRotationFixed.Value) ? 1 : 0, (support.TAxisRotationFixed.Value) ? 1 : 0, "");
                }
            }
            return null;
        }
        #region Rigid Link - 신규 함수 / ISM 의 PointSupport??
        //FindRigidlinkPoints - JALNODEX 에서 Visitor 사용 - 참조만 할 필요있음!
        public Rigidlink CreateRigidlink(string MainId, IList<IIsmNode> dataList) 
        {
            // Collects the sub nodes of one main node. Only nodes named "RigidlinkSub" whose
            // MainId custom property equals MainId are taken, which is the property
            // CreateRigidlinkPoints stores when no DOF string is given. Each match adds its ID
            // parsed as an integer, so a non-numeric ID throws FormatException. The main node
            // stays 0 from the constructor, and the DOF string is "111111" for every result.
            int nSubNodeK= 0;
            Rigidlink rigidlinks = new Rigidlink(0, 0);
            string propertyValue;
            foreach (IIsmNode data in dataList)
            {
                if (!((IIsmObject)data).Name.Equals("RigidlinkSub"))
                {
                    continue;
                }

                propertyValue = (string)((IIsmAddinPropertyHolder)data).GetCustomProperty("MainId");
                if (propertyValue == null) continue;
                if (propertyValue.Equals(MainId))
                {
                    nSubNodeK = int.Parse(((IIsmObject)data).Id);
                    rigidlinks.lstSubNodeK.Add(nSubNodeK);
                }
            }
            rigidlinks.strDof = "111111";
            return rigidlinks;
        }
        #endregion
        #endregion

        #region Slab/Wall load
        // 슬래브 하중을 해석 적용 할 수 없어 압력으로 전환
        public List<Pressure> CreateFloorLoad(IIsmLoadCase data,
            NorbeviaDataPool ElemPool, NorbeviaDataPool NodePool, NorbeviaDataPool ThicknessPool, NorbeviaDataPool MaterialPool,
            out List<FloorLoad> LoadList, out List<FloorLoadType> LoadtypeList)
        {
            // Converts surface-force loads on surface members into floor loads and floor load
            // types, plus face pressures per plate element for loads named "PRES". LoadField takes
            // a node ID for every control point except the last, the repeated closing point, so a
            // closed rectangle with 5 points gives 4 IDs. Matching here uses exact coordinate
            // equality through CompareTo rather than IsSame. An unmatched point keeps the ID 0,
            // and when several pool nodes match, the last one wins.
            List<Pressure> ret = new List<Pressure>();
            LoadList = new List<FloorLoad>();
            LoadtypeList = new List<FloorLoadType>();
            foreach (IIsmLoad load in data.Loads)
            {
                IIsmSurfaceForceMemberLoad surfaceForce = load as IIsmSurfaceForceMemberLoad;
                if (surfaceForce == null)
                    continue;

                if (surfaceForce.Location == null)
                {
                    continue;
                }

                IIsmSpanningMember member = surfaceForce.Member;
                if (!(member is IIsmSurfaceMember))
                    continue;
                var surfacemember = member as IIsmSurfaceMember;
                //surfacemember의 점을 이용하여 Node ID를 구한다.
                var nodes = surfaceForce.Location.ControlPoints();
                int[] LoadField = new int[nodes.Count - 1];
                for (int i = 0; i < nodes.Count - 1; ++i)
                {
                    IIsmPoint3D node = nodes[i];

                    foreach (Node xxxx in ((SortedList<IJalnodexObject, int>)NodePool).Keys)
                    {
                        if (xxxx.X.CompareTo(node.X) == 0 && xxxx.Y.CompareTo(node.Y) == 0 && xxxx.Z.CompareTo(node.Z) == 0)
                        {
                            LoadField[i] = ((IJalnodexObject)xxxx).ID;
                        }
                    }
                }
                // Only loads named "PRES" also produce face pressures. Their elements come from
                // rebuilding the surface with CreateElement and keeping those found in ElemPool,
                // whose IDs go into nElemK.
                if (((IIsmObject)surfaceForce).Name == "PRES")
                {
                    IList<Element> nodes2 = CreateElement(surfacemember, NodePool, ThicknessPool, MaterialPool);
                    foreach (Element element in nodes2)
                    {
                        Element elem = element as Element;
                        int nflag = 0;
                        if (!((SortedList<IJalnodexObject, int>)ElemPool).ContainsKey((IJalnodexObject)elem))
                        {
                            continue;
                        }
                        foreach (Element member2 in ((SortedList<IJalnodexObject, int>)ElemPool).Keys)
                        {
                            if (((IJalnodexObject)member2).CompareTo(elem) == 0)
                            {
                                nflag = ((IJalnodexObject)member2).ID;
                                break;
                            }
                        }
                        Pressure bl = new Pressure();
                        bl.strCmd = "PRES";
                        bl.nElemK = nflag;
                        bl.strEtyp = "PLATE";
                        bl.strLType = "FACE";

                        // All four corner pressures take the same Force0 component, so the face
                        // load is uniform; Force1 and Force2 are not read.
                        if (Math.Abs(surfaceForce.Force0.X) > EPSILON)
                        {
                            bl.strDir = "GX";
                            bl.dP1 = surfaceForce.Force0.X;
                            bl.dP2 = surfaceForce.Force0.X;
                            bl.dP3 = surfaceForce.Force0.X;
                            bl.dP4 = surfaceForce.Force0.X;
                        }
                        if (Math.Abs(surfaceForce.Force0.Y) > EPSILON)
                        {
                            bl.strDir = "GY";
                            bl.dP1 = surfaceForce.Force0.Y;
                            bl.dP2 = surfaceForce.Force0.Y;
                            bl.dP3 = surfaceForce.Force0.Y;
                            bl.dP4 = surfaceForce.Force0.Y;
                        }
                        if (Math.Abs(surfaceForce.Force0.Z) > EPSILON)
                        {
                            bl.strDir = "GZ";
                            bl.dP1 = surfaceForce.Force0.Z;
                            bl.dP2 = surfaceForce.Force0.Z;
                            bl.dP3 = surfaceForce.Force0.Z;
                            bl.dP4 = surfaceForce.Force0.Z;
                        }
                        ret.Add(bl);
                    }
                }

                // For each non-zero axis of Force0, a floor load named "FT-", the load's short ID
                // and the axis letter is added. A floor load type of the same name is added with
                // it, carrying the load case name and the component. A load with Force0 (0, 0, -3)
                // and short ID 7 gives "FT-7-Z" with -3. Every floor load from one surface load
                // shares the same LoadField array.
                string name = string.Empty;
                if (Math.Abs(surfaceForce.Force0.X) > EPSILON)
                {
                    name = string.Format("FT-{0}-X", ((IIsmObject)surfaceForce).ShortId.ToString());
                    FloorLoad ml = new FloorLoad(name, 4, 0, 0, 0, 0, "GX", false, "", "", ref LoadField);
                    FloorLoadType mltype = new FloorLoadType(name, "", data.Name, surfaceForce.Force0.X, false, "", 0, false, "", 0, false, "", 0, false);
                    LoadList.Add(ml);
                    LoadtypeList.Add(mltype);
                }
                if (Math.Abs(surfaceForce.Force0.Y) > EPSILON)
                {
                    name = string.Format("FT-{0}-Y", ((IIsmObject)surfaceForce).ShortId.ToString());
                    FloorLoad ml = new FloorLoad(name, 4, 0, 0, 0, 0, "GY", false, "", "", ref LoadField);
                    FloorLoadType mltype = new FloorLoadType(name, "", data.Name, surfaceForce.Force0.Y, false, "", 0, false, "", 0, false, "", 0, false);
                    LoadList.Add(ml);
                    LoadtypeList.Add(mltype);
                }
                if (Math.Abs(surfaceForce.Force0.Z) > EPSILON)
                {
                    name = string.Format("FT-{0}-Z", ((IIsmObject)surfaceForce).ShortId.ToString());
                    FloorLoad ml = new FloorLoad(name, 4, 0, 0, 0, 0, "GZ", false, "", "", ref LoadField);
                    FloorLoadType mltype = new FloorLoadType(name, "", data.Name, surfaceForce.Force0.Z, false, "", 0, false, "", 0, false, "", 0, false);
                    LoadList.Add(ml);
                    LoadtypeList.Add(mltype);
                }
            }
            return ret;
        }

        #endregion

        /// <summary>
        /// Adds a line load along one edge of a four-corner surface. nodeLst must hold at least
        /// five points, because index 4 is overwritten with the first point to close the loop, and
        /// this changes the caller's array too. Edge n runs from point n-1 to point n, so edge 4
        /// runs from the fourth point back to the first, matching FindWallEdgebyNode's numbering. A
        /// non-positive nEdge, such as -1 from that method, returns at once with nothing added.
        /// </summary>
        public int CreateCurveForce(IIsmLoadCase ismObject, string name, IIsmPoint3D[] nodeLst, double load1, double load2, string strDir, int nEdge)
        {
            if (nEdge <= 0) return nEdge;
            nodeLst[4] = nodeLst[0];
            IIsmPoint3D[] node2 = new IIsmPoint3D[2];
            node2[0] = nodeLst[nEdge - 1];
            node2[1] = nodeLst[nEdge];

            // The surface is looked up with all five points, the last repeating the first. When
            // none matches, a new surface member with no boundary is added to carry the load.
            IIsmSurfaceMember ismSurfM = FindSurfaceMemberByPoint(nodeLst);
            if (ismSurfM == null)
            {
                ismSurfM = ismModel.AddSurfaceMember(null);//time 상수로 인하여 dump파일이 매우 커지고 불필요한 메모리 사용
            }
            var memberLoad = ismObject.AddCurveForce(ismSurfM, null);
            // A closed polyline through two points has three control points, the count
            // CreateLineLoad requires before turning this load back into an edge pressure.
            memberLoad.Location = ismApi.NewClosedPolyline3D(node2);
            memberLoad.Name = name;
            if (strDir.Equals("GX"))
            {
                memberLoad.Force0 = ismApi.NewPoint3D(load1, 0, 0);
                memberLoad.Force1 = ismApi.NewPoint3D(load2, 0, 0);
            }
            else if (strDir.Equals("GY"))
            {
                memberLoad.Force0 = ismApi.NewPoint3D(0, load1, 0);
                memberLoad.Force1 = ismApi.NewPoint3D(0, load2, 0);
            }
            else if (strDir.Equals("GZ"))
            {
                memberLoad.Force0 = ismApi.NewPoint3D(0, 0, load1);
                memberLoad.Force1 = ismApi.NewPoint3D(0, 0, load2);
            }
            return 1;//아무역할 없음.
        }

        /// <summary>
        /// Adds a uniform surface force: the same vector goes to all three force corners, and the
        /// first three points of nodeLst become the reference points, so nodeLst needs at least
        /// three points. When no existing surface member holds every point, a new one with that
        /// boundary is added. A direction other than GX, GY or GZ leaves the forces unset.
        /// </summary>
        public IIsmSurfaceForceMemberLoad CreateSurfaceLoad(IIsmLoadCase ismObject, string strName, string strDir, IIsmPoint3D[] nodeLst, double Load1)
        {
            IIsmSurfaceForceMemberLoad mSLoad = null;

            IIsmSurfaceMember ismSurfM = FindSurfaceMemberByPoint(nodeLst);
            if (ismSurfM == null)
            {
                ismSurfM = ismModel.AddSurfaceMember(null);//time 상수로 인하여 dump파일이 매우 커지고 불필요한 메모리 사용
                ismSurfM.Boundary = ismApi.NewClosedPolyline3D(nodeLst);
            }
            mSLoad = ismObject.AddSurfaceForce(ismSurfM, null);
            mSLoad.Location = ismSurfM.Boundary;
            mSLoad.Name = strName;
            if (strDir.Equals("GX"))
            {
                mSLoad.Force0 = ismApi.NewPoint3D(Load1, 0, 0);
                mSLoad.Force1 = ismApi.NewPoint3D(Load1, 0, 0);
                mSLoad.Force2 = ismApi.NewPoint3D(Load1, 0, 0);
            }
            else if (strDir.Equals("GY"))
            {
                mSLoad.Force0 = ismApi.NewPoint3D(0, Load1, 0);
                mSLoad.Force1 = ismApi.NewPoint3D(0, Load1, 0);
                mSLoad.Force2 = ismApi.NewPoint3D(0, Load1, 0);
            }
            else if (strDir.Equals("GZ"))
            {
                mSLoad.Force0 = ismApi.NewPoint3D(0, 0, Load1);
                mSLoad.Force1 = ismApi.NewPoint3D(0, 0, Load1);
                mSLoad.Force2 = ismApi.NewPoint3D(0, 0, Load1);
            }
            mSLoad.ReferencePoint0 = nodeLst[0];
            mSLoad.ReferencePoint1 = nodeLst[1];
            mSLoad.ReferencePoint2 = nodeLst[2];
            return mSLoad;
        }

        /// <summary>
        /// Returns the first surface member in the model whose boundary control points include
        /// every point of nodeLst, or null when none does; members without a boundary are skipped.
        /// Contains relies on the point objects' equality, and an empty nodeLst matches the first
        /// member that has a boundary.
        /// </summary>
        private IIsmSurfaceMember FindSurfaceMemberByPoint(IIsmPoint3D[] nodeLst)
        {
            IIsmSurfaceMember found = null;

            foreach (IIsmSurfaceMember surfMem in ismModel.GetSurfaceMembers())
            {
                bool found2 = true;
                if (surfMem.Boundary == null)
                    continue;
                var controlPoints = surfMem.Boundary.ControlPoints();

                foreach (IIsmPoint3D point in nodeLst)
                {
                    if (!controlPoints.Contains(point))
                    {
                        found2 = false;
                        break;
                    }
                }
                if (found2)
                {
                    found = surfMem;
                    break;
                }
            }
            return found;
        }


        /// <summary>
        /// 단과 오프셋을 ISM에서 MapData만 따오기위해 새로 함수 생성
        /// </summary>
        /// <param name="jalnodexSect"></param>
        /// <param name="placementPoint"></param>
        /// <param name="dOffsetY"></param>
        /// <param name="dOffsetZ"></param>
        #region Section Offset 계산

        public void GetJalnodexOffset4Ism(Section jalnodexSect, out IsmSectionPlacementPoint placementPoint, out double dOffsetY, out double dOffsetZ)
        {
            dOffsetY = 0;
            dOffsetZ = 0;
            placementPoint = IsmSectionPlacementPoint.Centroid;
            int nTypeY = 0, nTypeZ = 0;
            // Only the lateral type is used. nTypeY from GetOffsetType with bIsm true is cast to
            // the placement point and nTypeZ is dropped. For example, Offtype "RT" gives 9, and an
            // unlisted Offtype gives 0.
            GetOffsetType(jalnodexSect, out nTypeY, out nTypeZ, out dOffsetY, out dOffsetZ, true);
            placementPoint = (IsmSectionPlacementPoint)nTypeY;
        }


        // JALNODEX 모델의 오프셋을 ISM 모델로 등록시킬 오프셋 타입 추출 (정점기반)
        // ISM 오프셋타입 종류와 비교 : enum IsmSectionPlacementPoint
        public void GetOffsetType(Section jalnodexSect, out int nTypeY, out int nTypeZ, out double dOffsetY, out double dOffsetZ, bool bIsm = true)
        {
            // The offsets come from dHOff_I and dVOff_I before any type is chosen. The bIsm false
            // branch writes dOffsetZ again only when iVert is non-zero, and then with the same
            // dVOff_I value.
            nTypeZ = 1;
            nTypeY = 0;
            dOffsetY = jalnodexSect.dHOff_I; //iTypeY = 0;
            dOffsetZ = jalnodexSect.dVOff_I; //iTypeZ = 1;

            // With bIsm false, one Offtype string drives both axes, and each axis reacts only to
            // its own codes. "CC" gives nTypeZ 1 and nTypeY 0, while "CT" gives nTypeZ 2 and
            // leaves nTypeY at 0. A non-zero iVert sets nTypeZ to 3, and a non-zero iHorz leaves
            // nTypeY at 0.
            if (!bIsm)
            {
                //수직
                if (jalnodexSect.iVert == 0)
                {
                    if (jalnodexSect.Offtype == "CT")
                        nTypeZ = 2;
                    else if (jalnodexSect.Offtype == "CC")
                        nTypeZ = 1;
                    else if (jalnodexSect.Offtype == "CB")
                        nTypeZ = 0;
                }
                else
                {
                    nTypeZ = 3;
                    dOffsetZ = jalnodexSect.dVOff_I;
                }

                //수평
                if (jalnodexSect.iHorz == 0)
                {
                    if (jalnodexSect.Offtype == "LC")
                        nTypeY = 1;
                    else if (jalnodexSect.Offtype == "CC")
                        nTypeY = 0;
                    else if (jalnodexSect.Offtype == "RC")
                        nTypeY = 2;
                }
            }
            else
            {
                // The integers are cast to IsmSectionPlacementPoint by GetJalnodexOffset4Ism, so they
                // must match that enum's numbering; an Offtype not listed here keeps nTypeY at 0.
                if (jalnodexSect.Offtype == "LB")
                    nTypeY = 1;
                else if (jalnodexSect.Offtype == "CB")
                    nTypeY = 11;
                else if (jalnodexSect.Offtype == "RB")
                    nTypeY = 3;
                else if (jalnodexSect.Offtype == "LC")
                    nTypeY = 12;
                else if (jalnodexSect.Offtype == "CC")
                    nTypeY = 10;
                else if (jalnodexSect.Offtype == "RC")
                    nTypeY = 13;
                else if (jalnodexSect.Offtype == "LT")
                    nTypeY = 7;
                else if (jalnodexSect.Offtype == "CT")
                    nTypeY = 14;
                else if (jalnodexSect.Offtype == "RT")
                    nTypeY = 9;
            }
        }

        // ISM 의 PlacementPoint 를 JALNODEX 단면 오프셋으로 변환
        public void CreateOffset(IIsmCurveMember data, ref Section JalnodexSect, out int zDirJustification, out int lateralJustification)
        {
            // PlacementPoint is read through Value, so an unset placement throws
            // InvalidOperationException. The z code is 0 for top, 1 for middle and 2 for bottom;
            // the lateral code is 0 for center, 1 for left and 2 for right. BottomCenter and
            // CentroidBottom both give "CB", and any placement not listed throws
            // ApplicationException.
            IsmSectionPlacementPoint placementPoint = data.PlacementPoint.Value;
            zDirJustification = 0;
            lateralJustification = 0;
            switch (placementPoint)
            {
                case IsmSectionPlacementPoint.BottomLeft:
                    JalnodexSect.Offtype = "LB";
                    zDirJustification = 2;
                    lateralJustification = 1;
                    break;
                case IsmSectionPlacementPoint.BottomCenter:
                    JalnodexSect.Offtype = "CB";
                    zDirJustification = 2;
                    lateralJustification = 0;
                    break;
                case IsmSectionPlacementPoint.BottomRight:
                    JalnodexSect.Offtype = "RB";
                    zDirJustification = 2;
                    lateralJustification = 2;
                    break;
                case IsmSectionPlacementPoint.MiddleLeft:
                    JalnodexSect.Offtype = "LC";
                    zDirJustification = 1;
                    lateralJustification = 1;
                    break;
                case IsmSectionPlacementPoint.MiddleRight:
                    JalnodexSect.Offtype = "RC";
                    zDirJustification = 1;
                    lateralJustification = 2;
                    break;
                case IsmSectionPlacementPoint.TopLeft:
                    JalnodexSect.Offtype = "LT";
                    zDirJustification = 0;
                    lateralJustification = 1;
                    break;
                case IsmSectionPlacementPoint.TopRight:
                    JalnodexSect.Offtype = "RT";
                    zDirJustification = 0;
                    lateralJustification = 2;
                    break;
                case IsmSectionPlacementPoint.Centroid:
                    JalnodexSect.Offtype = "CC";
                    zDirJustification = 1;
                    lateralJustification = 0;
                    break;
                case IsmSectionPlacementPoint.CentroidBottom:
                    JalnodexSect.Offtype = "CB";
                    zDirJustification = 2;
                    lateralJustification = 0;
                    break;
                case IsmSectionPlacementPoint.CentroidTop:
                    JalnodexSect.Offtype = "CT";
                    zDirJustification = 0;
                    lateralJustification = 0;
                    break;
                default:
                    throw new ApplicationException("Unexpected Placement Point value");
            }
        }
        #endregion
        #endregion
    }
}
