/*
 * Round-trips the norbevia.convert record and map services through files in a fresh temporary
 * folder. RefRecordService keeps reference pools per command, with sub-pools under a parent
 * record; it saves them as numbered versions per date and loads a version back. The map services
 * keep a name map and a database of materials, sections or thicknesses, each saved and reloaded
 * separately. These services are process-wide singletons, so each test first points their file
 * paths into its own folder.
 */
using System;
using System.IO;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using norbevia.util;
using Xunit;

// Mono can crash when test classes load the same assemblies on several threads at once, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace norbevia.convert.Tests
{
    /// <summary>
    /// Path is a unique name under the system temp folder. TempFolder does not create the folder;
    /// the services create it when they save. Dispose deletes it with its contents only if it
    /// exists.
    /// </summary>
    public class TempFolder : IDisposable
    {
        public readonly string Path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "nbt-" + Guid.NewGuid().ToString("N"));
        public string File(string name) { return System.IO.Path.Combine(Path, name); }
        public void Dispose() { if (Directory.Exists(Path)) Directory.Delete(Path, true); }
    }

    /// <summary>
    /// The TempFolder comes from IClassFixture, so both tests share one folder, and
    /// RefRecordService.INST keeps whatever state the other test left.
    /// </summary>
    public class RefRecordTests : IClassFixture<TempFolder>
    {
        private readonly TempFolder temp;
        public RefRecordTests(TempFolder temp) { this.temp = temp; }

        [Fact]
        public void SavedVersionLoadsBackWithItsSubPools()
        {
            RefRecordService svc = RefRecordService.INST;
            svc.RecordPath = temp.Path;
            // Pools made in JalnodexCommand order, the order a load rebuilds them in.
            svc.FindRecordPool("*NODE").AddData("1", "N-1");
            svc.FindSubRecordPool("*STLDCASE", "LL", "*CONLOAD").AddData("7", "P-7", "GX");
            svc.FindSubRecordPool("*STLDCASE", "DL", "*CONLOAD").AddData("3", "P-3", "GZ");
            // Record 3 of the DL load-case sub-pool gets its own *NODE sub-pool, which gives a
            // third level.
            svc.FindSubRecordPool("*STLDCASE", "DL", "*CONLOAD").FindSubPool("3", "*NODE").AddData("9", "deep");
            svc.FindRecordPool("*CONLOAD").AddData("3", "top");

            // Version names are a date followed by v and a counter. The first save of the day is
            // v1, and the next name on the same date is v2.
            string version = svc.CreateNewRecordVersion();
            Assert.Matches(@"^\d{4}-\d\d-\d\d-v1$", version);
            Assert.True(svc.SaveRefRecordPool(version));
            // Clear empties only the pools in memory, which the miss on node 1 confirms before the
            // load.
            svc.Clear();
            Assert.False(svc.FindRecordPool("*NODE").ExitData("1"));
            Assert.True(svc.LoadRefRecordPool(version));

            RefRecord rec = null;
            Assert.True(svc.FindRecordPool("*NODE").FindData("1", ref rec));
            Assert.Equal("N-1", rec.AppRef);
            Assert.True(svc.FindRecordPool("*CONLOAD").FindData("3", ref rec));
            Assert.Equal("top", rec.AppRef);
            IRefRecordPool loads = svc.FindSubRecordPool("*STLDCASE", "DL", "*CONLOAD");
            Assert.True(loads.FindData("3", ref rec));
            Assert.Equal(new[] { "P-3", "GZ" }, new[] { rec.AppRef, rec.ForeignRef });
            Assert.True(loads.FindSubPool("3", "*NODE").ExitData("9"));
            // Only record 3 sits in the DL sub-pool; the LL record 7 stays in its own sub-pool.
            Assert.Single(loads.DataPool);
            Assert.Contains(version, svc.VersionNames);
            string again = svc.CreateNewRecordVersion();
            Assert.Equal(version.Replace("v1", "v2"), again);
            Assert.True(svc.SaveRefRecordPool(again));
            // Saving unchanged pools under the second version produces identical .rcd text.
            Assert.Equal(File.ReadAllText(temp.File(version + ".rcd")), File.ReadAllText(temp.File(again + ".rcd")));

            // Clearing the backups keeps the folder, so the next save still lands.
            svc.ClearAllBackupFile();
            Assert.Empty(svc.VersionNames);
            Assert.True(svc.SaveRefRecordPool(version));
        }

        [Fact]
        public void MissesLeaveTheRecordAndMissingVersionsFail()
        {
            var pool = new RefRecordPool { Command = "*NODE" };
            Assert.True(pool.AddData("1", "A"));
            // A duplicate key is refused and the first value is kept.
            Assert.False(pool.AddData("1", "B"));
            RefRecord rec = null;
            Assert.True(pool.FindData("1", ref rec));
            RefRecord kept = rec;
            // A miss returns false and leaves the ref argument holding the earlier record.
            Assert.False(pool.FindData("2", ref rec));
            Assert.Same(kept, rec);
            Assert.Equal("A", rec.AppRef);

            RefRecordService.INST.RecordPath = temp.Path;
            // Loading a version with no file returns false instead of throwing.
            Assert.False(RefRecordService.INST.LoadRefRecordPool("no-such-version"));
        }
    }

    /// <summary>
    /// xUnit builds a new instance for each fact, so every test gets its own folder. Dispose resets
    /// AppPath and then deletes the folder.
    /// </summary>
    public class MapServiceTests : IDisposable
    {
        private readonly TempFolder temp = new TempFolder();
        /// <summary>
        /// AppPath ends with a separator, and the material database is saved under
        /// AppPath/Data/NorbeviaMaterial.xml, as the test checks.
        /// </summary>
        public MapServiceTests() { AppPathService.INST.AppPath = temp.Path + System.IO.Path.DirectorySeparatorChar; }
        public void Dispose() { AppPathService.INST.AppPath = null; temp.Dispose(); }

        [Fact]
        public void MaterialMapAndDbRoundTrip()
        {
            MapMaterialService svc = MapMaterialService.INST;
            svc.MapFileName = temp.File("S2kMaterial.map");
            // Loading before any file exists leaves the maps and database empty, so lookups give
            // false or "".
            svc.LoadNameMap();
            svc.LoadNorbeviaDataDB();
            Assert.False(svc.ExitDataDB("C30"));
            Assert.Equal("", svc.FindNorbeviaName("CONC30"));

            svc.AddDataDB(new Material(7, MaterialType.CONC, "C30", 0, 0, false, "GB10(RC)", "C30"));
            svc.AddNameMap("CONC30", "C30");
            svc.SaveNorbeviaDataDB();
            svc.SaveNameMap();
            Assert.True(File.Exists(System.IO.Path.Combine(temp.Path, "Data", "NorbeviaMaterial.xml")));
            // The X mapping exists only in memory; reloading from the saved file drops it.
            svc.AddNameMap("X", "Y");
            svc.LoadNameMap();
            svc.LoadNorbeviaDataDB();

            Assert.Equal("", svc.FindNorbeviaName("X"));
            Material found = svc.FindDataByMapName("CONC30");
            // The stored material comes back with ID 0, not the 7 it was created with.
            Assert.Equal(new object[] { "C30", "GB10(RC)", 0, MaterialType.CONC }, new object[] { found.strName, found.m_Mat1.strCodeName, found.ID, found.matType });
            // GetNorbeviaMaps is keyed by the norbevia name and gives the map name.
            Assert.Equal("CONC30", svc.GetNorbeviaMaps()["C30"]);
            Assert.Null(svc.FindDataByMapName("CONC40"));
        }

        [Fact]
        public void SectionNamesAreMappedPerElementType()
        {
            MapSectionService svc = MapSectionService.INST;
            svc.MapFileName = temp.File("S2kSection.map");
            svc.LoadNameMap();
            svc.LoadNorbeviaDataDB();
            Assert.Empty(svc.GetNorbeviaMaps());

            var sect = new Section(3, SectionType.DBUSER, "H300", "CC", false, "H", "GB-YB05", "HN300x150x6.5/9");
            sect.m_Sect1.dSize[0] = 0.3;
            svc.AddDataDB(sect);
            // The same map name B1 points to a different norbevia name for each element type.
            svc.AddNameMap("B1", "H300", ElementType.BEAM);
            svc.AddNameMap("B1", "H400", ElementType.COLUMN);
            svc.SaveNorbeviaDataDB();
            svc.SaveNameMap();
            svc.LoadNorbeviaDataDB();
            svc.LoadNameMap();

            Assert.Equal("H300", svc.FindNorbeviaName("B1", ElementType.BEAM));
            Assert.Equal("H400", svc.FindNorbeviaName("B1", ElementType.COLUMN));
            // General resolves to the BEAM entry, and UNDEFINED still finds B1 from H400.
            Assert.Equal("H300", svc.FindNorbeviaName("B1", ElementType.General));
            Assert.Equal("B1", svc.FindMapName("H400", ElementType.UNDEFINED));
            Section found = svc.FindDataByNorbeviaName("H300");
            Assert.Equal(new object[] { "H", "HN300x150x6.5/9", 0.3 }, new object[] { found.strShape, found.m_Sect1.strName, found.m_Sect1.dSize[0] });
            // Changing the returned section does not change what a later lookup returns.
            found.strShape = "B";
            Assert.Equal("H", svc.FindDataByMapName("B1").strShape);
        }

        [Fact]
        public void ThicknessesKeepSlabsAndWallsApart()
        {
            MapThicknessService svc = MapThicknessService.INST;
            svc.SlabMapFileName = temp.File("slab.map");
            svc.WallMapFileName = temp.File("wall.map");
            svc.LoadNameMap();
            svc.LoadNorbeviaDataDB();
            // The last argument chooses the slab map (true) or the wall map (false); each has its
            // own file.
            Assert.False(svc.ExitDataDB("Thick:0.2", true));

            svc.AddDataDB("Thick:0.2", new Thickness(1, "THICK", true, 0.2, 0), true);
            svc.AddNameMap("SL200", "Thick:0.2", true);
            svc.SaveNorbeviaDataDB();
            svc.SaveNameMap();
            svc.LoadNorbeviaDataDB();
            svc.LoadNameMap();

            Assert.True(svc.ExitDataDB("Thick:0.2", true));
            // The same key saved for slabs is not found among walls.
            Assert.False(svc.ExitDataDB("Thick:0.2", false));
            Assert.Equal("SL200", svc.FindMapName("Thick:0.2", true));
            Assert.Equal("", svc.FindMapName("Thick:0.2", false));
        }
    }
}
