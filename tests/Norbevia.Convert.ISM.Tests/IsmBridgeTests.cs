/*
 * Round-trip tests for the ISM bridge. LoadModel reads the model and fills the process-wide name
 * maps. ToIsm builds an ISM model through IsmDataCreator, and RoundTrip exports it to a temporary
 * .dgn repository and imports that into a second service. FromIsm then rebuilds a
 * JalnodexConvertService from the imported model, and the tests compare counts, coordinates,
 * names, loads and the support against the original. Other tests cover the app service's start and
 * shutdown, the name maps and story listing, and importing a missing repository.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Bentley.Structural.Ism.Api_3_0;
using Norbevia.Convert.ISM;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using norbevia.convert.jalnodex;
using Xunit;

namespace Norbevia.Convert.ISM.Tests
{
    /// <summary>
    /// The ISM bridge on the ISM stand-in, with tests/data/ism/model.jalnodex. No driver joins the
    /// model to IsmDataCreator, so ToIsm and FromIsm do a driver's part: they hand each record to
    /// the creator and add what comes back. One class: IsmAppService and the map services are
    /// shared by the whole process.
    /// </summary>
    public class IsmBridgeTests
    {
        /// <summary>
        /// Every material is registered and mapped to its own name. Sections are registered too,
        /// with HN300X150 mapped to H1 and B1 to itself for beams; FromIsm later finds sections
        /// through these maps.
        /// </summary>
        private static JalnodexConvertService LoadModel()
        {
            JalnodexConvertService model = new JalnodexConvertService("8.9.0", "KN", "mm");
            Assert.True(model.ImportModel(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ism", "model.jalnodex")));
            // The name maps as the converter dialog fills them.
            foreach (Material m in model.GetMatlPool().Keys)
            {
                MapMaterialService.INST.AddDataDB(m);
                MapMaterialService.INST.AddNameMap(m.strName, m.strName);
            }
            foreach (Section s in model.GetSectionPool().Keys)
                MapSectionService.INST.AddDataDB(s);
            MapSectionService.INST.AddNameMap("HN300X150", "H1", ElementType.BEAM);
            MapSectionService.INST.AddNameMap("B1", "B1", ElementType.BEAM);
            return model;
        }

        private static IIsmPoint3D[] Corners(Element e, Dictionary<int, IIsmNode> nodes)
        {
            // A surface element's nodeId1 to nodeId4 become ISM locations in that order. Any ID
            // missing from nodes throws KeyNotFoundException.
            return new[] { e.nodeId1, e.nodeId2, e.nodeId3, e.nodeId4 }.Select(id => nodes[id].Location).ToArray();
        }

        /// <summary>Model to ISM; returns the support (the ISM model has no call that lists supports).</summary>
        private static IIsmPointSupport ToIsm(JalnodexConvertService model, IsmConvertService ism)
        {
            IsmDataCreator c = new IsmDataCreator(ism.IsmApi, ism.AppModel);
            foreach (Story s in model.GetStoryPool().Keys)
                c.CreateStory(s.name, s.elevation, s.bFLDIAP);
            // ISM nodes are keyed by the model's node ID, so elements and loads can find them by
            // the IDs they store.
            Dictionary<int, IIsmNode> nodes = model.GetNodePool().Keys.Cast<Node>().ToDictionary(n => n.ID, n => c.CreateNode(n.ID, n.X, n.Y, n.Z));
            Dictionary<int, IIsmMaterial> mats = model.GetMatlPool().Keys.Cast<Material>().ToDictionary(m => m.ID, m => c.CreateMaterial(m));
            // Sections whose DBType() is 1 go to the overload taking a name and the Section. Any
            // other type passes its type, offset type, shape and code separately.
            Dictionary<int, IIsmSection> sects = model.GetSectionPool().Keys.Cast<Section>().ToDictionary(s => s.ID, s => s.m_Sect1.DBType() == 1
                ? c.CreateSection(s.strFullName, s)
                : c.CreateSection(s.type, s.strFullName, s.Offtype, s.bSD, s.strShape, s.m_Sect1.strCode, s.strFullName));
            Dictionary<int, IIsmCurveMember> members = new Dictionary<int, IIsmCurveMember>();
            foreach (Element e in model.GetElementPool().Keys)
            {
                // Element types from PLATE upward become surface members with their corners,
                // material and thickness. They get no entry in members, which is used only to
                // place line loads.
                if (e.elementType >= ElementType.PLATE)
                {
                    c.CreateSurfaceMember(e.elementType, Corners(e, nodes), mats[e.matlId], model.FindThickness(e.proId));
                    continue;
                }
                IIsmPoint3D[] ends = { nodes[e.nodeId1].Location, nodes[e.nodeId2].Location };
                // A line whose two ends share X and Y is created as COLUMN whatever its stored
                // type. For example, ends at (0,0,0) and (0,0,3500) give a column, which is why
                // the test expects COLUMN elements after the round trip.
                bool vertical = ends[0].X == ends[1].X && ends[0].Y == ends[1].Y;
                members[e.ID] = c.CreateCurveMember(vertical ? ElementType.COLUMN : e.elementType, ends, mats[e.matlId], sects[e.proId], model.FindSection(e.proId));
            }
            // Single() throws unless the model holds exactly one constraint.
            Constraint fix = (Constraint)model.GetConstraintPool().Keys.Single();
            // Each character of strConst becomes one flag, true only for '1'; "111111" fixes all
            // six.
            bool[] f = fix.strConst.Select(ch => ch == '1').ToArray();
            IIsmPointSupport support = c.CreatePointSupportByConstraint(nodes[fix.nNodeK], f[0], f[1], f[2], f[3], f[4], f[5]);
            foreach (STLDCase lc in model.GetSTLDCasePool().Keys)
            {
                // The indexers throw KeyNotFoundException if a load case has no nodal-load or
                // beam-load entry.
                IIsmLoadCase ismCase = c.CreateSTLDCase(lc.strName, lc.nType, lc.strDesc, model.GetConLoadMap()[lc.strName],
                    model.GetBeamLoadMap()[lc.strName], nodes, members);
                foreach (Pressure p in model.GetPressureMap()[lc.strName])
                    c.CreateSurfaceLoad(ismCase, p.strCmd, p.strDir, Corners(model.FindElement(p.nElemK), nodes), p.dP1);
            }
            return support;
        }

        private static JalnodexConvertService FromIsm(IsmConvertService ism)
        {
            // The order matters. Stories, materials and sections go first, then nodes, then
            // thicknesses and elements, which CreateElement looks up in back's pools, and finally
            // loads, which look up those elements.
            IIsmModel m = ism.AppModel;
            IsmDataCreator c = new IsmDataCreator(ism.IsmApi, m);
            JalnodexConvertService back = new JalnodexConvertService("8.9.0", "KN", "mm");
            foreach (IIsmStory s in m.GetStories())
                back.AddStory(c.CreateStory(s));
            foreach (IIsmSteel s in m.GetSteels())
                back.AddMatl(c.CreateSTLMaterial(s));
            foreach (IIsmConcrete s in m.GetConcretes())
                back.AddMatl(c.CreateConMaterial(s));
            foreach (IIsmSection s in m.GetTableSections().Cast<IIsmSection>().Concat(m.GetParametricSections()))
                c.SectionMapData[s] = back.AddSection(MapSectionService.INST.FindDataByMapName(s.Name));
            // Nodes are gathered from the curve members' ends first and then the surface members'
            // corners, and only their coordinates are passed on.
            foreach (Node n in m.GetCurveMembers().SelectMany(c.CreateNode).Concat(m.GetSurfaceMembers().SelectMany(c.CreateNode)))
                back.AddNode(n.X, n.Y, n.Z);
            foreach (IIsmSurfaceMember s in m.GetSurfaceMembers())
                back.AddThickness(c.CreateThickness(s));
            foreach (IIsmCurveMember s in m.GetCurveMembers())
                foreach (Element e in c.CreateElement(s, back.GetNodePool(), back.GetMatlPool(), back.GetSectionPool()))
                    back.AddElement(e);
            foreach (IIsmSurfaceMember s in m.GetSurfaceMembers())
                foreach (Element e in c.CreateElement(s, back.GetNodePool(), back.GetThicknessPool(), back.GetMatlPool()))
                    back.AddElement(e);
            // Only the load case found under "1" is read back, so the result holds one case.
            IIsmLoadCase lc = m.FindLoadCase("1");
            STLDCase loadCase = c.CreateSTLDCase(lc);
            back.AddSTLDCase(loadCase);
            foreach (ConLoad l in c.CreateNodeLoad(lc, back.GetNodePool()))
                back.AddLoad(loadCase, l);
            foreach (BeamLoad l in c.CreateLineLoad(lc, back.GetNodePool(), back.GetElementPool(), back.GetMatlPool(),
                back.GetSectionPool(), back.GetThicknessPool(), out List<Pressure> edgeLoads))
                back.AddLoad(loadCase, l);
            foreach (Pressure p in c.CreateFloorLoad(lc, back.GetElementPool(), back.GetNodePool(), back.GetThicknessPool(),
                back.GetMatlPool(), out List<FloorLoad> floorLoads, out List<FloorLoadType> floorLoadTypes))
                back.AddPressure(loadCase, p);
            return back;
        }

        /// <summary>The model exported to a repository and the service that imported it again.</summary>
        private static IsmConvertService RoundTrip(JalnodexConvertService model, out IIsmPointSupport support)
        {
            string repository = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".dgn");
            IsmConvertService export = new IsmConvertService();
            export.CreateModel();
            support = ToIsm(model, export);
            // The service that imports is a new one, so nothing carries over from the exporting
            // service except what passes through the repository and the process-wide services.
            Assert.True(export.Export(repository, false, "V8i", "from the model"));
            IsmConvertService import = new IsmConvertService();
            import.Import(repository, false, "V8i");
            return import;
        }

        private static string[] Coords(IEnumerable<Node> nodes)
        {
            // Coordinates are formatted and sorted, so nodes compare by position only, regardless
            // of ID or order.
            return nodes.Select(n => string.Format("{0} {1} {2}", n.X, n.Y, n.Z)).OrderBy(s => s).ToArray();
        }

        private static string[] Names<T>(NorbeviaDataPool pool, Func<T, string> name)
        {
            return pool.Keys.Cast<T>().Select(name).OrderBy(s => s).ToArray();
        }

        [Fact]
        public void AppServiceStartsAndShutsDown()
        {
            IsmAppService app = IsmAppService.INST;
            // Shutting down first puts the shared service in a known state, whatever earlier tests
            // left. While it is stopped, reading IsmApi throws InvalidOperationException.
            app.Shutdown();
            Assert.Throws<InvalidOperationException>(() => app.IsmApi);
            app.Startup("V8i");
            IIsmApi api = app.IsmApi;
            app.Startup("V8i");                     // a second Startup changes nothing
            Assert.Same(api, app.IsmApi);
            app.Shutdown();
            Assert.False(app.StartupInvoked);
            Assert.Throws<InvalidOperationException>(() => app.IsmApi);
        }

        [Fact]
        public void ExportedModelReadsBackTheSame()
        {
            JalnodexConvertService model = LoadModel();
            IsmConvertService ism = RoundTrip(model, out IIsmPointSupport support);
            JalnodexConvertService back = FromIsm(ism);

            Func<JalnodexConvertService, int[]> counts = s => new[] { s.GetNodePool().Count, s.GetElementPool().Count,
                s.GetMatlPool().Count, s.GetSectionPool().Count, s.GetThicknessPool().Count, s.GetStoryPool().Count, s.GetSTLDCasePool().Count };
            // The expected counts are 6 nodes, 4 elements, 2 materials, 2 sections, 2 thicknesses,
            // 2 stories and 1 load case.
            Assert.Equal(new[] { 6, 4, 2, 2, 2, 2, 1 }, counts(back));
            Assert.Equal(Coords(model.GetNodePool().Keys.Cast<Node>()), Coords(back.GetNodePool().Keys.Cast<Node>()));
            Assert.Equal(new[] { "1F", "BASE" }, Names<Story>(back.GetStoryPool(), s => s.name));
            Assert.Equal(new[] { "C30", "Q345" }, Names<Material>(back.GetMatlPool(), m => m.strName));
            Assert.Equal(new[] { "B1", "H1" }, Names<Section>(back.GetSectionPool(), s => s.strFullName));
            Assert.Equal("DL", back.FindSTLDCase("DL").strName);
            Element[] elements = back.GetElementPool().Keys.Cast<Element>().ToArray();
            // The two columns keep their section and material pairs, B1 with C30 and H1 with Q345.
            Assert.Equal(new[] { "B1 C30", "H1 Q345" }, elements.Where(e => e.elementType == ElementType.COLUMN)
                .Select(e => back.FindSection(e.proId).strFullName + " " + back.FindMatl(e.matlId)?.strName).OrderBy(s => s));
            // The PLANE element's thickness reads back as 200 and the WALL element's as 300.
            Assert.Equal(new[] { 200.0, 300.0 }, new[] { ElementType.PLANE, ElementType.WALL }.Select(t => back.FindThickness(elements.Single(e => e.elementType == t).proId).dThickIn));

            ConLoad con = back.GetConLoadMap()["DL"].Single();
            // The single DL nodal load sits at the position of model node 3 and keeps Fz −10.
            Assert.Equal(Coords(new[] { model.FindNode(3) }), Coords(new[] { back.FindNode(con.nNodeK) }));
            Assert.Equal(-10, con.dFz);
            BeamLoad line = back.GetBeamLoadMap()["DL"].Single();
            Element beam = back.FindElement(line.nElemK);
            Assert.Equal(Coords(new[] { model.FindNode(2), model.FindNode(3) }), Coords(new[] { back.FindNode(beam.nodeId1), back.FindNode(beam.nodeId2) }));
            Assert.Equal(new[] { model.GetBeamLoadMap()["DL"][0].dVal1, model.GetBeamLoadMap()["DL"][0].dVal2 }, new[] { line.dVal1, line.dVal2 });
            Pressure area = back.GetPressureMap()["DL"].Single();
            Assert.Equal(ElementType.PLANE, back.FindElement(area.nElemK).elementType);
            Assert.Equal(model.GetPressureMap()["DL"][0].dP1, area.dP1);

            // The support is read back as six fixed directions at the position of model node 1.
            Constraint fix = new IsmDataCreator(ism.IsmApi, ism.AppModel).CreateConstraint(support, back.GetNodePool());
            Assert.Equal("111111", fix.strConst);
            Assert.Equal(Coords(new[] { model.FindNode(1) }), Coords(new[] { back.FindNode(fix.nNodeK) }));
        }

        [Fact]
        public void NameMapsAndStoriesListWhatTheModelHolds()
        {
            IsmConvertService ism = RoundTrip(LoadModel(), out IIsmPointSupport support);

            Assert.Equal(new Dictionary<string, string> { { "Q345", "Q345" }, { "C30", "C30" } }, ism.GetIsmMaterialMaps());
            // The to-model section maps are the two pairs LoadModel added.
            Assert.Equal(new Dictionary<string, string> { { "HN300X150", "H1" }, { "B1", "B1" } }, ism.GetIsmSectionMapsWhenToJalnodex());
            Dictionary<string, string> catalogue = ism.GetIsmSectionMapsWhenFromJalnodex();
            Assert.Equal(ism.GetIsmTableSectionList("GB").Count, catalogue.Count);
            // The from-model catalogue has one entry per GB table section. Names that were mapped
            // give their target, and the rest, such as HN100X50, map to "".
            Assert.Equal(new[] { "H1", "" }, new[] { catalogue["HN300X150"], catalogue["HN100X50"] });

            ism.AppModel.AddStory(null).Name = "NO LEVEL";    // no elevation: read at 0, where BASE already stands
            // "NO LEVEL" is not listed, and 1F's elevation of 3.5 is compared to 9 decimal places.
            Assert.Equal(new[] { "1F", "BASE" }, ism.GetJalnodexStorys(out Dictionary<string, double> elevations));
            Assert.Equal(3.5, elevations["1F"], 9);
        }

        [Fact]
        public void ImportOfAMissingRepositoryLeavesNoModel()
        {
            IsmConvertService ism = new IsmConvertService();
            // A missing repository throws FileNotFoundException, and AppModel then throws
            // InvalidOperationException, so no partly built model remains.
            Assert.Throws<FileNotFoundException>(() => ism.Import(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".dgn"), false, "V8i"));
            Assert.Throws<InvalidOperationException>(() => ism.AppModel);
        }
    }
}
