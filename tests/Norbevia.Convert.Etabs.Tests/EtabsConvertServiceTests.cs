/*
 * Tests for EtabsConvertService, which reads e2k text files into converters looked up by key and
 * writes them back out. Describe flattens every converter's values into one line per object, so a
 * whole model compares against Expected as a single list. That list must come out the same for a
 * plain import, an import under a comma-decimal culture, the model after export, and a re-import
 * of the written file. Each test instance gets its own temp path, which Dispose deletes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Norbevia.Convert.Etabs;
using Norbevia.DataBase.Jalnodex;
using Xunit;

// The converters share static lookup tables, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Norbevia.Convert.Etabs.Tests
{
    public class EtabsConvertServiceTests : IDisposable
    {
        private static string Data(string file) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", file);
        /// <summary>
        /// The GUID makes the path unique per instance. File.Delete does not throw for a missing
        /// file, so tests that never write to it still dispose cleanly.
        /// </summary>
        private readonly string temp = Path.Combine(Path.GetTempPath(), "e2k-" + Guid.NewGuid().ToString("N") + ".e2k");

        public void Dispose() { File.Delete(temp); }

        /// <summary>
        /// err is passed as the assertion message, so a failed import shows the service's reason.
        /// </summary>
        private static EtabsConvertService Import(string file)
        {
            var svc = new EtabsConvertService();
            string err = null;
            Assert.True(svc.ImportModel(file, ref err), err);
            return svc;
        }

        /// <summary>
        /// The converter's enumerator is non-generic, so each value is cast to T as it is yielded;
        /// the wrong T throws InvalidCastException during enumeration.
        /// </summary>
        private static IEnumerable<T> All<T>(EtabsConvertService s, string key)
        {
            IEnumerator it = s.FindConvert(key).GetValuesEnumerator();
            while (it.MoveNext()) yield return (T)it.Current;
        }

        /// <summary>
        /// The model as text, one line per object. Names are left out: the writer names sections
        /// and shells by ID and shape.
        /// </summary>
        private static List<string> Describe(EtabsConvertService s)
        {
            var d = new List<string>();
            // The line order follows both the order of these AddRange calls and each converter's
            // own enumeration order, and Expected has to match both. Invariant formatting keeps
            // decimal points in the output when the culture uses commas.
            d.AddRange(All<Story>(s, "STORY").Select(t => FormattableString.Invariant($"story {t.ID} {t.name} {t.elevation}")));
            d.AddRange(All<Node>(s, "NODE").Select(n => FormattableString.Invariant($"node {n.ID} {n.X} {n.Y} {n.Z}")));
            d.AddRange(((NodeConverter)s.FindConvert("NODE")).m_ConstraintList.Keys.Cast<Constraint>().Select(c => $"support {c.nNodeK} {c.strConst}"));
            d.AddRange(All<Material>(s, "MATERIAL").Select(m => FormattableString.Invariant($"mat {m.ID} {m.strName} {m.matType} {m.m_Mat1.strDBName} {m.m_Mat1.dElast} {m.m_Mat1.dPoisn}")));
            // Only the first four section dimensions are compared.
            d.AddRange(All<Section>(s, "SECTION").Select(c => FormattableString.Invariant($"sect {c.ID} {c.strShape} {string.Join(",", c.m_Sect1.dSize.Take(4))}")));
            d.AddRange(All<Thickness>(s, "THICKNESS").Select(t => FormattableString.Invariant($"thick {t.ID} {t.dThickIn}")));
            d.AddRange(All<Element>(s, "ELEMENT").Select(e => $"elem {e.ID} {e.elementType} {string.Join(",", e.GetNodeList())} sect {e.proId} mat {e.matlId}"));
            d.AddRange(All<STLDCase>(s, "LOADCASE").Select(c => $"case {c.strName} {c.nType} {c.strDesc}"));
            d.AddRange(All<ConLoad>(s, "POINTLOAD").Select(l => FormattableString.Invariant($"nodal {l.nNodeK} {l.strGroup} {l.dFx} {l.dFy} {l.dFz}")));
            // Each beam-load line reads: element, group, load type, direction, then
            // dDist1:dVal1/dVal2. For example, "beam 3 SDEAD CONLOAD GZ 0.5:-20/-10" is a load on
            // element 3 at 0.5 with values -20 and -10.
            d.AddRange(All<BeamLoad>(s, "LINELOAD").Select(l => FormattableString.Invariant($"beam {l.nElemK} {l.strDesc} {l.nType} {l.strDir} {l.dDist1}:{l.dVal1}/{l.dVal2}")));
            d.AddRange(All<Pressure>(s, "AREALOAD").Select(l => FormattableString.Invariant($"area {l.nElemK} {l.strGroup} {l.strDir} {l.dPU}")));
            return d;
        }

        private static readonly string[] Expected =
        {
            "story 1 1F 0", "story 2 2F 4", "story 3 3F 8",
            "node 1 0 0 0", "node 2 0 0 4", "node 3 4 0 4", "node 4 4 4 4", "node 5 0 4 4", "node 6 0 0 8", "node 7 4 0 8",
            "support 1 111111",
            "mat 1 ST STEEL Q345 200000000 0.3", "mat 2 C30 CONC C30 30000000 0.2",
            "sect 1 H 0.3,0.15,0.006,0.01", "sect 2 SB 0.5,0.3,0,0", "sect 3 B 0.2,0.2,0.008,0.01", "sect 4 P 0.2,0.01,0,0",
            "thick 1 0.12",
            "elem 1 BEAM 1,2 sect 2 mat 2", "elem 2 BEAM 2,6 sect 2 mat 2", "elem 3 BEAM 2,3 sect 1 mat 1",
            "elem 4 BEAM 6,7 sect 1 mat 1", "elem 5 TENSTRBRACE 1,3 sect 3 mat 1", "elem 6 FLOOR 2,3,4,5 sect 1 mat 2",
            "case DEAD D SELFWEIGHT = 1", "case SDEAD D SELFWEIGHT = 0", "case LIVE L SELFWEIGHT = 0", "case WIND W SELFWEIGHT = 0",
            "nodal 4 LIVE 0.5 0 -10",
            "beam 3 SDEAD UNILOAD GZ 0:-10/-10", "beam 3 SDEAD CONLOAD GZ 0.5:-20/-10", "beam 3 LIVE CONMOMENT LY 0.25:5/0", "beam 3 SDEAD CONLOAD GX 0.5:3/0",
            "area 6 LIVE GZ -2", "area 6 WIND GZ 0.6", "area 6 WIND GX 0.5",
        };

        // The N, MM file is the same model as the KN, M one and reads into the same values.
        [Theory]
        [InlineData("model.e2k")]
        [InlineData("model-nmm.e2k")]
        public void ImportReadsEverySectionUpToTheLast(string file)
        {
            EtabsConvertService svc = Import(Data(file));
            Assert.Equal(Expected, Describe(svc));

            // Under a culture with decimal commas the file reads the same.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            // de-DE formats decimals with a comma. The old culture is restored in finally, so
            // later code does not run under it even if the import fails.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try { svc = Import(Data(file)); }
            finally { Thread.CurrentThread.CurrentCulture = culture; }
            Assert.Equal(Expected, Describe(svc));

            // Story names come back from the top down. The elevation map gives "level3" the value
            // 8, the elevation of the top story in Expected.
            Assert.Equal(new[] { "level3", "level2", "level1" }, svc.GetJalnodexStorys(out Dictionary<string, double> levels));
            Assert.Equal(8, levels["level3"]);
        }

        [Theory]
        [InlineData("model.e2k")]
        [InlineData("model-nmm.e2k")]
        public void ExportImportsBackToTheSameModel(string file)
        {
            EtabsConvertService svc = Import(Data(file));
            string err = null;
            Assert.True(svc.ExportModel(temp, ref err));
            // Describe is run again after the export, which checks that writing the file leaves
            // the in-memory model unchanged.
            Assert.Equal(Expected, Describe(svc));
            // Trace: stories are written top first. 3F and 2F each get HEIGHT 4 (8−4 and 4−0), and
            // the bottom story 1F gets ELEV 0 instead of a height.
            Assert.Contains("$ STORIES - IN SEQUENCE FROM TOP\r\n  STORY \"3F\"  HEIGHT 4  MASTERSTORY \"Yes\"\r\n  STORY \"2F\"  HEIGHT 4  MASTERSTORY \"Yes\"\r\n  STORY \"1F\"  ELEV 0\r\n", File.ReadAllText(temp));
            // The LIVE CONMOMENT row, with value 5 at distance 0.25, is written as a POINTM load
            // in direction "2".
            Assert.Contains("TYPE \"POINTM\"  DIR \"2\"  LC \"LIVE\"  MVAL 5  RDIST 0.25\r\n", File.ReadAllText(temp));
            Assert.Equal(Expected, Describe(Import(temp)));
        }

        // A line element whose section is not found is skipped; being the last element, it still
        // lets the connectivities and assigns be written.
        [Fact]
        public void ExportWritesTheElementsWhenTheLastHasNoSection()
        {
            EtabsConvertService svc = Import(Data("model.e2k"));
            ((ElementConverter)svc.FindConvert("ELEMENT")).Add(new Element(7, ElementType.BEAM, 1, 99, 6, 7, 0));
            string err = null;
            Assert.True(svc.ExportModel(temp, ref err));
            // Finding the area-assign section shows that the writer kept going after skipping the
            // added element.
            Assert.Contains("$ AREA ASSIGNS\r\n  AREAASSIGN  \"6\"", File.ReadAllText(temp));
        }

        [Fact]
        public void MissingFileReturnsFalse()
        {
            string err = null;
            // Nothing has been written to temp yet, so the path names no file.
            Assert.False(new EtabsConvertService().ImportModel(temp, ref err));
        }
    }
}
