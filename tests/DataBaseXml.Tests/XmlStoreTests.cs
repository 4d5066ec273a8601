/*
 * Tests the XML-backed section and material catalogues and the branch link store. Each test
 * instance gets a fresh temp folder, created in the constructor and deleted with its contents in
 * Dispose. SectionDBMgr and BranchLinkMgr are used through their shared INST instances, so a path
 * set by one test stays set for later ones, and each section test sets its path before use.
 */
using System;
using System.Collections.Generic;
using System.IO;
using DataBaseXml;
using norbevia.util;
using Xunit;

namespace DataBaseXml.Tests
{
    public class XmlStoreTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "dbx-" + Guid.NewGuid().ToString("N"));

        public XmlStoreTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        [Fact]
        public void ShippedCatalogueGivesTheSizesOfASection()
        {
            // Points the shared manager at the catalogue file whose path AppPathService gives.
            Assert.True(SectionDBMgr.INST.SetXmlFilePath(AppPathService.INST.DataSectionXmlPath));
            var data = new SectionData();
            Assert.True(SectionDBMgr.INST.GetData("HN300x150x6.5/9", ref data));
            Assert.Equal(new[] { "STEEL", "H", "GB-YB05" }, new[] { data.sSectType, data.sShape, data.sCodeName });
            // Each section has ten sizes; unused ones are 0.
            Assert.Equal(new double[] { 300, 150, 6.5, 9, 150, 9, 13, 0, 0, 0 }, data.dSizeList);

            Assert.False(SectionDBMgr.INST.GetData("NOPE", ref data));
            // A failed lookup leaves ten zero sizes in data.
            Assert.Equal(new double[10], data.dSizeList);
        }

        [Fact]
        public void SectionsAreAddedFoundAndDeleted()
        {
            string file = Path.Combine(dir, "SectionDB.xml");
            // The .txt path is refused, while the .xml path is accepted even though the file does
            // not exist yet.
            Assert.False(SectionDBMgr.INST.SetXmlFilePath(Path.Combine(dir, "SectionDB.txt")));
            Assert.True(SectionDBMgr.INST.SetXmlFilePath(file));
            // Deleting from the empty store finds nothing.
            Assert.False(SectionDBMgr.INST.DeleteData("P1"));

            var pipe = new SectionData();
            pipe.SetData("STEEL", "P", "GB", "P1", new double[] { 159, 6, 0, 0, 0, 0, 0, 0, 0, 0 });
            Assert.True(SectionDBMgr.INST.SetData(pipe));
            pipe.dSizeList[1] = 8;
            // Saving again under the name P1 replaces the entry, as the 8 read back at 710 shows.
            Assert.True(SectionDBMgr.INST.SetData(pipe));

            var found = new SectionData();
            Assert.True(SectionDBMgr.INST.GetData("P1", ref found));
            Assert.Equal(8, found.dSizeList[1]);
            Assert.True(SectionDBMgr.INST.DeleteData("P1"));
            Assert.False(SectionDBMgr.INST.GetData("P1", ref found));
        }

        [Fact]
        public void MaterialsAreAddedFoundAndDeleted()
        {
            string file = Path.Combine(dir, "MaterialDB.xml");
            // Seeds the file with the two types RC and USER and no materials.
            File.WriteAllText(file, "<ArrayOfMaterialDB><MaterialDB Type=\"RC\" /><MaterialDB Type=\"USER\" /></ArrayOfMaterialDB>");
            var mgr = new MaterialDBMgr();
            Assert.True(mgr.SetXmlFilePath(file));
            // Creating a second manager does not change mgr's path.
            new MaterialDBMgr();                       // another manager keeps its own default path

            var c30 = new MaterialData();
            c30.SetData("RC", "GB10", "C30", 0, 0, 3e7, 0.2, 25, 1e-5, 0.05, 0);
            var user = new MaterialData();
            user.SetData("USER", "", "M1", 0, 0, 2e8, 0.3, 78.5, 1.2e-5, 0.02, 0);
            Assert.True(mgr.SetData(c30));
            Assert.True(mgr.SetData(user));
            c30.sType = "STL";
            // STL is not one of the types in the file, so the save is refused.
            Assert.False(mgr.SetData(c30));

            var found = new MaterialData();
            // A material is looked up by type, code and name.
            Assert.True(mgr.GetData("RC", "GB10", "C30", ref found));
            Assert.Equal(3e7, found.dElast);
            var all = new List<MaterialData>();
            Assert.True(mgr.GetData(ref all));
            // All materials come back in the order they were saved.
            Assert.Equal(new[] { "C30", "M1" }, all.ConvertAll(m => m.sDBName));

            Assert.True(mgr.DeleteData("RC", "GB10", "C30"));
            Assert.False(mgr.GetData("RC", "GB10", "C30", ref found));
            Assert.True(mgr.DeleteData("USER", "M1"));
            // USER materials are deleted by type and name; a second delete finds nothing.
            Assert.False(mgr.DeleteData("USER", "M1"));
        }

        [Fact]
        public void BranchLinksAreSavedAndLoaded()
        {
            string linkFile = AppPathService.INST.PdmsBranchLinkFile;
            // The link file's folder is created before SaveData.
            Directory.CreateDirectory(Path.GetDirectoryName(linkFile));
            BranchLinkMgr.INST.ElemLinkMap = new Dictionary<string, List<LinkData>>
            {
                ["/B1"] = new List<LinkData> { new LinkData { nodeRefNo = "=1/2", belongBranch = "/B1", IsHead = true }, new LinkData { nodeRefNo = "=1/3", belongBranch = "/B1" } },
                ["/B2"] = new List<LinkData>(),
            };
            BranchLinkMgr.INST.SaveData();
            // Added after saving, so LoadData drops it when it reloads the map from the file.
            BranchLinkMgr.INST.ElemLinkMap["/B3"] = new List<LinkData>();
            BranchLinkMgr.INST.LoadData();
            // The file is deleted before the assertions so it is gone even if one fails.
            File.Delete(linkFile);

            var map = BranchLinkMgr.INST.ElemLinkMap;
            // Keys come back in the order they were saved.
            Assert.Equal(new[] { "/B1", "/B2" }, map.Keys);
            // The second link was saved without setting IsHead and reads back false.
            Assert.Equal(new[] { true, false }, map["/B1"].ConvertAll(l => l.IsHead));
            Assert.Equal("=1/3", map["/B1"][1].nodeRefNo);
            Assert.Empty(map["/B2"]);
        }
    }
}
