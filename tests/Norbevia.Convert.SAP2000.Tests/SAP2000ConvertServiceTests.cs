/*
 * Checks that SAP2000ConvertService imports and exports the text model format. Each imported model
 * is turned into one text line per object, and those lines are compared with a fixed list. Import
 * fails the test unless ImportModel returns true with an empty error text. Describe walks every
 * manager through All and prints numbers in invariant form, so the lines are the same under any
 * culture. Each test instance has its own temp file path, which tests write with altered or
 * exported models and which Dispose deletes. One test runs the assembly's own Main in a second
 * AppDomain, before and after it appends an ignore entry to the config file beside the program.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Norbevia.Convert.SAP2000;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using Xunit;

// The node-name map of the converters is static, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Norbevia.Convert.SAP2000.Tests
{
    public class SAP2000ConvertServiceTests : IDisposable
    {
        /// <summary>
        /// The sample model under the data folder of the test's base directory. No test writes to
        /// it; tests that need a changed model copy it to temp first.
        /// </summary>
        private static readonly string Model = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "model.s2k");
        /// <summary>
        /// xUnit creates a fresh instance for each test, so each test gets its own GUID-named path.
        /// The file does not exist until a test writes it, and the failure test relies on that.
        /// </summary>
        private readonly string temp = Path.Combine(Path.GetTempPath(), "s2k-" + Guid.NewGuid().ToString("N") + ".s2k");

        /// <summary>
        /// File.Delete does not throw for a missing file, so tests that never write temp still
        /// dispose without error.
        /// </summary>
        public void Dispose() { File.Delete(temp); }

        private static SAP2000ConvertService Import(string file)
        {
            var svc = new SAP2000ConvertService();
            string err = null;
            // The service's error text is the assertion message, so a failed import shows why it
            // failed.
            Assert.True(svc.ImportModel(file, ref err), err);
            // A successful import must also set err to the empty string, not leave it null.
            Assert.Equal("", err);
            return svc;
        }

        /// <summary>
        /// Adapts the manager's non-generic enumerator. A value of another type makes the cast
        /// throw, which fails the test.
        /// </summary>
        private static IEnumerable<T> All<T>(AbsSAP2000Converter c)
        {
            IEnumerator it = c.GetValuesEnumerator();
            while (it.MoveNext()) yield return (T)it.Current;
        }

        /// <summary>The whole model as text, one line per object.</summary>
        private static List<string> Describe(SAP2000ConvertService s)
        {
            var d = new List<string>();
            // Invariant formatting keeps dots as decimal separators whatever the thread culture,
            // so the lines can match Expected.
            d.AddRange(All<Node>(s.GetNodeMgr()).Select(n => FormattableString.Invariant($"node {n.ID} {n.X} {n.Y} {n.Z}")));
            d.AddRange(All<Material>(s.GetMaterialMgr()).Select(m => FormattableString.Invariant($"mat {m.ID} {m.strName} {m.matType} {m.m_Mat1.dElast} {m.m_Mat1.dPoisn} {m.m_Mat1.dDen} {m.m_Mat1.dMass}")));
            // Only the first four sizes of each section are compared.
            d.AddRange(All<Section>(s.GetSectionMgr()).Select(c => FormattableString.Invariant($"sect {c.ID} {c.strFullName} {c.strShape} {string.Join(",", c.m_Sect1.dSize.Take(4))}")));
            d.AddRange(All<Thickness>(s.GetThicknessMgr()).Select(t => FormattableString.Invariant($"thick {t.ID} {t.strDBName} {t.dThickIn}")));
            d.AddRange(All<Element>(s.GetElementMgr()).Select(e => $"elem {e.ID} {e.elementType} {string.Join(",", e.GetNodeList())} sect {e.proId} mat {e.matlId}"));
            d.AddRange(All<Constraint>(s.GetConstraintMgr()).Select(c => $"support {c.nNodeK} {c.strConst}"));
            d.AddRange(All<STLDCase>(s.GetLoadCaseMgr()).Select(c => $"case {c.strName} {c.nType} {c.strDesc}"));
            d.AddRange(All<ConLoad>(s.GetPointLoadMgr()).Select(l => FormattableString.Invariant($"nodal {l.nNodeK} {l.strGroup} {l.dFx} {l.dFy} {l.dFz} {l.dMx} {l.dMy} {l.dMz}")));
            d.AddRange(All<BeamLoad>(s.GetLineLoadMgr()).Select(l => FormattableString.Invariant($"beam {l.nElemK} {l.strDesc} {l.nType} {l.strDir} {l.dDist1}-{l.dDist2} {l.dVal1}/{l.dVal2}")));
            // Only the first key of each area load is printed.
            d.AddRange(All<FloorLoad>(s.GetAreaLoadMgr()).Select(l => FormattableString.Invariant($"area {l.lstKey[0]} {l.strGroup} {l.strDir} {l.dAngle}")));
            d.AddRange(All<GridLine>(s.GetGridLineMgr()).Select(g => $"grid x {string.Join(",", g.xlist.ToArray())} y {string.Join(",", g.ylist.ToArray())}"));
            return d;
        }

        /// <summary>
        /// The lines Describe gives for data/model.s2k, grouped by manager rather than by file
        /// order. For example, "beam 2 LIVE CONLOAD GZ 0.5-0.25 -4/-2" reads as element 2, group
        /// LIVE, a point load along GZ, distances 0.5 and 0.25, values -4 and -2. The round-trip
        /// tests must reproduce this list exactly.
        /// </summary>
        private static readonly string[] Expected =
        {
            "node 1 0 0 0", "node 2 4 0 0", "node 3 0 0 3", "node 4 4 0 3", "node 5 4 4 3", "node 6 0 4 3",
            "mat 1 S1 STEEL 200000000 0.3 76.97 7.85", "mat 2 C30 CONC 30000000 0.2 25 2.5",
            "sect 1 R1 SB 0.5,0.3,0,0", "sect 2 BX1 B 0.3,0.2,0.008,0.012",
            "thick 1 SL1 0.12",
            "elem 1 COLUMN 1,3 sect 1 mat 2", "elem 2 COLUMN 3,4 sect 2 mat 1", "elem 3 PLATE 3,4,5,6 sect 1 mat 2",
            "support 1 111111", "support 2 111000",
            "case DEAD D SELFWEIGHT = 1", "case LIVE L SELFWEIGHT = 0", "case SDL D SELFWEIGHT = 0",
            "nodal 5 LIVE 0 1.5 -10 0 0 0.5",
            // Gravity points down; a DEAD and a LIVE point load on one frame stay two loads.
            "beam 2 DEAD CONLOAD GX 0.5-0 3/0", "beam 2 LIVE CONLOAD GZ 0.5-0.25 -4/-2", "beam 2 DEAD UNILOAD GZ 0-1 -5/-5",
            "area 3 LIVE GZ -2", "area 3 DEAD GZ 1.5",
            "grid x 0,4 y 0",
        };

        [Fact]
        public void ImportReadsEveryTableInDependencyOrder()
        {
            // The tables stand in alphabetical order, a comment and a continuation line among
            // them; the point load after END TABLE DATA is not read.
            SAP2000ConvertService svc = Import(Model);
            Assert.Equal(Expected, Describe(svc));

            var storyMap = new Dictionary<string, double>();
            // Storeys come back highest first, while the map gives each name its elevation: level2
            // at 3, level1 at 0.
            Assert.Equal(new[] { "level2", "level1" }, svc.GetJalnodexStorys(ref storyMap));
            Assert.Equal(new Dictionary<string, double> { { "level1", 0 }, { "level2", 3 } }, storyMap);

            // A surface pressure on a numbered face carries no CoordSys or Dir: local, normal to the
            // face. Uniform loads keep their X or Y direction. Under a culture with decimal commas
            // the dotted values read the same.
            File.WriteAllText(temp, File.ReadAllText(Model).Replace("END TABLE DATA",
                "TABLE:  \"AREA LOADS - SURFACE PRESSURE\"\r\n   Area=A1   LoadPat=SDL   Face=1   Pressure=1   JtPattern=None\r\n \r\n"
                + "TABLE:  \"AREA LOADS - UNIFORM\"\r\n   Area=A1   LoadPat=SDL   CoordSys=GLOBAL   Dir=X   UnifLoad=2.5\r\n"
                + "TABLE:  \"AREA LOADS - UNIFORM TO FRAME\"\r\n   Area=A1   LoadPat=SDL   CoordSys=GLOBAL   Dir=Y   UnifLoad=3   DistType=\"Two way\"\r\n"
                + "TABLE:  \"JOINT PATTERN ASSIGNS\"\r\n   Joint=7   Num=2   Pattern=P1   Value=1.25\r\nEND TABLE DATA"));
            // Under de-DE a culture-sensitive parse of "2.5" would not give 2.5, so the import
            // must parse invariantly. The finally block restores the culture so later tests on
            // this thread are not left in de-DE.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try { svc = Import(temp); }
            finally { Thread.CurrentThread.CurrentCulture = culture; }
            List<string> loads = Describe(svc);
            // The Face=1 pressure of 1 on area A1 becomes a local Z load on element 3; A1 is the
            // plate in Expected.
            Assert.Contains("area 3 SDL LZ 1", loads);
            Assert.Contains("area 3 SDL GX 2.5", loads);
            Assert.Contains("area 3 SDL GY 3", loads);
            // The joint pattern value is found by the joint name and pattern name as strings.
            Assert.Equal(1.25, svc.GetAreaLoadMgr().GetJointAssinVal("7", "P1"));
        }

        [Fact]
        public void ExportImportsBackToTheSameModel()
        {
            SAP2000ConvertService svc = Import(Model);
            string err = null;
            // The export must close with the END TABLE DATA marker and CRLF, and re-importing it
            // must give Expected again.
            Assert.True(svc.ExportModel(temp, ref err), err);
            Assert.EndsWith("END TABLE DATA\r\n", File.ReadAllText(temp));
            Assert.Equal(Expected, Describe(Import(temp)));
        }

        [Fact]
        public void AModelInNewtonAndMillimetreReadsAndWritesBackInKNAndMetre()
        {
            // The same model written in N and mm. It must describe exactly as Expected, so a joint
            // at 4000 mm must read as X 4.
            string nmm = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "model-nmm.s2k");
            SAP2000ConvertService svc = Import(nmm);
            Assert.Equal(Expected, Describe(svc));
            string err = null;
            Assert.True(svc.ExportModel(temp, ref err), err);
            // Exporting and re-importing must not drift from Expected.
            Assert.Equal(Expected, Describe(Import(temp)));

            // A surface pressure on a numbered face is a force per area too: 0.004 N/mm² is 4 kN/m².
            File.WriteAllText(temp, File.ReadAllText(nmm).Replace("END TABLE DATA",
                "TABLE:  \"AREA LOADS - SURFACE PRESSURE\"\r\n   Area=A1   LoadPat=SDL   Face=1   Pressure=0.004   JtPattern=None\r\nEND TABLE DATA"));
            Assert.Contains("area 3 SDL LZ 4", Describe(Import(temp)));
        }

        [Fact]
        public void MapsNameEachMaterialAndSectionAfterItself()
        {
            SAP2000ConvertService svc = Import(Model);
            // Each material and section is mapped onto its own name.
            Assert.Equal(new Dictionary<string, string> { { "S1", "S1" }, { "C30", "C30" } }, svc.GetSAP2000MaterialMaps());
            Assert.Equal(new Dictionary<string, string> { { "R1", "R1" }, { "BX1", "BX1" } }, svc.GetSAP2000SectionMaps());
            // After import, the MapSectionService singleton holds BX1's data, and its fourth size
            // is the 0.012 from Expected.
            Assert.Equal(0.012, MapSectionService.INST.FindDataByMapName("BX1").m_Sect1.dSize[3]);
            // 2e8 is the 200000000 elastic modulus of S1 in Expected.
            Assert.Equal(2e8, MapMaterialService.INST.FindDataByMapName("S1").m_Mat1.dElast);
        }

        /// <summary>Run as the program in a domain of its own: imports the model, returns its joint loads.</summary>
        public static int Main(string[] args) { return Import(args[0]).GetPointLoadMgr().Count; }

        [Fact]
        public void TableInTheIgnoreListIsSkipped()
        {
            // The list is read from Config beside the program that runs, as for the converter program.
            string dir = AppDomain.CurrentDomain.BaseDirectory, exe = Path.Combine(dir, "Norbevia.Convert.SAP2000.Tests.exe");
            // The shipped text is kept so the finally block can restore the config file even when
            // an assertion fails.
            string cfg = Path.Combine(dir, "Config", "SAP2000Config.cfg"), shipped = File.ReadAllText(cfg);
            // ApplicationBase is the test directory, so the new domain loads its assemblies and
            // the Config folder from there.
            AppDomain program = AppDomain.CreateDomain("program", null, new AppDomainSetup { ApplicationBase = dir });
            try
            {
                // ExecuteAssembly returns Main's result: the model has one joint load.
                Assert.Equal(1, program.ExecuteAssembly(exe, new[] { Model }));
                // The second run in the same domain must return 0 after the ignore entry is
                // appended, so the list has to be read from the changed file.
                File.WriteAllText(cfg, shipped + "*IGNORE\r\njoint loads - force\r\n");
                Assert.Equal(0, program.ExecuteAssembly(exe, new[] { Model }));
            }
            finally
            {
                File.WriteAllText(cfg, shipped);
                AppDomain.Unload(program);
            }
        }

        [Fact]
        public void FailuresReturnFalseWithAnErrorText()
        {
            var svc = new SAP2000ConvertService();
            string err = null;
            // temp has not been written yet, so the import fails, and the error text must name the
            // file.
            Assert.False(svc.ImportModel(temp, ref err));
            Assert.Contains(Path.GetFileName(temp), err);

            // A frame on a joint that the joint table lacks names its table.
            File.WriteAllText(temp, "TABLE:  \"JOINT COORDINATES\"\r\n   Joint=1   CoordType=Cartesian   SpecialJt=No   GlobalX=0   GlobalY=0   GlobalZ=0\r\n"
                + "TABLE:  \"CONNECTIVITY - FRAME\"\r\n   Frame=1   JointI=1   JointJ=9\r\n");
            // The frame uses joint 9, which the joint table lacks, and the error begins with the
            // header line of the table that holds the frame.
            Assert.False(new SAP2000ConvertService().ImportModel(temp, ref err));
            Assert.StartsWith("TABLE:  \"CONNECTIVITY - FRAME\"", err);

            // temp is now a file, so no directory can exist below it, and the export must fail
            // with a non-empty error text.
            Assert.False(svc.ExportModel(Path.Combine(temp, "no-dir", "x.s2k"), ref err));
            Assert.NotEqual("", err);
        }
    }
}
