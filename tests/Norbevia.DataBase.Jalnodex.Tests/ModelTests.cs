/*
 * Checks the in-memory model types. NorbeviaDataPool is a store sorted by ID that finds records by
 * their own comparison (coordinates, type and node list, DOF and sub-nodes) rather than by object
 * identity or the value passed to Add. Other tests pin the CompareTo results of load combinations,
 * offsets and load-to-mass settings, the enum names that get written, and the singleton unit
 * converter. Every test builds its own objects, except UnitTests, which changes the shared
 * geometry unit manager and sets it back to metres in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using Xunit;

// Mono can crash when test classes load the same assemblies on several threads at once, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Norbevia.DataBase.Jalnodex.Tests
{
    public class DataPoolTests
    {
        [Fact]
        public void PoolSortsNodesAndFindsThemByIdAndByValue()
        {
            var pool = new NorbeviaDataPool();
            foreach (var n in new[] { new Node(3, 6, 0, 3.5), new Node(1, 0, 0, 0), new Node(2, 0, 0, 3.5) })
                pool.Add(n, n.ID);

            // The nodes were added as 3, 1, 2 but the keys come back sorted by ID.
            Assert.Equal(new[] { 1, 2, 3 }, pool.Keys.Select(k => k.ID));
            // GetObjectByValue finds a record by the value it was stored with and returns null
            // when none matches.
            Assert.Equal(3.5, ((Node)pool.GetObjectByValue(2)).Z);
            Assert.Null(pool.GetObjectByValue(9));
            // Same ID and coordinates within 3 mm: the pool treats it as the same node.
            Assert.True(pool.ContainsKey(new Node(2, 0.001, 0, 3.5)));
            // 0.01 m is 10 mm, beyond the 3 mm tolerance, so this counts as another node.
            Assert.False(pool.ContainsKey(new Node(2, 0.01, 0, 3.5)));
        }

        [Fact]
        public void ElementIsFoundByItsNodesWhateverItsId()
        {
            var pool = new NorbeviaDataPool();
            var beam = new Element(5, ElementType.BEAM, 1, 2, 10, 11, 90);
            var plate = new Element(6, ElementType.PLATE, 1, 3, 10, 11, 12, 13, 1, 0);
            pool.Add(beam, beam.ID);
            pool.Add(plate, plate.ID);

            // The probe has ID 0 and its other numbers 0, but the same type and nodes 10 and 11,
            // so the indexer finds the beam and returns its stored value 5.
            Assert.Equal(5, pool[new Element(0, ElementType.BEAM, 0, 0, 10, 11, 0)]);
            // The same nodes in reverse order (11, 10) count as a different element.
            Assert.False(pool.ContainsKey(new Element(0, ElementType.BEAM, 0, 0, 11, 10, 0)));
            // The same nodes under TRUSS instead of BEAM do not match either.
            Assert.False(pool.ContainsKey(new Element(0, ElementType.TRUSS, 0, 0, 10, 11, 0)));
            // A new ID with the beam's type and nodes is still a duplicate key, so Add throws as a
            // dictionary does.
            Assert.Throws<ArgumentException>(() => pool.Add(new Element(7, ElementType.BEAM, 1, 2, 10, 11, 0), 7));
            Assert.True(beam.IsLineElem());
            Assert.False(plate.IsLineElem());
        }

        [Fact]
        public void RigidLinksAreFoundWhateverTheirSubNodes()
        {
            var pool = new NorbeviaDataPool();
            var links = new[] { new Rigidlink(1, new List<int> { 5, 6 }, "111111"), new Rigidlink(2, 7),
                new Rigidlink(3, new List<int> { 4, 6 }, "111111"), new Rigidlink(4, 8) };
            foreach (var link in links)
                pool.Add(link, link.ID);

            // Each link added is found again through its own comparison.
            Assert.All(links, link => Assert.True(pool.ContainsKey(link)));
            // The same DOF and sub-nodes under another main node: the pool takes it for the same link.
            Assert.True(pool.ContainsKey(new Rigidlink(9, 7)));
        }

        [Fact]
        public void RecordsWithoutTheirOwnCompareAreKeptApartById()
        {
            var pool = new NorbeviaDataPool();
            pool.Add(new Unit { ID = 1 }, 1);
            pool.Add(new Unit { ID = 2 }, 2);
            Assert.Equal(2, pool.Count);
            // The ID, not the value passed to Add, is the key, so a second ID 2 throws even under
            // value 3.
            Assert.Throws<ArgumentException>(() => pool.Add(new Unit { ID = 2 }, 3));
        }

        [Fact]
        public void TriangleStoredAsQuadListsEachNodeOnce()
        {
            // A triangle fills the four node slots by repeating its last node, 6.
            var tri = new Element(1, ElementType.PLATE, 1, 1, 4, 5, 6, 6, 1, 0);
            Assert.Equal(new[] { 4, 5, 6, 6 }, tri.GetNodeList());
            // GetNodeListPure drops the repeated slot.
            Assert.Equal(new[] { 4, 5, 6 }, tri.GetNodeListPure());
            tri.SetNodeIDbyNum(5, 9);
            // After SetNodeIDbyNum(5, 9) the element reports five nodes, though the triangle had
            // three distinct ones.
            Assert.Equal(5, tri.GetNodeCount());
        }
    }

    public class CompareTests
    {
        /// <summary>
        /// Builds a combination with one "ST" type and one case name L0, L1, … for each factor. A
        /// null factor array leaves all three arrays null.
        /// </summary>
        private static LoadComb Comb(params double[] factors)
        {
            return new LoadComb { strName = "C1", strAnaType = factors == null ? null : factors.Select(f => "ST").ToArray(),
                strCaseName = factors == null ? null : factors.Select((f, i) => "L" + i).ToArray(), dFactor = factors };
        }

        [Fact]
        public void CombinationsCompareTheirArrays()
        {
            // Arrays are compared element by element: (1.2, 1.4) against (1.2, 1.5) first differs
            // at index 1, and 1.4 < 1.5 gives a negative result. On an equal prefix the longer
            // array is greater, and a null array sorts before any array.
            Assert.Equal(0, Comb(1.2, 1.4).CompareTo(Comb(1.2, 1.4)));
            Assert.True(Comb(1.2, 1.4).CompareTo(Comb(1.2, 1.5)) < 0);
            Assert.True(Comb(1.2, 1.4).CompareTo(Comb(1.2)) > 0);
            Assert.True(Comb(null).CompareTo(Comb(1.2)) < 0);
            Assert.Equal(0, Comb(null).CompareTo(Comb(null)));
        }

        [Theory]
        [InlineData(0.1005, 0)]
        [InlineData(0.102, -1)]
        [InlineData(0.098, 1)]
        public void OffsetsWithinAMillimetreAreEqual(double other, int expected)
        {
            // With a 1 mm tolerance, 0.1005 is 0.5 mm off and counts as equal. 0.102 is 2 mm off
            // and greater, so the result is -1; 0.098 is 2 mm off and smaller, so the result is 1.
            Assert.Equal(expected, new Offset(1, 0.1, 0).CompareTo(new Offset(1, other, 0)));
        }

        [Fact]
        public void LoadToMassSettingsCountAsChanges()
        {
            // A factory, so each LoadMass is a fresh object and a change to one cannot leak into
            // the others.
            Func<LoadMass> mass = () => new LoadMass { caseName = new[] { "DL" }, FactorValue = new[] { 1.0 }, dGrav = 9.806 };
            Assert.Equal(0, mass().CompareTo(mass()));
            // Each of the six copies changes one setting, and every one of them must compare
            // unequal to the default.
            var changed = new[] { mass(), mass(), mass(), mass(), mass(), mass() };
            changed[0].strDir = "XYZ"; changed[1].bNodal = false; changed[2].bBeam = false;
            changed[3].bFloor = false; changed[4].bPres = false; changed[5].dGrav = 9.81;
            Assert.All(changed, m => Assert.NotEqual(0, m.CompareTo(mass())));
        }

        [Fact]
        public void TaperedSectionOffsetTakesEachEndsSize()
        {
            // Left top, from the edges: half the size at each end, averaged over the two ends.
            var sect = new Section(1, SectionType.TAPERED, "T1", "LT", false, "SB", 0.4, 0.2, 0, 0, 0);
            sect.m_Sect2.dSize[0] = 0.6;
            sect.m_Sect2.dSize[1] = 0.3;
            Assert.True(sect.GetOffset(out double dx, out double dy));
            Assert.Equal(0.25, dx, 10);
            Assert.Equal(-0.125, dy, 10);
        }
    }

    public class EnumTests
    {
        // The names the model file is written with (ToString) where other names share the value.
        [Theory]
        [InlineData(typeof(ElementType), "NONE,TENSTR,COMPTR,PLSTRS,BEAM,TRUSS,PLATE,WALL,STIFF_BEAM")]
        [InlineData(typeof(LoadType), "CONLOAD,CONMOMENT,UNILOAD,UNIMOMENT")]
        [InlineData(typeof(LoadCaseType), "D,L,W,E,S,T,USER,LR,RSV")]
        [InlineData(typeof(MaterialType), "STEEL,CONC,SRC,USER")]
        [InlineData(typeof(SectionType), "DBUSER,VALUE,SRC,COMBINED,TAPERED,BRACING")]
        [InlineData(typeof(LoadCombType), "GEN,STEEL,FDN,ADD,MIN,ABS,SRSS")]
        [InlineData(typeof(LoadCombActive), "INACTIVE,ACTIVE,SERVICE,STRENGTH")]
        public void CanonicalNamesAreWhatIsWritten(Type enumType, string names)
        {
            // Where names share a value, ToString returns one of them; this pins which one is
            // written to the model file.
            foreach (string name in names.Split(','))
                Assert.Equal(name, Enum.Parse(enumType, name).ToString());
        }

        [Fact]
        public void OtherNamesAreTheSameValues()
        {
            Assert.Equal(LoadType.CONLOAD, LoadType.POINT_LOAD);
            Assert.Equal(LoadType.UNILOAD, LoadType.BEAM);
            // GetTypeByString maps the file word "DEAD" to the D case type.
            Assert.Equal(LoadCaseType.D, STLDCase.GetTypeByString("DEAD"));
            Assert.Equal(MaterialType.CONC, MaterialType.CONCRETE);
            Assert.Equal(SectionType.DBUSER, SectionType.GENERAL);
            Assert.NotEqual(ElementType.BEAM, ElementType.STIFF_BEAM);
            // STIFF_BEAM is its own value, and it sorts below PLATE together with TENSION_ONLY.
            Assert.True(ElementType.STIFF_BEAM < ElementType.PLATE && ElementType.TENSION_ONLY < ElementType.PLATE);
        }
    }

    public class UnitTests
    {
        [Fact]
        public void GeometryUnitsConvertMetresToMillimetres()
        {
            // The geometry manager belongs to a singleton that other code shares, so the finally
            // block sets it back to m and KN.
            CUnitConvert geom = IUnitMgr.Instance().GeomUnitMgr;
            try
            {
                Assert.True(geom.Initial("m", "KN", "mm", "KN"));
                // From m to mm, 0.3 becomes 300.
                Assert.Equal(300, geom.ConvertLenth(0.3), 9);
                // An unknown unit returns false and leaves the earlier m-to-mm setting in force,
                // so 0.3 still gives 300.
                Assert.False(geom.Initial("yard", "KN", "m", "KN"));
                Assert.Equal(300, geom.ConvertLenth(0.3), 9);
            }
            finally
            {
                geom.Initial("m", "KN", "m", "KN");
            }
        }
    }
}
