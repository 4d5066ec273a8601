using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Norbevia.Convert.Etabs;
using Norbevia.DataBase.Jalnodex;
using Xunit;

// The converters share static lookup tables, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Norbevia.Convert.Etabs.Tests
{
    public class EtabsConvertServiceTests : IDisposable
    {
        private static readonly string Model = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "model.e2k");
        private readonly string temp = Path.Combine(Path.GetTempPath(), "e2k-" + Guid.NewGuid().ToString("N") + ".e2k");

        public void Dispose() { File.Delete(temp); }

        private static EtabsConvertService Import(string file)
        {
            var svc = new EtabsConvertService();
            string err = null;
            Assert.True(svc.ImportModel(file, ref err), err);
            return svc;
        }

        private static IEnumerable<T> All<T>(EtabsConvertService s, string key)
        {
            IEnumerator it = s.FindConvert(key).GetValuesEnumerator();
            while (it.MoveNext()) yield return (T)it.Current;
        }

        /// <summary>
        /// The model as text, one line per object. Names are left out: the writer names sections
        /// and shells by ID and shape and gives them the first material.
        /// </summary>
        private static List<string> Describe(EtabsConvertService s)
        {
            var d = new List<string>();
            d.AddRange(All<Story>(s, "STORY").Select(t => FormattableString.Invariant($"story {t.ID} {t.name} {t.elevation}")));
            d.AddRange(All<Node>(s, "NODE").Select(n => FormattableString.Invariant($"node {n.ID} {n.X} {n.Y} {n.Z}")));
            d.AddRange(((NodeConverter)s.FindConvert("NODE")).m_ConstraintList.Keys.Cast<Constraint>().Select(c => $"support {c.nNodeK} {c.strConst}"));
            d.AddRange(All<Material>(s, "MATERIAL").Select(m => FormattableString.Invariant($"mat {m.ID} {m.strName} {m.matType} {m.m_Mat1.strDBName} {m.m_Mat1.dElast} {m.m_Mat1.dPoisn}")));
            d.AddRange(All<Section>(s, "SECTION").Select(c => FormattableString.Invariant($"sect {c.ID} {c.strShape} {string.Join(",", c.m_Sect1.dSize.Take(4))}")));
            d.AddRange(All<Thickness>(s, "THICKNESS").Select(t => FormattableString.Invariant($"thick {t.ID} {t.dThickIn}")));
            d.AddRange(All<Element>(s, "ELEMENT").Select(e => $"elem {e.ID} {e.elementType} {string.Join(",", e.GetNodeList())} sect {e.proId}"));
            d.AddRange(All<STLDCase>(s, "LOADCASE").Select(c => $"case {c.strName} {c.nType}"));
            d.AddRange(All<ConLoad>(s, "POINTLOAD").Select(l => FormattableString.Invariant($"nodal {l.nNodeK} {l.strGroup} {l.dFx} {l.dFy} {l.dFz}")));
            d.AddRange(All<BeamLoad>(s, "LINELOAD").Select(l => FormattableString.Invariant($"beam {l.nElemK} {l.strDesc} {l.nType} {l.strDir} {l.dVal1}/{l.dVal2}")));
            d.AddRange(All<Pressure>(s, "AREALOAD").Select(l => FormattableString.Invariant($"area {l.nElemK} {l.strGroup} {l.strDir} {l.dPU}")));
            return d;
        }

        private static readonly string[] Expected =
        {
            "story 1 1F 0", "story 2 2F 3",
            "node 1 0 0 0", "node 2 0 0 3", "node 3 4 0 3", "node 4 4 4 3", "node 5 0 4 3",
            "support 1 111111",
            "mat 1 ST STEEL Q345 200000000 0.3", "mat 2 C30 CONC C30 30000000 0.2",
            "sect 1 H 0.3,0.15,0.006,0.01", "sect 2 SB 0.5,0.3,0,0",
            "thick 1 0.12",
            "elem 1 BEAM 1,2 sect 2", "elem 2 BEAM 2,3 sect 1", "elem 3 FLOOR 2,3,4,5 sect 1",
            "case DEAD D", "case LIVE L",
            "nodal 4 LIVE 0 0 -10",
            "beam 2 DEAD UNILOAD GZ -5/-5",
            "area 3 LIVE GZ -2",
        };

        [Fact]
        public void ImportReadsEverySectionUpToTheLast()
        {
            EtabsConvertService svc = Import(Model);
            Assert.Equal(Expected, Describe(svc));

            Assert.Equal(new[] { "level2", "level1" }, svc.GetJalnodexStorys(out Dictionary<string, double> levels));
            Assert.Equal(3, levels["level2"]);
        }

        [Fact]
        public void ExportImportsBackToTheSameModel()
        {
            EtabsConvertService svc = Import(Model);
            string err = null;
            Assert.True(svc.ExportModel(temp, ref err));
            Assert.Contains("$ STORIES - IN SEQUENCE FROM TOP\r\n  STORY \"2F\"  HEIGHT 3  MASTERSTORY \"Yes\"\r\n  STORY \"1F\"  ELEV 0\r\n", File.ReadAllText(temp));
            Assert.Equal(Expected, Describe(Import(temp)));
        }

        [Fact]
        public void MissingFileReturnsFalse()
        {
            string err = null;
            Assert.False(new EtabsConvertService().ImportModel(temp, ref err));
        }
    }
}
