/*
 * Exercises JalnodexConvertService, which reads and writes jalnodex model text, on the model file
 * placed under the test's base directory. Import writes text to a temp file and loads it into a
 * new service for version 8.9.0, KN and a chosen length unit. Export writes the service's pools to
 * another temp file and returns that text, so most tests go text to service to text and compare
 * the results. Unit conversion, the version-dependent thickness layout, culture, reference
 * records, and single block converters from JalnodexConvertBuilder are each checked in their own
 * test.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Norbevia.DataBase.Jalnodex;
using Xunit;

namespace norbevia.convert.jalnodex.Tests
{
    /// <summary>
    /// The model text through JalnodexConvertService, on tests/data/jalnodex/model.jalnodex. One
    /// class, so the tests run one after another: the unit managers and the file version are
    /// shared by the whole process.
    /// </summary>
    public class JalnodexModelTests
    {
        /// <summary>
        /// Read once, when the class is first used.
        /// </summary>
        private static readonly string ModelText =
            File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "jalnodex", "model.jalnodex"));

        private static JalnodexConvertService Import(string text, string lengthUnit = "m")
        {
            // Every call builds a fresh service, so pools never carry over between imports.
            JalnodexConvertService service = new JalnodexConvertService("8.9.0", "KN", lengthUnit);
            // ImportModel returns false for a refused file, for example one without *VERSION or
            // *UNIT, and the import fails here.
            Assert.True(service.ImportModel(WriteTemp(text)));
            return service;
        }

        private static string WriteTemp(string text)
        {
            // GetTempFileName creates an empty file and returns its path, which WriteAllText then
            // overwrites.
            string path = Path.GetTempFileName();
            File.WriteAllText(path, text);
            return path;
        }

        private static string Export(JalnodexConvertService service)
        {
            string path = Path.GetTempFileName();
            service.ExportModel(path);
            return File.ReadAllText(path);
        }

        [Fact]
        public void ImportReadsEveryBlock()
        {
            JalnodexConvertService model = Import(ModelText);

            // The counts follow the order of the getters: grid lines, nodes, elements, materials,
            // thicknesses, rigid links, releases, load cases, stories, load masses and
            // combinations.
            Assert.Equal(new[] { 1, 3, 2, 2, 1, 1, 1, 2, 1, 1, 1 }, new[] {
                model.GetGridLinePool().Count, model.GetNodePool().Count, model.GetElementPool().Count,
                model.GetMatlPool().Count, model.GetThicknessPool().Count, model.GetRigidlinkPool().Count,
                model.GetFrameRLSPool().Count, model.GetSTLDCasePool().Count, model.GetStoryPool().Count,
                model.GetLoadMassPool().Count, model.GetLoadCombPool().Count });
            // In m, node 2 keeps Z 3.5; the next test gets 3500 from the same file in mm.
            Assert.Equal(3.5, model.FindNode(2).Z);
            Assert.Equal(90, model.FindElement(2).angle);
            Assert.Equal("GB10(RC)", model.FindMatl(1).m_Mat1.strCodeName);
            Assert.Equal(2.06e8, model.FindMatl(2).m_Mat1.dElast);
            // The sub-nodes of rigid link 2 are held as an ArrayList of ints.
            Assert.Equal(new ArrayList { 3 }, model.FindRigidlink(2).lstSubNodeK);
            Assert.Equal("G1", ((GridLine)model.GetGridLinePool().Keys[0]).strName);
            Assert.Equal(new[] { 1.35, 1.4 }, ((LoadComb)model.GetLoadCombPool().Keys[0]).dFactor);
            Assert.Equal(new[] { "DL", "LL" }, ((LoadMass)model.GetLoadMassPool().Keys[0]).caseName);
            Assert.Equal(-10, model.GetConLoadMap()["DL"].Single().dFz);
            Assert.Equal(-5, model.GetBeamLoadMap()["DL"].Single().dVal2);
            Assert.Equal(new object[] { "Demo", "R2", 20.0, true },
                new object[] { model.ProjectName, model.ProjectVersion, model.InitTemperature, model.IsPanelZone });
        }

        [Fact]
        public void ImportConvertsToTheServiceUnitsOnce()
        {
            // In mm, Z 3.5 becomes 3500, thickness 0.2 becomes 200, and the beam load of -5
            // becomes -0.005, because a per-metre value is divided by 1000.
            JalnodexConvertService model = Import(ModelText, "mm");
            Assert.Equal(3500, model.FindNode(2).Z, 9);
            Assert.Equal(200, model.FindThickness(1).dThickIn, 9);
            Assert.Equal(-0.005, model.GetBeamLoadMap()["DL"][0].dVal1, 12);

            // The export is in mm already: read back in mm, nothing is converted again.
            JalnodexConvertService again = Import(Export(model), "mm");
            Assert.Equal(3500, again.FindNode(2).Z, 9);
            Assert.Equal(6000.0, (double)((GridLine)again.GetGridLinePool().Keys[0]).xlist[1], 9);
        }

        // A caller adds objects in its own units (InitialSrcUnit): each export writes them in the
        // service's units and leaves the stored model as it was.
        [Fact]
        public void ExportConvertsTheCallersUnitsEveryTime()
        {
            JalnodexConvertService model = new JalnodexConvertService("8.9.0", "KN", "mm");
            // The service stores mm, while InitialSrcUnit declares the values added below as KN
            // and M.
            model.InitialSrcUnit("KN", "M");
            model.AddNode(1, 0, 0, 3.5);
            model.AddStory("1F", 3.5, true);
            model.AddLoadMass(new LoadMass { caseName = new[] { "DL" }, FactorValue = new[] { 1.0 }, dGrav = 9.806 });
            model.AddFloorLoadType("F1", "", "DL", -2, false, "", 0, false, "", 0, false, "", 0, false);
            model.AddFrameRLS(1, true, "000011", 0, 0, 0, 0, 2, 3, "000000", 0, 0, 0, 0, 0, 0, "");
            model.AddSTLDCase("DL", LoadCaseType.D, "dead load");
            model.AddPressure(model.FindSTLDCase("DL"), new Pressure { nElemK = 1, strCmd = "PRES", strEtyp = "PLATE", strLType = "FACE", strDir = "GZ", dPU = -2 });
            string text = Export(model);

            // Node Z 3.5 is exported as 3500. The frame release values 2 and 3 are exported as
            // 2000 and 3000.
            Assert.Contains("   1,  0,  0,  3500\n", text);
            Assert.Contains("   1,  YES,  000011,  0,  0,  0,  0,  2000,  3000\n", text);
            // The pressure of -2 per square metre is exported as -2E-06 per square millimetre, a
            // division by 1000 squared.
            Assert.Contains("-2E-06", text);
            // A second export gives the same text, so the conversion is not applied to the stored
            // values.
            Assert.Equal(text, Export(model));
        }

        [Fact]
        public void ExportReadsBackAsTheSameModel()
        {
            JalnodexConvertService model = Import(ModelText);
            // The added plane-stress element is exported as a PLSTRS line with number 3.
            model.AddElement(ElementType.PLANE_STRESS, 1, 1, 1, 2, 3, 0, 0, 0);
            for (int node = 4; node <= 14; node++)
            {
                model.AddRigidlink(1, node);    // eleven sub-nodes: the line goes on after ten
            }
            string text = Export(model);

            // The exported version line reads 8.3.6 even though the service was built with 8.9.0.
            Assert.Contains("*VERSION\n   8.3.6\n", text);
            Assert.Contains("*NODE  ; Nodes\n; iNO, X, Y, Z\n   1,  0,  0,  0\n   2,  0,  0,  3.5\n   3,  6,  0,  3.5\n", text);
            Assert.Contains("   1,  BEAM,  1,  1, 1, 2, 0, 1, 0, 0, NO\n   2,  BEAM,  2,  1, 2, 3, 90, 1, 0, 0, NO\n"
                + "   3,  PLSTRS,  1,  1, 1, 2, 3, 0, 0\n", text);
            Assert.Contains("1, CONC, C30, 0, 0, , C, NO, 0.05, 1, GB10(RC),  ,C30\n"
                + "2, STEEL, Q345, 0, 0, , C, NO, 0.02, 2, 206000000 , 0.3, 1.2E-05, 78.5,8\n", text);
            Assert.Contains("*STLDCASE  ; Static Load Cases\n; LCNAME, LCTYPE, DESC\n DL,  D,  dead load\n LL,  L,  live load\n", text);

            // Reading the export back and exporting again reproduces the text exactly.
            JalnodexConvertService again = Import(text);
            Assert.Equal(text, Export(again));

            // A decimal-comma culture writes the same text.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            // de-DE uses a decimal comma, yet the text still matches, so both write and read keep
            // the dot in values such as 3.5.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                Assert.Equal(text, Export(Import(text)));
            }
            finally
            {
                // Restored in finally so that later tests run in the original culture even if the
                // assert fails.
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void RefRecordsReadBackOntoTheImportedModel()
        {
            // Clears the shared RefRecordService so records left by other tests do not mix in.
            RefRecordService.INST.Clear();
            JalnodexConvertService model = Import(ModelText);
            model.FindMatl(2).ForeignID = "host-Q345";
            Element beam = model.FindElement(1);
            beam.JustLine = "TOP";
            beam.StartOffset[2] = -0.1;
            beam.EndOffset[0] = -0.25;
            // A host's link whose ID is not its main node comes back by the main node the file carries.
            model.AddRigidlink(new Rigidlink(0, 2) { nMainNodeK = 1, ForeignID = "host-link" });
            // CheckExportRefRecords records the foreign IDs and offsets before the export;
            // CheckImportRefRecords on the re-imported service puts them back.
            model.CheckExportRefRecords();

            JalnodexConvertService again = Import(Export(model));
            again.CheckImportRefRecords();
            Assert.Equal("host-Q345", again.FindMatl(2).ForeignID);
            // The link added under ID 0 comes back under its main node, 1.
            Assert.Equal("host-link", again.FindRigidlink(1).ForeignID);
            Assert.Equal(new[] { 0, 0, -0.1 }, again.FindElement(1).StartOffset);
            Assert.Equal(new[] { -0.25, 0, 0 }, again.FindElement(1).EndOffset);
        }

        [Theory]
        [InlineData("8.9.0", "1, VALUE, 1, YES, 0.2, 0, NO, 0, 0")]
        [InlineData("8.3.6", "1, VALUE, YES, 0.2, 0, NO, 0, 0")]
        public void ThicknessLayoutFollowsTheVersion(string version, string line)
        {
            // Swaps both the version and the thickness line; the 8.3.6 layout lacks the third
            // field, 1.
            JalnodexConvertService model = Import(ModelText.Replace("8.9.0", version)
                .Replace("1, VALUE, 1, YES, 0.2, 0, NO, 0, 0", line));
            Thickness thickness = model.FindThickness(1);
            Assert.True(thickness.bSame);
            Assert.Equal(0.2, thickness.dThickIn);
        }

        [Theory]
        [InlineData("*UNIT")]
        [InlineData("*VERSION")]
        public void ImportRefusesAFileWithoutVersionOrUnit(string block)
        {
            JalnodexConvertService model = new JalnodexConvertService("8.9.0", "KN", "m");
            // Turning the block keyword into ";" makes the line a comment, like the "; iNO, X, Y,
            // Z" header lines, so the block is no longer seen.
            Assert.False(model.ImportModel(WriteTemp(ModelText.Replace(block, ";"))));
            // A refused file leaves the pools empty rather than partly filled.
            Assert.Empty(model.GetNodePool());
        }

        [Fact]
        public void MemberReadsBackEveryElement()
        {
            // A member with three elements; the test name points at every element coming back
            // after a write and a read.
            Member member = new Member(1);
            member.AddElemK(5);
            member.AddElemK(6);
            member.AddElemK(7);
            INorbeviaConverter written = JalnodexConvertBuilder.INST.Create("*MEMBER");
            written.AddData(member);
            StringBuilder text = new StringBuilder();
            written.ExportModel(ref text);

            // Splits on \n only. ImportModel takes the lines by ref and starts at index 0.
            List<string> lines = text.ToString().Split('\n').ToList();
            INorbeviaConverter read = JalnodexConvertBuilder.INST.Create("*MEMBER");
            read.ImportModel(ref lines, 0);
            Assert.Equal(new ArrayList { 5, 6, 7 }, ((Member)read.FindData(1)).lstElemK);
        }

        [Fact]
        public void LoadCombRatiosReadBack()
        {
            PDMS_LoadRatioData ratios = new PDMS_LoadRatioData();
            // The two ratios use different case and ratio types, so each must read back in its own
            // slot.
            ratios.SetRatio(1.35, PDMS_LoadCaseType.PL_DL, PDMS_RatioType.e_Combin);
            ratios.SetRatio(0.7, PDMS_LoadCaseType.PL_EZ, PDMS_RatioType.e_Quake);
            string path = Path.GetTempFileName();
            Assert.True(PDMSLoadService.INST.WriteLoadCombRatio(ratios, path));

            PDMS_LoadRatioData read = new PDMS_LoadRatioData();
            // Reads into a fresh object, so both values can only come from the file.
            Assert.True(PDMSLoadService.INST.ReadLoadCombRatio(read, path));
            Assert.Equal(1.35, read.GetLoadCase(PDMS_LoadCaseType.PL_DL).GetRatio(PDMS_RatioType.e_Combin));
            Assert.Equal(0.7, read.GetLoadCase(PDMS_LoadCaseType.PL_EZ).GetRatio(PDMS_RatioType.e_Quake));
        }
    }
}
