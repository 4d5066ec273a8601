/*
 * Holds one structural model as a table of converters, one per file command such as *NODE or
 * *LOADCOMB, each owning a data pool, and moves the model between those pools and a
 * command-structured text file. ImportModel joins backslash-continued lines; ImportModelData then
 * reads version and unit, configures the unit managers, runs the converters in a fixed order and
 * reads the design-control blocks into the DGN properties. ExportModel writes a header, each
 * converter's block in a fixed order, then the design-control blocks. The unit managers are
 * reached through IUnitMgr.Instance(), so constructors and imports reconfigure shared state.
 * CheckImportRefRecords and CheckExportRefRecords map pooled objects to host references.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Text;
using System.Text.RegularExpressions;
using BELSAZO.Common.Geometry3D;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common.Types;
using System.IO;
using norbevia.util;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Every constructor runs the same sequence: assign destination units, InitialData,
    /// InitialConvertRules, InitialDgnData, then create the two domain dictionaries. Accessors
    /// index convertPool by literal command strings. A subclass that overrides InitialConvertRules
    /// must therefore register every command used by ExportModelData, ImportModelData and the
    /// helpers below, or those calls throw KeyNotFoundException.
    /// </summary>
    public class JalnodexConvertService
    {
        /// <summary>
        /// Only stored here. Import reads the version from the file and publishes it through the
        /// static AbsNorbeviaConverter.JalnodexVersion instead.
        /// </summary>
        private string jalnodexVersion;

        /// <summary>
        /// Destination force unit. Both unit managers convert into it, BuildJalnodexHead writes it
        /// into the exported header, and InitialSrcUnit passes it as the target again.
        /// </summary>
        public string strDes_Force;
        /// <summary>
        /// Destination length unit. Besides feeding the unit managers and the export header, it
        /// selects the story tolerance in GetStoryNodeMap and the factor in ConvertDesLengthUnitToM
        /// and ConvertDesLengthUnitToMM.
        /// </summary>
        public string strDes_Length;
        /// <summary>
        /// Length unit as split from the file's *UNIT line by ReadUnit, surrounding spaces
        /// included. It stays empty until a file with a unit line has been imported.
        /// </summary>
        public string strJalnodexUnitLength = "";

        /// <summary>
        /// Both maps are replaced with empty dictionaries each time InitialData runs.
        /// </summary>
        private Dictionary<int, List<int>> elementMap;
        private Dictionary<int, List<int>> nodeElementMap;

        /// <summary>
        /// Maps a command string to its converter and is filled by InitialConvertRules, keyed by
        /// each converter's own Command property. Indexing it directly throws KeyNotFoundException
        /// for an unregistered command; GetConvert returns null instead.
        /// </summary>
        public Dictionary<string, INorbeviaConverter> convertPool;
        /// <summary>
        /// Reset through Initialize() inside InitialData, before the converters are created.
        /// </summary>
        private ConvertResult convertResult;

        /// <summary>
        /// Created from the runtime type, so a subclass logs under its own type. AddLoad reports a
        /// missing load case through it.
        /// </summary>
        protected LogService logService;

        /// <summary>
        /// Filled by ReadDomainElement. The key holds the first three integers of a *DOMAIN-ELEMENT
        /// row and the value holds its fourth field. Array keys compare by reference, so rows with
        /// equal numbers still make separate entries. MergeDomainElement reads the dictionary by
        /// scanning Keys and takes element ids from index 0.
        /// </summary>
        private Dictionary<int[], string> domainDictionary;
        /// <summary>
        /// Filled by ReadMainDomain with a name and four integers per *MAIN-DOMAIN row.
        /// MergeDomainElement iterates these names and uses indexes 1, 2 and 3 as the merged
        /// plate's matlId, proId and iSub. Adding the same name twice throws ArgumentException.
        /// </summary>
        private Dictionary<string, int[]> mainDomainDic;

        #region DGN Data
        public string ProjectName { get; set; }

        public string ProjectVersion { get; set; }

        /// <summary>
        /// Written into the *STRUCTYPE block by BuildStrucType. Import reads it back from the
        /// seventh field of that block's first data row.
        /// </summary>
        public double InitTemperature { get; set; }

        /// <summary>
        /// Not read from the file. When true, both export paths write one temperature load, using
        /// FinalTemperature, for the first TM load case found in the case pool.
        /// </summary>
        public bool TemperatureCompute { get; set; }

        /// <summary>
        /// Import reads it from the second comma field of the *SYSTEMPER line itself, so
        /// "*SYSTEMPER, 25" splits into "*SYSTEMPER" and " 25" and gives 25.
        /// </summary>
        public double FinalTemperature { get; set; }

        /// <summary>
        /// Set from the first field of the first data row after *PANEL-ZONE. Only an exact,
        /// case-sensitive YES makes it true; any other value sets it false.
        /// </summary>
        public bool IsPanelZone { get; set; }

        public bool EarthquakeCompute { get; set; }

        /// <summary>
        /// Replaced on import by the fifth field of a CODE= row under *DGN-CONC when that row has
        /// at least six fields. BuildConcreteDesignCtrl writes it out.
        /// </summary>
        public double MemontAdjust { get; set; }

        /// <summary>
        /// A negative value suppresses the design-control blocks, because both export paths emit
        /// them only when SafeClass &gt;= 0. Import sets it from the fourth field of a NO row in
        /// *DGN-CONC. A NO row in *DGN-STEEL is read later and overwrites it from its second field.
        /// </summary>
        public int SafeClass { get; set; }

        public string ConcreteCode { get; set; }

        /// <summary>
        /// Read from the fourth field of a YES row under *DGN-CONC. BuildEarthResGrade copies it,
        /// together with the steel and SRC classes, into each EarthResGrade it creates.
        /// </summary>
        public int AseismaticClass_Concrete { get; set; }

        /// <summary>
        /// Import replaces it with the first field of a CODE= row under *DGN-STEEL, with the CODE=
        /// prefix removed, when that row has at least two fields.
        /// </summary>
        public string SteelCode { get; set; }

        public int AseismaticClass_Steel { get; set; }

        /// <summary>
        /// Import takes the first field of the first *DGN-SRC data row as written, with no prefix
        /// removed, provided that row has at least four fields.
        /// </summary>
        public string SRCCode { get; set; }

        public int AseismaticClass_SRC { get; set; }

        /// <summary>
        /// True when the second field of a CODE= row under *DGN-STEEL is exactly YES. Passed to
        /// BuildSteelDesignCtrl on export.
        /// </summary>
        public bool IgnoreTransverseFlection_Beam { get; set; }
        #endregion

        /// <summary>
        /// Takes the version and both destination units from the AppPathService defaults. The units
        /// must be assigned before InitialData runs, because it hands them to the unit managers as
        /// conversion targets.
        /// </summary>
        public JalnodexConvertService()
        {
            jalnodexVersion = AppPathService.DefaultJalnodexVersion;
            strDes_Force = AppPathService.DefaultForceUnit;
            strDes_Length = AppPathService.DefaultLengthUnit;
            logService = new LogService(GetType());
            // InitialData and InitialConvertRules are virtual and run from the base constructor. A
            // subclass override therefore runs after the subclass's field initializers but before
            // the subclass constructor body.
            InitialData(strDes_Length, strDes_Force);
            InitialConvertRules();
            InitialDgnData();
            // The domain dictionaries are created after the Initial... calls, so an override of
            // those methods cannot use them yet.
            domainDictionary = new Dictionary<int[], string>();
            mainDomainDic = new Dictionary<string, int[]>();
        }

        /// <summary>
        /// Same sequence as the parameterless constructor, with the version and both destination
        /// units supplied by the caller.
        /// </summary>
        public JalnodexConvertService(string jalnodexVersion, string strDes_Force, string strDes_Length)
        {
            this.jalnodexVersion = jalnodexVersion;
            this.strDes_Force = strDes_Force;
            this.strDes_Length = strDes_Length;
            logService = new LogService(GetType());
            InitialData(strDes_Length, strDes_Force);
            InitialConvertRules();
            InitialDgnData();
            domainDictionary = new Dictionary<int[], string>();
            mainDomainDic = new Dictionary<string, int[]>();
        }

        /// <summary>
        /// Fixes the destination units at kN and mm instead of reading the AppPathService defaults.
        /// </summary>
        public JalnodexConvertService(string jalnodexVersion)
        {
            this.jalnodexVersion = jalnodexVersion;
            logService = new LogService(GetType());
            strDes_Force = "kN";
            strDes_Length = "mm";
            InitialData(strDes_Length, strDes_Force);
            InitialConvertRules();
            InitialDgnData();
            domainDictionary = new Dictionary<int[], string>();
            mainDomainDic = new Dictionary<string, int[]>();
        }

        /// <summary>
        /// Resets the project and design settings. SafeClass -1 keeps design-control blocks out of
        /// exports until a file or caller sets a non-negative class. The three code strings are
        /// what those blocks carry when nothing replaces them.
        /// </summary>
        private void InitialDgnData()
        {
            ProjectName = "";
            ProjectVersion = "";
            InitTemperature = 0;
            IsPanelZone = false;
            EarthquakeCompute = false;
            MemontAdjust = 0.85;
            SafeClass = -1;
            AseismaticClass_Concrete = 0;
            AseismaticClass_Steel = 0;
            AseismaticClass_SRC = 0;
            IgnoreTransverseFlection_Beam = false;
            TemperatureCompute = false;
            FinalTemperature = 0;
            ConcreteCode = "GB50010-10";
            SteelCode = "GB50017-03";
            SRCCode = "JGJ138-01";
        }

        /// <summary>
        /// Re-targets both unit managers from the given source units to the current destination
        /// units. The parameters come force first while Initial takes length first, so the
        /// arguments are swapped here. ImportModelData calls this with the destination units as
        /// source after every pool is read, so later conversions run from a unit to itself.
        /// </summary>
        public void InitialSrcUnit(string SrcforceUnit, string SrclengthUnit)
        {
            IUnitMgr.Instance().GeomUnitMgr.Initial(SrclengthUnit, SrcforceUnit, strDes_Length, strDes_Force);
            IUnitMgr.Instance().LoadUnitMgr.Initial(SrclengthUnit, SrcforceUnit, strDes_Length, strDes_Force);
        }

        /// <summary>
        /// Returns null for an unknown command rather than throwing, unlike the direct indexing
        /// used elsewhere.
        /// </summary>
        public INorbeviaConverter GetConvert(string jalnodexCmd)
        {
            if (convertPool.ContainsKey(jalnodexCmd))
            {
                return convertPool[jalnodexCmd];
            }
            return null;
        }

        /// <summary>
        /// Sub-converters are looked up only beneath a CaseLoadConverter; any other parent, or an
        /// unknown parent command, yields null. GetSubConver receives the key first and the command
        /// second.
        /// </summary>
        public INorbeviaConverter GetSubConvert(string parentCmd, string subCmd, string subKey)
        {
            if (convertPool.ContainsKey(parentCmd))
            {
                INorbeviaConverter convert = convertPool[parentCmd];
                if (convert is CaseLoadConverter)
                {
                    return (convert as CaseLoadConverter).GetSubConver(subKey, subCmd);
                }
            }
            return null;
        }

        /// <summary>
        /// The source units start as m and kN. ReadUnit replaces them with the file's units during
        /// import, and InitialSrcUnit can replace them directly.
        /// </summary>
        protected virtual void InitialData(string strDes_Length, string strDes_Force)
        {
            IUnitMgr.Instance().GeomUnitMgr.Initial("m", "kN", strDes_Length, strDes_Force);
            IUnitMgr.Instance().LoadUnitMgr.Initial("m", "kN", strDes_Length, strDes_Force);
            elementMap = new Dictionary<int, List<int>>();
            nodeElementMap = new Dictionary<int, List<int>>();
            convertResult.Initialize();
        }

        /// <summary>
        /// Registers 25 converters. Each is keyed by its own Command property rather than by the
        /// string passed to Create, so the literal keys used by the accessors resolve only if the
        /// two match. Dictionary.Add throws if two converters report the same command.
        /// </summary>
        protected virtual void InitialConvertRules()
        {
            convertPool = new Dictionary<string, INorbeviaConverter>();
            INorbeviaConverter gridLineConvert = JalnodexConvertBuilder.INST.Create("*GRIDLINE");
            convertPool.Add(gridLineConvert.Command, gridLineConvert);

            INorbeviaConverter nodeConvert = JalnodexConvertBuilder.INST.Create("*NODE");
            convertPool.Add(nodeConvert.Command, nodeConvert);

            INorbeviaConverter elemConvert = JalnodexConvertBuilder.INST.Create("*ELEMENT");
            convertPool.Add(elemConvert.Command, elemConvert);

            INorbeviaConverter matlConvert = JalnodexConvertBuilder.INST.Create("*MATERIAL");
            convertPool.Add(matlConvert.Command, matlConvert);

            INorbeviaConverter sectConvert = JalnodexConvertBuilder.INST.Create("*SECTION");
            convertPool.Add(sectConvert.Command, sectConvert);

            INorbeviaConverter thickConvert = JalnodexConvertBuilder.INST.Create("*THICKNESS");
            convertPool.Add(thickConvert.Command, thickConvert);

            INorbeviaConverter constConvert = JalnodexConvertBuilder.INST.Create("*CONSTRAINT");
            convertPool.Add(constConvert.Command, constConvert);

            INorbeviaConverter springConvert = JalnodexConvertBuilder.INST.Create("*SPRING");
            convertPool.Add(springConvert.Command, springConvert);

            INorbeviaConverter frameRLSConvert = JalnodexConvertBuilder.INST.Create("*FRAME-RLS");
            convertPool.Add(frameRLSConvert.Command, frameRLSConvert);

            INorbeviaConverter rigidlinkConvert = JalnodexConvertBuilder.INST.Create("*RIGIDLINK");
            convertPool.Add(rigidlinkConvert.Command, rigidlinkConvert);

            INorbeviaConverter stldcaseConvert = JalnodexConvertBuilder.INST.Create("*STLDCASE");
            convertPool.Add(stldcaseConvert.Command, stldcaseConvert);

            INorbeviaConverter storyConvert = JalnodexConvertBuilder.INST.Create("*STORY");
            convertPool.Add(storyConvert.Command, storyConvert);

            // This is the converter that the load accessors and the ref-record methods cast to
            // CaseLoadConverter. It holds loads grouped by load-case name.
            INorbeviaConverter caseloadConvert = JalnodexConvertBuilder.INST.Create("*USE-STLD");
            convertPool.Add(caseloadConvert.Command, caseloadConvert);

            INorbeviaConverter flooltypeConvert = JalnodexConvertBuilder.INST.Create("*FLOADTYPE");
            convertPool.Add(flooltypeConvert.Command, flooltypeConvert);

            INorbeviaConverter flooLoadConvert = JalnodexConvertBuilder.INST.Create("*FLOORLOAD");
            convertPool.Add(flooLoadConvert.Command, flooLoadConvert);

            INorbeviaConverter loadCombConvert = JalnodexConvertBuilder.INST.Create("*LOADCOMB");
            convertPool.Add(loadCombConvert.Command, loadCombConvert);

            // *MEMBER and *MEMBERTYPE are registered but are in neither the import nor the export
            // sequence. They are filled through AddMember and AddMemberType and read by
            // JustifyElementType, SplitIntersectLines and MergeDomainElement.
            INorbeviaConverter memberConvert = JalnodexConvertBuilder.INST.Create("*MEMBER");
            convertPool.Add(memberConvert.Command, memberConvert);

            INorbeviaConverter memberTypeConvert = JalnodexConvertBuilder.INST.Create("*MEMBERTYPE");
            convertPool.Add(memberTypeConvert.Command, memberTypeConvert);

            INorbeviaConverter spldConvert = JalnodexConvertBuilder.INST.Create("*SPLDCASE");
            convertPool.Add(spldConvert.Command, spldConvert);

            INorbeviaConverter sfunctionConvert = JalnodexConvertBuilder.INST.Create("*SFUNCTION");
            convertPool.Add(sfunctionConvert.Command, sfunctionConvert);

            INorbeviaConverter windConvert = JalnodexConvertBuilder.INST.Create("*WIND");
            convertPool.Add(windConvert.Command, windConvert);

            INorbeviaConverter offsetConvert = JalnodexConvertBuilder.INST.Create("*OFFSET");
            convertPool.Add(offsetConvert.Command, offsetConvert);

            // Registered under *EQ-RESIST; BuildEarthResGrade adds its EarthResGrade records to
            // this converter.
            INorbeviaConverter panelZoneConvert = JalnodexConvertBuilder.INST.Create("*EQ-RESIST");
            convertPool.Add(panelZoneConvert.Command, panelZoneConvert);

            INorbeviaConverter loadTomassConvert = JalnodexConvertBuilder.INST.Create("*LOADTOMASS");
            convertPool.Add(loadTomassConvert.Command, loadTomassConvert);

            INorbeviaConverter loadGroupConvert = JalnodexConvertBuilder.INST.Create("*LOAD-GROUP");
            convertPool.Add(loadGroupConvert.Command, loadGroupConvert);
        }

        /// <summary>
        /// Builds the whole file text in memory, then writes it in one pass with Encoding.Default,
        /// replacing any existing file. It reaches its return only with true; I/O problems surface
        /// as exceptions.
        /// </summary>
        public bool ExportModel(string jalnodexFileName)
        {
            StringBuilder modelBuilder = new StringBuilder();
            // The header declares the destination units because the pools already hold their
            // values in those units.
            JalnodexConvertBuilder.INST.BuildJalnodexHead(ref modelBuilder, strDes_Force, strDes_Length);
            JalnodexConvertBuilder.INST.BuildProjectInfo(ref modelBuilder, ProjectName, ProjectVersion);
            JalnodexConvertBuilder.INST.BuildStrucType(ref modelBuilder, InitTemperature);
            // The panel-zone block follows the project info and structure type and comes before
            // all converter data.
            JalnodexConvertBuilder.INST.BuildPanelZone(IsPanelZone, ref modelBuilder);
            ExportModelData(ref modelBuilder);
            JalnodexConvertBuilder.INST.BuildJalnodexEnd(ref modelBuilder);

            // The second argument false makes StreamWriter truncate an existing file rather than
            // append to it.
            StreamWriter streamWriter = new StreamWriter(jalnodexFileName, false, Encoding.Default);
            streamWriter.Write(modelBuilder.ToString());
            streamWriter.Close();
            return true;
        }

        /// <summary>
        /// Creates one EarthResGrade per BEAM or PLANE element, carrying the element ID and the
        /// three aseismatic classes as they stand at call time. Call it before ExportModel if these
        /// records are to appear in the *EQ-RESIST block.
        /// </summary>
        public void BuildEarthResGrade()
        {
            INorbeviaConverter panelZoneConvert = GetConvert("*EQ-RESIST");
            // Pool keys are the model objects; the pool values are their ids.
            foreach (Element element in GetElementPool().Keys)
            {
                if (element.elementType == ElementType.BEAM || element.elementType == ElementType.PLANE)
                {
                    EarthResGrade earthResGrade = new EarthResGrade(element.ID, AseismaticClass_Concrete, AseismaticClass_Steel, AseismaticClass_SRC);
                    panelZoneConvert.AddData(earthResGrade);
                }
            }
        }

        /// <summary>
        /// Geometry, load groups, materials and sections are written before loads, and load
        /// combinations after all other load data. The temperature load sits between *USE-STLD and
        /// *FLOADTYPE, and the design-control blocks close the section. Overrides must keep every
        /// key indexed here registered in convertPool.
        /// </summary>
        protected virtual void ExportModelData(ref StringBuilder modelBuilder)
        {
            convertPool["*GRIDLINE"].ExportModel(ref modelBuilder);
            convertPool["*NODE"].ExportModel(ref modelBuilder);
            convertPool["*ELEMENT"].ExportModel(ref modelBuilder);
            convertPool["*LOAD-GROUP"].ExportModel(ref modelBuilder);
            convertPool["*MATERIAL"].ExportModel(ref modelBuilder);
            convertPool["*SECTION"].ExportModel(ref modelBuilder);
            convertPool["*THICKNESS"].ExportModel(ref modelBuilder);
            convertPool["*CONSTRAINT"].ExportModel(ref modelBuilder);
            convertPool["*SPRING"].ExportModel(ref modelBuilder);
            convertPool["*FRAME-RLS"].ExportModel(ref modelBuilder);
            convertPool["*RIGIDLINK"].ExportModel(ref modelBuilder);
            convertPool["*STLDCASE"].ExportModel(ref modelBuilder);
            convertPool["*LOADTOMASS"].ExportModel(ref modelBuilder);
            convertPool["*STORY"].ExportModel(ref modelBuilder);
            convertPool["*USE-STLD"].ExportModel(ref modelBuilder);
            // The temperature load goes to the first TM case met while enumerating the case pool,
            // and the loop then stops. With no TM case nothing is written, even when
            // TemperatureCompute is true.
            if (TemperatureCompute)
            {
                foreach (STLDCase stldCase in GetSTLDCasePool().Keys)
                {
                    if (stldCase.nType == LoadCaseType.TM)
                    {
                        JalnodexConvertBuilder.INST.BuildTemperLoad(ref modelBuilder, stldCase.strName, FinalTemperature);
                        break;
                    }
                }
            }
            convertPool["*FLOADTYPE"].ExportModel(ref modelBuilder);
            convertPool["*FLOORLOAD"].ExportModel(ref modelBuilder);
            convertPool["*OFFSET"].ExportModel(ref modelBuilder);
            convertPool["*EQ-RESIST"].ExportModel(ref modelBuilder);
            convertPool["*SFUNCTION"].ExportModel(ref modelBuilder);
            convertPool["*SPLDCASE"].ExportModel(ref modelBuilder);
            convertPool["*WIND"].ExportModel(ref modelBuilder);
            convertPool["*LOADCOMB"].ExportModel(ref modelBuilder);
            // The concrete, steel and SRC controls are written together and share SafeClass and
            // EarthquakeCompute.
            if (SafeClass >= 0)
            {
                JalnodexConvertBuilder.INST.BuildConcreteDesignCtrl(ConcreteCode, EarthquakeCompute, AseismaticClass_Concrete, SafeClass, MemontAdjust, ref modelBuilder);
                JalnodexConvertBuilder.INST.BuildSteelDesignCtrl(SteelCode, IgnoreTransverseFlection_Beam, EarthquakeCompute, AseismaticClass_Steel, SafeClass, ref modelBuilder);
                JalnodexConvertBuilder.INST.BuildSRCDesignCtrl(SRCCode, EarthquakeCompute, AseismaticClass_SRC, SafeClass, ref modelBuilder);
            }
        }

        /// <summary>
        /// Uses the same file handling as ExportModel but writes no project, structure-type or
        /// panel-zone blocks; the body comes from ExportModelDeleteData.
        /// </summary>
        public bool ExportDeleteModel(string jalnodexFileName)
        {
            StringBuilder modelBuilder = new StringBuilder();
            JalnodexConvertBuilder.INST.BuildJalnodexHead(ref modelBuilder, strDes_Force, strDes_Length);
            ExportModelDeleteData(ref modelBuilder);
            JalnodexConvertBuilder.INST.BuildJalnodexEnd(ref modelBuilder);

            StreamWriter streamWriter = new StreamWriter(jalnodexFileName, false, Encoding.Default);
            streamWriter.Write(modelBuilder.ToString());
            streamWriter.Close();
            return true;
        }

        /// <summary>
        /// Lists the 23 exported commands in ExportModelData's order, without *MEMBER and
        /// *MEMBERTYPE. A new list is built on each call, so a caller may reorder it.
        /// </summary>
        protected List<string> GetExportCommandList()
        {
            return new List<string>()
            {
                "*GRIDLINE", "*NODE", "*ELEMENT", "*LOAD-GROUP", "*MATERIAL", "*SECTION", "*THICKNESS", "*CONSTRAINT",
                "*SPRING", "*FRAME-RLS", "*RIGIDLINK", "*STLDCASE", "*LOADTOMASS", "*STORY", "*USE-STLD", "*FLOADTYPE",
                "*FLOORLOAD", "*OFFSET", "*EQ-RESIST", "*SFUNCTION", "*SPLDCASE", "*WIND", "*LOADCOMB"
            };
        }

        /// <summary>
        /// Mirrors ExportModelData. The design controls and temperature load come first, then the
        /// converter blocks in reverse order, so *LOADCOMB is written first and *GRIDLINE last.
        /// </summary>
        protected virtual void ExportModelDeleteData(ref StringBuilder modelBuilder)
        {
            if (SafeClass >= 0)
            {
                JalnodexConvertBuilder.INST.BuildConcreteDesignCtrl(ConcreteCode, EarthquakeCompute, AseismaticClass_Concrete, SafeClass, MemontAdjust,
                        ref modelBuilder);
                JalnodexConvertBuilder.INST.BuildSteelDesignCtrl(SteelCode, IgnoreTransverseFlection_Beam, EarthquakeCompute, AseismaticClass_Steel, SafeClass,
                        ref modelBuilder);
                JalnodexConvertBuilder.INST.BuildSRCDesignCtrl(SRCCode, EarthquakeCompute, AseismaticClass_SRC, SafeClass,
                        ref modelBuilder);
            }

            if (TemperatureCompute)
            {
                foreach (STLDCase stldCase in GetSTLDCasePool().Keys)
                {
                    if (stldCase.nType == LoadCaseType.TM)
                    {
                        JalnodexConvertBuilder.INST.BuildTemperLoad(ref modelBuilder, stldCase.strName, FinalTemperature);
                        break;
                    }
                }
            }

            List<string> exportCommandList = GetExportCommandList();
            // The reversal works on the fresh list from GetExportCommandList, so later calls still
            // get the forward order.
            exportCommandList.Reverse();
            foreach (string exportCommand in exportCommandList)
            {
                convertPool[exportCommand].ExportModel(ref modelBuilder);
            }
        }

        /// <summary>
        /// Reads the file with Encoding.Default, turns it into logical lines and hands them to
        /// ImportModelData, whose result it returns.
        /// </summary>
        public bool ImportModel(string jalnodexFileName)
        {
            StreamReader streamReader = new StreamReader(jalnodexFileName, Encoding.Default);
            string allText = streamReader.ReadToEnd();

            // Splitting on both '\r' and '\n' accepts CRLF, LF and CR endings. A CRLF pair leaves
            // an empty string between its two characters, which the next check drops.
            string[] linStr = allText.Split("\r\n".ToCharArray());
            List<string> lstLine = new List<string>();
            string tempLine = "";
            for (int i = 0; i < linStr.Length; i++)
            {
                // Empty entries are skipped, so blank lines vanish and a blank line between a
                // continued line and its next part does not end the join. Lines holding only
                // spaces are kept.
                if (linStr[i].Length < 1)
                {
                    continue;
                }

                tempLine += linStr[i];
                // A physical line ending in a backslash continues onto the next non-empty one. For
                // example, "1, 2,\" followed by "3" becomes the single line "1, 2,3". A
                // continuation still open at the end of the file is never added to lstLine.
                if (!linStr[i].EndsWith("\\"))
                {
                    lstLine.Add(tempLine);
                    tempLine = "";
                }
                else
                {
                    // TrimEnd removes every trailing backslash, not just one, before the next part
                    // is appended.
                    tempLine = tempLine.TrimEnd('\\');
                }
            }

            // ImportModelData works on the joined lines; the reader is closed once it returns.
            bool bConsist = ImportModelData(ref lstLine);
            streamReader.Close();
            return bConsist;
        }

        /// <summary>
        /// Import order matters. Version and unit must be read first: a missing *VERSION or *UNIT
        /// block aborts with false before any converter runs. The unit managers must be set up
        /// before geometry is parsed, and JalnodexVersion is set before the converters, which may read
        /// it. Materials, sections, thicknesses and offsets are read before nodes and elements, and
        /// load cases before the per-case loads.
        /// </summary>
        protected virtual bool ImportModelData(ref List<string> arrLine)
        {
            // ReadVersion takes the first non-empty, non-comment line after *VERSION as the
            // version text.
            string strVer = string.Empty;
            if (!ReadVersion(ref arrLine, ref strVer))
            {
                return false;
            }

            if (!ReadUnit(ref arrLine))
            {
                return false;
            }

            // JalnodexVersion is static on AbsNorbeviaConverter, so the value read here applies to
            // every converter in the process, not only to this instance's converters.
            AbsNorbeviaConverter.JalnodexVersion = strVer;
            ReadProjectInfo(ref arrLine);
            ReadInitTemperature(ref arrLine);
            // Each converter receives the full joined line list with start index 0, in the order
            // given here. *USE-STLD, *FLOADTYPE and *FLOORLOAD come after *STLDCASE, and *LOADCOMB
            // comes after the loads.
            convertPool["*GRIDLINE"].ImportModel(ref arrLine, 0);
            convertPool["*MATERIAL"].ImportModel(ref arrLine, 0);
            convertPool["*SECTION"].ImportModel(ref arrLine, 0);
            convertPool["*THICKNESS"].ImportModel(ref arrLine, 0);
            convertPool["*OFFSET"].ImportModel(ref arrLine, 0);
            convertPool["*NODE"].ImportModel(ref arrLine, 0);
            convertPool["*ELEMENT"].ImportModel(ref arrLine, 0);
            convertPool["*LOADTOMASS"].ImportModel(ref arrLine, 0);
            convertPool["*CONSTRAINT"].ImportModel(ref arrLine, 0);
            convertPool["*SPRING"].ImportModel(ref arrLine, 0);
            convertPool["*FRAME-RLS"].ImportModel(ref arrLine, 0);
            convertPool["*RIGIDLINK"].ImportModel(ref arrLine, 0);
            convertPool["*STLDCASE"].ImportModel(ref arrLine, 0);
            convertPool["*STORY"].ImportModel(ref arrLine, 0);
            convertPool["*USE-STLD"].ImportModel(ref arrLine, 0);
            convertPool["*FLOADTYPE"].ImportModel(ref arrLine, 0);
            convertPool["*FLOORLOAD"].ImportModel(ref arrLine, 0);
            convertPool["*LOADCOMB"].ImportModel(ref arrLine, 0);
            convertPool["*SFUNCTION"].ImportModel(ref arrLine, 0);
            convertPool["*SPLDCASE"].ImportModel(ref arrLine, 0);

            // Each of these settings readers locates its block by its own scan of arrLine and
            // fills only the DGN properties. ReadSteelDgnCtrl runs after ReadConcreteDgnCtrl, so a
            // steel NO row decides SafeClass.
            ReadTemperLoad(ref arrLine);
            ReadPanelZone(ref arrLine);
            ReadConcreteDgnCtrl(ref arrLine);
            ReadSteelDgnCtrl(ref arrLine);
            ReadSRCDgnCtrl(ref arrLine);

            // These register materials, sections and thicknesses unknown to the map services while
            // the unit managers still convert from the file's units, which CheckSectionDB relies
            // on.
            CheckMaterialDB();
            CheckSectionDB();
            CheckThickDB();

            // The pools now hold destination units, so an export writes them unconverted.
            InitialSrcUnit(strDes_Force, strDes_Length);
            return true;
        }

        /// <summary>
        /// Reads the PROJECT= and REVISION= lines inside *PROJINFO.
        /// </summary>
        private void ReadProjectInfo(ref List<string> arrLine)
        {
            // Scans from the top and skips lines starting with ';'. Data lines count only after
            // *PROJINFO, and reading stops at the next line starting with '*'. PROJECT= is tested
            // before REVISION=, and Replace strips every occurrence of the tag, so "PROJECT=Tower"
            // gives Tower. Without the block the empty defaults remain.
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0 && strLine.Contains("PROJECT="))
                {
                    ProjectName = strLine.Trim().Replace("PROJECT=", "");
                }
                else if (bRead && strLine.Length > 0 && strLine.Contains("REVISION="))
                {
                    ProjectVersion = strLine.Trim().Replace("REVISION=", "");
                }
                else if (strLine.StartsWith("*PROJINFO"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Reads the first data row after *STRUCTYPE, which needs at least seven comma fields; the
        /// seventh is parsed as InitTemperature, so "a,b,c,d,e,f,20" gives 20. A shorter row stops
        /// the scan and keeps the old value. Double.Parse uses the current culture and throws on
        /// text that is not a number.
        /// </summary>
        private void ReadInitTemperature(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0)
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 6)
                        break;
                    InitTemperature = Double.Parse(arrWord[6].Trim());
                    return;
                }
                else if (strLine.StartsWith("*STRUCTYPE"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Unlike the block readers, this takes its value from the *SYSTEMPER header line itself
        /// and uses the first such line.
        /// </summary>
        private void ReadTemperLoad(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                else if (strLine.StartsWith("*SYSTEMPER"))
                {
                    // A second field is required; a bare "*SYSTEMPER" leaves FinalTemperature
                    // unchanged.
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 1)
                        break;
                    FinalTemperature = Double.Parse(arrWord[1].Trim());
                    return;
                }
            }
        }

        /// <summary>
        /// Reads the first data row after *PANEL-ZONE and stops at the next header. With no such
        /// block, IsPanelZone keeps its current value.
        /// </summary>
        private void ReadPanelZone(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0)
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 0)
                        break;
                    IsPanelZone = arrWord[0].Trim().Equals("YES");
                    return;
                }
                else if (strLine.StartsWith("*PANEL-ZONE"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Walks the *DGN-CONC block. A CODE= row with at least six fields sets ConcreteCode and
        /// MemontAdjust, and reading continues. The first YES row then sets the concrete class from
        /// field four, or the first NO row sets SafeClass from field four, and either ends the
        /// method. YES is tested before NO, and both are prefix tests on the trimmed line.
        /// </summary>
        private void ReadConcreteDgnCtrl(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("CODE="))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length > 5)
                    {
                        ConcreteCode = arrWord[0].Trim().Replace("CODE=", "");
                        // Field five, at index 4, is the moment adjustment. For example, the row
                        // "CODE=X,a,b,c,0.9,d" gives ConcreteCode X and MemontAdjust 0.9.
                        MemontAdjust = Double.Parse(arrWord[4].Trim());
                    }
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("YES"))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 4)
                        break;
                    // A YES row sets only the concrete class; SafeClass is not read from it.
                    AseismaticClass_Concrete = Int32.Parse(arrWord[3].Trim());
                    return;
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("NO"))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 4)
                        break;
                    // A NO row sets SafeClass from the same position, and AseismaticClass_Concrete
                    // keeps its value.
                    SafeClass = Int32.Parse(arrWord[3].Trim());
                    return;
                }
                else if (strLine.StartsWith("*DGN-CONC"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Has the same row shapes as the concrete reader, with different positions. CODE= rows
        /// need two fields and give the steel code and the beam flag. A YES row gives the steel
        /// class from field two, and a NO row gives SafeClass from field two, replacing whatever
        /// the concrete block set.
        /// </summary>
        private void ReadSteelDgnCtrl(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("CODE="))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length > 1)
                    {
                        SteelCode = arrWord[0].Trim().Replace("CODE=", "");
                        // The flag is true only for an exact YES in the second field.
                        IgnoreTransverseFlection_Beam = arrWord[1].Trim().Equals("YES");
                    }
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("YES"))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 1)
                        break;
                    AseismaticClass_Steel = Int32.Parse(arrWord[1].Trim());
                    return;
                }
                else if (bRead && strLine.Length > 0 && strLine.Trim().StartsWith("NO"))
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 1)
                        break;
                    SafeClass = Int32.Parse(arrWord[1].Trim());
                    return;
                }
                else if (strLine.StartsWith("*DGN-STEEL"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Takes the first data row after *DGN-SRC, and nothing changes when it has fewer than four
        /// fields. SRCCode is set from field one as written. AseismaticClass_SRC is set from field
        /// four only when field three is exactly YES.
        /// </summary>
        private void ReadSRCDgnCtrl(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0)
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length <= 3)
                        break;

                    SRCCode = arrWord[0].Trim();
                    if (!arrWord[2].Trim().Equals("YES"))
                        break;
                    AseismaticClass_SRC = Int32.Parse(arrWord[3].Trim());
                    return;
                }
                else if (strLine.StartsWith("*DGN-SRC"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Collects *DOMAIN-ELEMENT rows into domainDictionary. Each row needs at least four fields
        /// with integers in the first three, otherwise Int32.Parse or the array index throws. The
        /// element id is the first integer and the domain name is the fourth field.
        /// </summary>
        private void ReadDomainElement(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                string strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0)
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length == 0)
                        continue;

                    // A new array is built for each row, so two identical rows are both added.
                    int[] domainKey = new int[] { Int32.Parse(arrWord[0].Trim()), Int32.Parse(arrWord[1].Trim()), Int32.Parse(arrWord[2].Trim()) };
                    string domainName = arrWord[3].Trim();
                    domainDictionary.Add(domainKey, domainName);
                    continue;
                }
                else if (strLine.StartsWith("*DOMAIN-ELEMENT"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Collects *MAIN-DOMAIN rows, each a name followed by four integers, so a row needs at
        /// least five fields. The integers at positions 1 to 3 later supply the merged plate's
        /// material, property and iSub.
        /// </summary>
        private void ReadMainDomain(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            bool bRead = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                string strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                if (bRead && 0 != strLine.Length && strLine.StartsWith("*"))
                {
                    break;
                }
                else if (bRead && strLine.Length > 0)
                {
                    string[] arrWord = strLine.Split(',');
                    if (arrWord.Length == 0)
                        continue;

                    string domainName = arrWord[0].Trim();
                    int[] domainVal = new int[] { Int32.Parse(arrWord[1].Trim()), Int32.Parse(arrWord[2].Trim()), Int32.Parse(arrWord[3].Trim()), Int32.Parse(arrWord[4].Trim()) };
                    mainDomainDic.Add(domainName, domainVal);
                    continue;
                }
                else if (strLine.StartsWith("*MAIN-DOMAIN"))
                {
                    bRead = true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Splits line elements wherever another line element crosses them at an interior point.
        /// The first pass compares each pair and records, per element, crossing points that are
        /// neither its own end nodes nor existing nodes. The second pass turns each element's
        /// points into nodes, shortens the element to its first segment, adds the other segments as
        /// new elements and groups them in a Member keyed by the original element ID.
        /// </summary>
        private void SplitIntersectLines()
        {
            NorbeviaDataPool elementPool = GetElementPool();
            NorbeviaDataPool nodePool = GetNodePool();
            NorbeviaDataPool memberPool = GetMemberPool();
            // Only elements for which IsLineElem() is true take part, and the pairwise loop is
            // quadratic in their number.
            List<Element> lineElements = elementPool.Keys.Cast<Element>().Where(elment => elment.IsLineElem()).ToList();
            Dictionary<Element, List<Point3D>> intersectPoints = new Dictionary<Element, List<Point3D>>();
            for (int idx1 = 0; idx1 < lineElements.Count - 1; idx1++)
            {
                Element element1 = lineElements[idx1];
                Node node11 = (Node)nodePool.GetObjectByValue(element1.nodeId1);
                Node node12 = (Node)nodePool.GetObjectByValue(element1.nodeId2);
                // Elements whose end nodes cannot be found in the node pool are left out of the
                // comparison.
                if (null == node11 || null == node12)
                    continue;
                Line3D line1 = new Line3D(node11.ToPoint3D(), node12.ToPoint3D());
                for (int idx2 = idx1 + 1; idx2 < lineElements.Count; idx2++)
                {
                    Element element2 = lineElements[idx2];
                    Node node21 = (Node)nodePool.GetObjectByValue(element2.nodeId1);
                    Node node22 = (Node)nodePool.GetObjectByValue(element2.nodeId2);
                    if (null == node21 || null == node22)
                        continue;
                    Line3D line2 = new Line3D(node21.ToPoint3D(), node22.ToPoint3D());

                    // A point is kept only when the two lines report an intersection and both
                    // lines report Contain for that point.
                    if (!line1.IsInterSect(line2))
                        continue;

                    Point3D inerP = line1.GetIntersectPoint(line2);

                    if (!line1.Contain(inerP) || !line2.Contain(inerP))
                        continue;

                    // For element1, the point counts only when it is not one of its own ends, not
                    // an existing node and not already recorded for it.
                    if (!inerP.Equals(node11.ToPoint3D()) && !inerP.Equals(node12.ToPoint3D()))
                    {
                        if (nodePool.Keys.Cast<Node>().Any(nodeInPool => nodeInPool.ToPoint3D().Equals(inerP)) ||
                            (intersectPoints.Keys.Contains(element1) && intersectPoints[element1].Contains(inerP)))
                        {
                            continue;
                        }
                        else if (intersectPoints.Keys.Contains(element1) && !intersectPoints[element1].Contains(inerP))
                        {
                            intersectPoints[element1].Add(inerP);
                        }
                        else if (!intersectPoints.Keys.Contains(element1))
                        {
                            intersectPoints.Add(element1, new List<Point3D>() { inerP });
                        }
                    }

                    // The same rules are then applied from element2's side, so a crossing inside
                    // both elements is recorded once for each of them.
                    if (inerP.Equals(node21.ToPoint3D()) || inerP.Equals(node22.ToPoint3D()) || nodePool.Keys.Cast<Node>().Any(nodeInPool => nodeInPool.ToPoint3D().Equals(inerP)))
                        continue;
                    if ((intersectPoints.Keys.Contains(element2) && intersectPoints[element2].Contains(inerP)))
                        continue;
                    if (intersectPoints.Keys.Contains(element2) && !intersectPoints[element2].Contains(inerP))
                    {
                        intersectPoints[element2].Add(inerP);
                    }
                    else if (!intersectPoints.Keys.Contains(element2))
                    {
                        intersectPoints.Add(element2, new List<Point3D>() { inerP });
                    }
                }
            }

            foreach (Element lineElement in intersectPoints.Keys)
            {
                // Points are sorted by their distance from nodeId1, so the inserted nodes follow
                // the element direction.
                Point3D startPt = ((Node)nodePool.GetObjectByValue(((Element)elementPool.GetObjectByValue(lineElement.ID)).nodeId1)).ToPoint3D();
                // Example: an element from (0,0,0) to (10,0,0) crossed at x=7 and at x=3 gets its
                // points sorted as x=3 then x=7, so the id list becomes start node, node at 3,
                // node at 7, end node.
                List<Point3D> lsOrderedPt = intersectPoints[lineElement].OrderBy(n => n.Distance(startPt)).ToList();
                List<int> lsOrderedNodeId = new List<int> { ((Element)elementPool.GetObjectByValue(lineElement.ID)).nodeId1 };
                for (int i = 0; i < lsOrderedPt.Count; i++)
                {
                    bool isNodeExit = false;
                    Point3D node = lsOrderedPt[i];
                    // A point shared by two crossing elements is recorded for both. AddNode
                    // creates the node while the first of them is processed, and this lookup
                    // reuses it for the second, so both split at the same node.
                    foreach (Node node1 in nodePool.Keys.Cast<Node>().Where(nodes => nodes.ToPoint3D().Equals(node)))
                    {
                        lsOrderedNodeId.Add(node1.ID);
                        isNodeExit = true;
                        break;
                    }
                    if (isNodeExit)
                        continue;
                    // AddNode(x, y, z) returns the id of a node already at those coordinates when
                    // FindNode finds one, and otherwise adds a new node.
                    lsOrderedNodeId.Add(AddNode(lsOrderedPt[i].x, lsOrderedPt[i].y, lsOrderedPt[i].z));
                }

                // The list closes with the original end node. The pooled element keeps its ID and
                // is reset to run from its start to the first split node.
                lsOrderedNodeId.Add(((Element)elementPool.GetObjectByValue(lineElement.ID)).nodeId2);
                ((Element)elementPool.GetObjectByValue(lineElement.ID)).nodeId1 = lsOrderedNodeId[0];
                ((Element)elementPool.GetObjectByValue(lineElement.ID)).nodeId2 = lsOrderedNodeId[1];

                // The member takes the original element's ID, and each new segment's id, as
                // returned by AddElement, goes into lstElemK. With ids [1, 3, 7, 2], the element
                // becomes 1-3 and the segments 3-7 and 7-2 are added.
                Member member = new Member(lineElement.ID);
                for (int idx = 1; idx < lsOrderedNodeId.Count - 1; idx++)
                {
                    // Each segment is built from the pooled original with ID 0 and new end nodes,
                    // then passed to AddElement.
                    Element tempElement = new Element((Element)elementPool.GetObjectByValue(lineElement.ID))
                    {
                        ID = 0,
                        nodeId1 = lsOrderedNodeId[idx],
                        nodeId2 = lsOrderedNodeId[idx + 1]
                    };
                    member.lstElemK.Add(AddElement(tempElement));
                }
                // When the member pool already reports this member, the pooled instance receives
                // the new element list and flags instead of a second entry being added.
                if (!memberPool.ContainsKey(member))
                {
                    AddMember(member);
                }
                else
                {
                    ((Member)memberPool.GetObjectByValue(member.ID)).ID = member.ID;
                    ((Member)memberPool.GetObjectByValue(member.ID)).nElemK = member.nElemK;
                    ((Member)memberPool.GetObjectByValue(member.ID)).lstElemK = member.lstElemK;
                    ((Member)memberPool.GetObjectByValue(member.ID)).bReverse = member.bReverse;
                    ((Member)memberPool.GetObjectByValue(member.ID)).Status = member.Status;
                }
            }
        }

        /// <summary>
        /// Replaces each named domain's plate or plane elements with a single element over the
        /// domain's remaining boundary nodes. It then collapses each member's line elements onto
        /// one element between the two extreme nodes, splitting again only at interior nodes that
        /// other elements still use. Members with no such node are removed, and unused nodes are
        /// deleted at the end. ReadDomainElement and ReadMainDomain must have filled the
        /// dictionaries first.
        /// </summary>
        private void MergeDomainElement()
        {
            NorbeviaDataPool elementPool = GetElementPool();
            NorbeviaDataPool nodePool = GetNodePool();
            NorbeviaDataPool memberPool = GetMemberPool();
            foreach (string domainName in mainDomainDic.Keys)
            {
                // Collects the element ids whose domainDictionary value equals this name, taking
                // each id from index 0 of its key array.
                List<int> domainElementIds = domainDictionary.Keys.Where(domainKey => domainDictionary[domainKey] == domainName).Select(domainKey => domainKey[0]).ToList();
                // Only PLATE and PLANE elements are matched, compared by the id stored as their
                // pool value.
                List<Element> domainElements = elementPool.Keys.Cast<Element>().Where(element =>
                    (element.elementType.Equals(ElementType.PLATE) || element.elementType.Equals(ElementType.PLANE)) &&
                    domainElementIds.Contains(elementPool[element])).ToList();
                foreach (Element element1 in domainElements)
                {
                    // Removing the domain's elements before DeleteFreeNodes drops the nodes that
                    // nothing else uses, so the nodes that survive are those shared with other
                    // elements.
                    elementPool.Remove(element1);
                }
                DeleteFreeNodes();

                // Collects node ids of the removed elements that are still in the node pool; a
                // node used by several removed elements appears once per use.
                List<Node> domainNodes = domainElements.SelectMany(element => element.GetNodeList(),
                    (element, nodeId) => new { element, nodeId }).Where(n => nodePool.Values.Contains(n.nodeId)).Select(n => (Node)nodePool.GetObjectByValue(n.nodeId)).ToList();
                List<int> domainNodesToDel = new List<int>();
                // For each pair, a node at the same point as an earlier one is marked, as is any
                // other node lying on the segment between the two. The marks are indexes into
                // domainNodes and can repeat.
                for (int idx1 = 0; idx1 < domainNodes.Count - 1; idx1++)
                {
                    for (int idx2 = idx1 + 1; idx2 < domainNodes.Count; idx2++)
                    {
                        if (domainNodes[idx1].ToPoint3D() == domainNodes[idx2].ToPoint3D())
                        {
                            domainNodesToDel.Add(idx2);
                        }
                        else
                        {
                            Line3D tempLine = new Line3D(domainNodes[idx1].ToPoint3D(), domainNodes[idx2].ToPoint3D());
                            int i1 = idx1;
                            int j1 = idx2;
                            foreach (Node node in domainNodes.Where(node => tempLine.Contain(node.ToPoint3D()) &&
                                    !node.ToPoint3D().Equals(domainNodes[i1].ToPoint3D()) && !node.ToPoint3D().Equals(domainNodes[j1].ToPoint3D()) &&
                                    !domainNodesToDel.Contains(domainNodes.IndexOf(node))))
                            {
                                domainNodesToDel.Add(domainNodes.IndexOf(node));
                            }
                        }
                    }
                }

                // The indexes are made distinct and removed from highest to lowest, so earlier
                // removals do not shift the ones still to come.
                foreach (int delIdx in domainNodesToDel.Distinct().ToList().OrderByDescending(n => n).ToList())
                {
                    domainNodes.RemoveAt(delIdx);
                }

                // The merged element copies the first domain element and takes its material,
                // property and iSub from mainDomainDic. Corners are taken in index order 0, 2, 3,
                // 1, so at least four nodes must remain or the indexer throws. Nodes 5 to 8 are
                // filled from indexes 4 to 7 when present.
                Element plateElement = new Element(domainElements.First())
                {
                    matlId = mainDomainDic[domainName][1],
                    proId = mainDomainDic[domainName][2],
                    iSub = mainDomainDic[domainName][3],
                    nodeId1 = domainNodes[0].ID,
                    nodeId2 = domainNodes[2].ID,
                    nodeId3 = domainNodes[3].ID,
                    nodeId4 = domainNodes[1].ID,
                };
                if (domainNodes.Count > 4 && null != domainNodes[4])
                {
                    plateElement.nodeId5 = domainNodes[4].ID;
                }
                if (domainNodes.Count > 5 && null != domainNodes[5])
                {
                    plateElement.nodeId6 = domainNodes[5].ID;
                }
                if (domainNodes.Count > 6 && null != domainNodes[6])
                {
                    plateElement.nodeId7 = domainNodes[6].ID;
                }
                if (domainNodes.Count > 7 && null != domainNodes[7])
                {
                    plateElement.nodeId8 = domainNodes[7].ID;
                }
                AddElement(plateElement);
            }

            // In this second stage, memberFreeNodes maps each member to the interior nodes dropped
            // when its elements are collapsed.
            Dictionary<Member, List<Node>> memberFreeNodes = new Dictionary<Member, List<Node>>();
            foreach (Member member in memberPool.Keys)
            {
                List<int> allMembers = new List<int>() { member.nElemK };
                allMembers.AddRange(member.lstElemK.Cast<int>());
                // Collects the line elements whose ID is the member's nElemK or an id in its
                // lstElemK; a member with none is skipped.
                List<Element> lsMdbeam = elementPool.Keys.Cast<Element>().SelectMany(element => allMembers,
                    (element, memberEle) => new { element, memberEle }).Where(n => n.element.ID.Equals(n.memberEle) && n.element.IsLineElem()).Select(n => n.element).ToList();

                if (lsMdbeam.Count <= 0)
                    continue;

                List<Node> lineNodes = new List<Node>();
                List<Point3D> lineP3Ds = new List<Point3D>();
                foreach (Element element in lsMdbeam)
                {
                    lineNodes.AddRange(element.GetNodeList().Select(nodeId => (Node)nodePool.GetObjectByValue(nodeId)).Where(node => !lineNodes.Contains(node)));
                }
                lineP3Ds.AddRange(lineNodes.Select(node => node.ToPoint3D()));

                // Starts from a line through the first and last collected points and widens it
                // until it covers every point.
                Line3D line = new Line3D(lineP3Ds.First(), lineP3Ds.Last());
                List<Point3D> lsMidPt = new List<Point3D>();
                foreach (Point3D pt in lineP3Ds)
                {
                    if (!line.Contain(pt))
                    {
                        Line3D line1 = new Line3D(line.EndPoint, pt);
                        Line3D line2 = new Line3D(pt, line.StartPoint);
                        if (line1.Length > line2.Length)
                        {
                            lsMidPt.Add(line.StartPoint);
                            line = line1;
                        }
                        else
                        {
                            lsMidPt.Add(line.EndPoint);
                            line = line2;
                        }
                    }
                    else
                    {
                        // Points on the line other than its two ends are interior points.
                        if (!pt.Equals(line.StartPoint) && !pt.Equals(line.EndPoint))
                        {
                            lsMidPt.Add(pt);
                        }
                    }
                }

                // The extreme points are mapped back to their nodes through the parallel lists
                // lineP3Ds and lineNodes, and the member's nElemK element is stretched between
                // them.
                int iStart = lineNodes[lineP3Ds.IndexOf(line.StartPoint)].ID;
                int iEnd = lineNodes[lineP3Ds.IndexOf(line.EndPoint)].ID;
                ((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId1 = iStart;
                ((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId2 = iEnd;

                List<Node> lsMidNode = lsMidPt.Select(pt => lineNodes[lineP3Ds.IndexOf(pt)]).ToList();
                // Each child element is then removed from the pool, leaving the member as nElemK
                // alone.
                foreach (int childElemId in member.lstElemK.Cast<int>())
                {
                    elementPool.RemoveAt(elementPool.IndexOfValue(childElemId));
                }
                memberFreeNodes.Add(member, lsMidNode);
            }

            // Iterates over a copy because handled members are removed from memberFreeNodes inside
            // the loop.
            foreach (Member member in new List<Member>(memberFreeNodes.Keys))
            {
                List<Node> lsMidNode = new List<Node>();
                // Keeps the interior nodes still used by some element in the pool, with one entry
                // per use.
                foreach (int node in elementPool.Keys.Cast<Element>().SelectMany(element => element.GetNodeList()))
                {
                    lsMidNode.AddRange(memberFreeNodes[member].Where(nodeToDel => nodeToDel.ID.Equals(node)));
                }
                // With no such node, the member stays in memberFreeNodes and is removed from the
                // member pool further down.
                if (lsMidNode.Count <= 0)
                    continue;

                List<Element> addedEle = new List<Element>();
                ArrayList addEleID = new ArrayList();
                // The two end nodes and the used interior nodes are ordered by X, then Y, then Z,
                // and the chain is rebuilt. nElemK runs from the first node to the second, and one
                // element is added for each following pair.
                List<Node> lsAllNode = new List<Node>() { (Node)nodePool.GetObjectByValue(((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId1), (Node)nodePool.GetObjectByValue(((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId2) };
                lsAllNode.AddRange(lsMidNode);
                // Sorted by X, then Y, then Z.
                List<Node> lsOrderedNode = lsAllNode.OrderBy(n => n.X).ThenBy(n => n.Y).ThenBy(n=>n.Z).ToList();
                if (lsOrderedNode.Count <= 2)
                    continue;

                ((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId1 = lsOrderedNode[0].ID;
                ((Element)elementPool.GetObjectByValue(member.nElemK)).nodeId2 = lsOrderedNode[1].ID;

                for (int idx = 1; idx < lsOrderedNode.Count - 1; idx++)
                {
                    // Rebuilt segments reuse the member's old child ids in order, so lstElemK must
                    // hold at least as many ids as there are new segments.
                    Element tempElement = new Element((Element)elementPool.GetObjectByValue(member.nElemK)) { ID = member.lstElemK.Cast<int>().ToList()[idx - 1], nodeId1 = lsOrderedNode[idx].ID, nodeId2 = lsOrderedNode[idx + 1].ID };
                    addEleID.Add(tempElement.ID);
                    addedEle.Add(tempElement);
                }

                foreach (Element element in addedEle)
                {
                    AddElement(element);
                }

                ((Member)memberPool.GetObjectByValue(member.ID)).lstElemK = addEleID;
                memberFreeNodes.Remove(member);
            }

            // Members left here had no interior node in use elsewhere and are taken out of the
            // member pool; their nElemK element stays in the element pool.
            foreach (Member member in memberFreeNodes.Keys)
            {
                memberPool.Remove(member);
            }

            // Clears the nodes left unused by the collapsed members and removed children.
            DeleteFreeNodes();
        }

        /// <summary>
        /// Removes each node whose id no element references through GetNodeList. Referenced ids
        /// that are not in the node pool are ignored.
        /// </summary>
        private void DeleteFreeNodes()
        {
            NorbeviaDataPool elementPool = GetElementPool();
            NorbeviaDataPool nodePool = GetNodePool();
            List<int> nodeList = new List<int>();
            // The query checks nodeList while the loop is filling it, so each referenced id is
            // added only once.
            foreach (int key in elementPool.Keys.Cast<Element>().SelectMany(elementIn => elementIn.GetNodeList(),
                (elementIn, nodeid) => new { elementIn, nodeid }).Where(t => !nodeList.Contains(t.nodeid)).Select(t => t.nodeid))
            {
                nodeList.Add(key);
            }

            // ToList takes a snapshot of the ids to delete, so the node pool is not changed while
            // its Values are being enumerated.
            foreach (int node in nodePool.Values.Cast<int>().Where(node => !nodeList.Contains(node)).ToList())
            {
                nodePool.RemoveAt(nodePool.IndexOfValue(node));
            }
        }

        /// <summary>
        /// Adds to MapMaterialService each pooled material whose name it does not yet know; names
        /// it already has are left as they are.
        /// </summary>
        private void CheckMaterialDB()
        {
            foreach (Material material in convertPool["*MATERIAL"].DataPool.Keys)
            {
                if (!MapMaterialService.INST.ExitDataDB(material.strName))
                {
                    MapMaterialService.INST.AddDataDB(material);
                }
            }
        }

        /// <summary>
        /// Registers sections unknown to MapSectionService by full name, with their sizes converted
        /// through ConvertImpSectDataLenth on copySection before AddDataDB. ImportModelData calls
        /// this before InitialSrcUnit resets the unit managers, so the conversion still runs from
        /// the file's length unit.
        /// </summary>
        private void CheckSectionDB()
        {
            foreach (Section section in convertPool["*SECTION"].DataPool.Keys)
            {
                if (!MapSectionService.INST.ExitDataDB(section.strFullName))
                {
                    Section copySection = new Section(section);
                    // Both size arrays are walked with m_Sect1's length, so m_Sect2.dSize must be
                    // at least as long.
                    for (int i = 0; i < copySection.m_Sect1.dSize.Length; i++)
                    {
                        copySection.m_Sect1.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertImpSectDataLenth(copySection.m_Sect1.dSize[i]);
                        copySection.m_Sect2.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertImpSectDataLenth(copySection.m_Sect2.dSize[i]);
                    }
                    MapSectionService.INST.AddDataDB(copySection);
                }
            }
        }

        /// <summary>
        /// Registers the thicknesses used by PLATE and PLANE elements with MapThicknessService,
        /// keyed by DBName and a curved flag. A PLATE counts as curved unless IsSameZPlane holds
        /// for its first three nodes, and a PLANE is registered as flat. Elements whose proId finds
        /// no thickness are skipped.
        /// </summary>
        private void CheckThickDB()
        {
            foreach (Element element in convertPool["*ELEMENT"].DataPool.Keys)
            {
                if (element.elementType == ElementType.PLATE)
                {
                    bool isPlateCurve = true;
                    Node node1 = FindNode(element.nodeId1);
                    Node node2 = FindNode(element.nodeId2);
                    Node node3 = FindNode(element.nodeId3);
                    if (NorbeviaUtil.IsSameZPlane(node1, node2, node3))
                    {
                        isPlateCurve = false;
                    }

                    Thickness thickness = (Thickness)convertPool["*THICKNESS"].FindData(element.proId);
                    if (null != thickness && !MapThicknessService.INST.ExitDataDB(thickness.DBName, isPlateCurve))
                    {
                        MapThicknessService.INST.AddDataDB(thickness.DBName, thickness, isPlateCurve);
                    }
                }
                else if (element.elementType == ElementType.PLANE)
                {
                    Thickness thickness = (Thickness)convertPool["*THICKNESS"].FindData(element.proId);
                    if (null != thickness && !MapThicknessService.INST.ExitDataDB(thickness.DBName, false))
                    {
                        MapThicknessService.INST.AddDataDB(thickness.DBName, thickness, false);
                    }
                }
            }
        }

        /// <summary>
        /// Copies host-application references (AppRef) onto the imported objects by matching each
        /// object's record key. Thicknesses, nodes, elements, frame releases and load-to-mass use
        /// the numeric ID; materials, sections, cases, combinations, floor-load types and load
        /// groups use the name; the per-case loads and floor loads use GetRefKey; rigid links use
        /// the main node id. Objects with no record keep their ForeignID.
        /// </summary>
        public void CheckImportRefRecords()
        {
            // tempRecord is reused for every lookup. FindData fills it when a key matches, and it
            // is read only inside the matching branch.
            IRefRecordPool recordPool = null;
            RefRecord tempRecord = null;

            recordPool = RefRecordService.INST.FindRecordPool("*MATERIAL");
            foreach (Material matlData in convertPool["*MATERIAL"].DataPool.Keys)
            {
                if (recordPool.FindData(matlData.strName, ref tempRecord))
                {
                    matlData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*SECTION");
            foreach (Section sectData in convertPool["*SECTION"].DataPool.Keys)
            {
                if (recordPool.FindData(sectData.strFullName, ref tempRecord))
                {
                    sectData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*THICKNESS");
            foreach (Thickness thickData in convertPool["*THICKNESS"].DataPool.Keys)
            {
                if (recordPool.FindData(thickData.ID.ToString(), ref tempRecord))
                {
                    thickData.ForeignID = tempRecord.AppRef;
                }
            }

            // LogService's static StartWatch and EndWatch time the stretch from nodes to load
            // groups.
            LogService.StartWatch();
            recordPool = RefRecordService.INST.FindRecordPool("*NODE");
            foreach (IJalnodexObject nodeData in convertPool["*NODE"].DataPool.Keys)
            {
                if (recordPool.FindData(nodeData.ID.ToString(), ref tempRecord))
                {
                    nodeData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*ELEMENT");
            foreach (Element eleData in convertPool["*ELEMENT"].DataPool.Keys)
            {
                if (recordPool.FindData(eleData.ID.ToString(), ref tempRecord))
                {
                    eleData.ForeignID = tempRecord.AppRef;
                    // ForeignRef holds the text written by CheckExportRefRecords: JustLine, then
                    // StartOffset[0..2] and EC1, then EndOffset[0..2] and EC2, with the three
                    // parts separated by ':'. Exactly three parts are required, so a JustLine
                    // containing ':' leaves the offsets unread.
                    if (!string.IsNullOrEmpty(tempRecord.ForeignRef))
                    {
                        string[] jalnodexRef = tempRecord.ForeignRef.Split(':');
                        if (jalnodexRef.Length == 3)
                        {
                            eleData.JustLine = jalnodexRef[0];
                            // The offsets are separated by "-". Only a "-" after a digit separates,
                            // so a negative value such as -0.10 keeps its sign.
                            string[] tempOffset = Regex.Split(jalnodexRef[1], "(?<=[0-9])-");
                            if (tempOffset.Length == 4)
                            {
                                // Example: "0.00--0.10-0.25-0.00" splits into 0.00, -0.10, 0.25
                                // and 0.00, which fill StartOffset[0..2] and EC1. A part that does
                                // not give exactly four pieces is skipped.
                                eleData.StartOffset[0] = Double.Parse(tempOffset[0]);
                                eleData.StartOffset[1] = Double.Parse(tempOffset[1]);
                                eleData.StartOffset[2] = Double.Parse(tempOffset[2]);
                                eleData.EC1 = Double.Parse(tempOffset[3]);
                            }
                            tempOffset = Regex.Split(jalnodexRef[2], "(?<=[0-9])-");
                            if (tempOffset.Length == 4)
                            {
                                eleData.EndOffset[0] = Double.Parse(tempOffset[0]);
                                eleData.EndOffset[1] = Double.Parse(tempOffset[1]);
                                eleData.EndOffset[2] = Double.Parse(tempOffset[2]);
                                eleData.EC2 = Double.Parse(tempOffset[3]);
                            }
                        }
                    }
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*STLDCASE");
            foreach (STLDCase caseData in convertPool["*STLDCASE"].DataPool.Keys)
            {
                if (recordPool.FindData(caseData.strName, ref tempRecord))
                {
                    caseData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOADCOMB");
            foreach (LoadComb caseData in convertPool["*LOADCOMB"].DataPool.Keys)
            {
                if (recordPool.FindData(caseData.strName, ref tempRecord))
                {
                    caseData.ForeignID = tempRecord.AppRef;
                }
            }

            // The *USE-STLD converter must be a CaseLoadConverter, or this cast throws. Loads are
            // looked up in one sub-pool per load case: concentrated loads by node id, beam loads
            // by GetRefKey.
            CaseLoadConverter loadCaseConvert = (CaseLoadConverter)convertPool["*USE-STLD"];
            Dictionary<string, List<ConLoad>> conLoadMap = loadCaseConvert.GetAllConLoad();
            foreach (string caseName in conLoadMap.Keys)
            {
                recordPool = RefRecordService.INST.FindSubRecordPool("*STLDCASE", caseName, "*CONLOAD");
                foreach (ConLoad conload in conLoadMap[caseName])
                {
                    if (recordPool.FindData(conload.nNodeK.ToString(), ref tempRecord))
                    {
                        conload.ForeignID = tempRecord.AppRef;
                    }
                }
            }

            Dictionary<string, List<BeamLoad>> beamLoadMap = loadCaseConvert.GetAllBeamLoad();
            foreach (string caseName in beamLoadMap.Keys)
            {
                recordPool = RefRecordService.INST.FindSubRecordPool("*STLDCASE", caseName, "*BEAMLOAD");
                foreach (BeamLoad beamLoad in beamLoadMap[caseName])
                {
                    if (recordPool.FindData(beamLoad.GetRefKey(), ref tempRecord))
                    {
                        beamLoad.ForeignID = tempRecord.AppRef;
                    }
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FLOADTYPE");
            foreach (FloorLoadType typeData in convertPool["*FLOADTYPE"].DataPool.Keys)
            {
                if (recordPool.FindData(typeData.strName, ref tempRecord))
                {
                    typeData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FLOORLOAD");
            foreach (FloorLoad floorLoad in convertPool["*FLOORLOAD"].DataPool.Keys)
            {
                if (recordPool.FindData(floorLoad.GetRefKey(), ref tempRecord))
                {
                    floorLoad.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*RIGIDLINK");
            foreach (Rigidlink ridlinkData in convertPool["*RIGIDLINK"].DataPool.Keys)
            {
                // Rigid links are matched by main node id, the key the file carries and the export
                // writes.
                if (recordPool.FindData(ridlinkData.nMainNodeK.ToString(), ref tempRecord))
                {
                    ridlinkData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FRAME-RLS");
            foreach (FrameRLS frameRLSData in convertPool["*FRAME-RLS"].DataPool.Keys)
            {
                if (recordPool.FindData(frameRLSData.ID.ToString(), ref tempRecord))
                {
                    frameRLSData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOADTOMASS");
            foreach (LoadMass massData in convertPool["*LOADTOMASS"].DataPool.Keys)
            {
                if (recordPool.FindData(massData.ID.ToString(), ref tempRecord))
                {
                    massData.ForeignID = tempRecord.AppRef;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOAD-GROUP");
            foreach (LoadGroup massData in convertPool["*LOAD-GROUP"].DataPool.Keys)
            {
                if (recordPool.FindData(massData.strName, ref tempRecord))
                {
                    massData.ForeignID = tempRecord.AppRef;
                }
            }
            LogService.EndWatch();
        }

        /// <summary>
        /// Writes the record key for every pooled object so a later import can map back to host
        /// objects. Materials and sections are keyed by name, rigid links by main node id and the
        /// other ID-keyed pools by numeric ID, so these keys line up with the lookups in
        /// CheckImportRefRecords only where the same field is used on both sides.
        /// </summary>
        public void CheckExportRefRecords()
        {
            IRefRecordPool recordPool = null;
            recordPool = RefRecordService.INST.FindRecordPool("*MATERIAL");
            foreach (Material matlData in convertPool["*MATERIAL"].DataPool.Keys)
            {
                recordPool.AddData(matlData.strName, matlData.ForeignID, matlData.strName);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*SECTION");
            foreach (Section sectData in convertPool["*SECTION"].DataPool.Keys)
            {
                recordPool.AddData(sectData.strFullName, sectData.ForeignID, sectData.strFullName);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*THICKNESS");
            foreach (Thickness thickData in convertPool["*THICKNESS"].DataPool.Keys)
            {
                // Thicknesses store their own ID both as the key and as the second AddData
                // argument, not ForeignID; load-to-mass records do the same below.
                recordPool.AddData(thickData.ID.ToString(), thickData.ID.ToString());
            }

            recordPool = RefRecordService.INST.FindRecordPool("*NODE");
            foreach (Node nodeData in convertPool["*NODE"].DataPool.Keys)
            {
                try
                {
                    recordPool.AddData(nodeData.ID.ToString(), nodeData.ForeignID);
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*ELEMENT");
            foreach (Element eleData in convertPool["*ELEMENT"].DataPool.Keys)
            {
                // Example: JustLine CC with StartOffset 0, -0.1 and 0.25 and EC1 0 gives the text
                // "CC:0.00--0.10-0.25-0.00:", followed by the end part built the same way. F2
                // keeps two decimals, so on import the offsets come back rounded to 0.01.
                string refInfo = string.Format("{0}:{1:F2}-{2:F2}-{3:F2}-{4:F2}:{5:F2}-{6:F2}-{7:F2}-{8:F2}",
                    eleData.JustLine, eleData.StartOffset[0], eleData.StartOffset[1], eleData.StartOffset[2], eleData.EC1,
                    eleData.EndOffset[0], eleData.EndOffset[1], eleData.EndOffset[2], eleData.EC2);
                recordPool.AddData(eleData.ID.ToString(), eleData.ForeignID, refInfo);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*STLDCASE");
            foreach (STLDCase caseData in convertPool["*STLDCASE"].DataPool.Keys)
            {
                recordPool.AddData(caseData.strName, caseData.ForeignID);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOADCOMB");
            foreach (LoadComb caseData in convertPool["*LOADCOMB"].DataPool.Keys)
            {
                // Load combinations are recorded by name with the fixed text "0" as their second
                // argument.
                recordPool.AddData(caseData.strName, "0");
            }

            CaseLoadConverter loadCaseConvert = (CaseLoadConverter)convertPool["*USE-STLD"];
            Dictionary<string, List<ConLoad>> conLoadMap = loadCaseConvert.GetAllConLoad();
            foreach (string caseName in conLoadMap.Keys)
            {
                recordPool = RefRecordService.INST.FindSubRecordPool("*STLDCASE", caseName, "*CONLOAD");
                foreach (ConLoad conload in conLoadMap[caseName])
                {
                    // Concentrated loads are keyed by node id within the case's sub-pool and carry
                    // the case name as extra text; beam loads below use GetRefKey as their key.
                    recordPool.AddData(conload.nNodeK.ToString(), conload.ForeignID, caseName);
                }
            }

            Dictionary<string, List<BeamLoad>> beamLoadMap = loadCaseConvert.GetAllBeamLoad();
            foreach (string caseName in beamLoadMap.Keys)
            {
                recordPool = RefRecordService.INST.FindSubRecordPool("*STLDCASE", caseName, "*BEAMLOAD");
                foreach (BeamLoad beamLoad in beamLoadMap[caseName])
                {
                    recordPool.AddData(beamLoad.GetRefKey(), beamLoad.ForeignID, caseName);
                }
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FLOADTYPE");
            foreach (FloorLoadType typeData in convertPool["*FLOADTYPE"].DataPool.Keys)
            {
                recordPool.AddData(typeData.strName, typeData.ForeignID);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FLOORLOAD");
            foreach (FloorLoad floorLoad in convertPool["*FLOORLOAD"].DataPool.Keys)
            {
                recordPool.AddData(floorLoad.GetRefKey(), floorLoad.ForeignID);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*FRAME-RLS");
            foreach (FrameRLS frameData in convertPool["*FRAME-RLS"].DataPool.Keys)
            {
                recordPool.AddData(frameData.ID.ToString(), frameData.ForeignID);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*RIGIDLINK");
            foreach (Rigidlink rigidLink in convertPool["*RIGIDLINK"].DataPool.Keys)
            {
                recordPool.AddData(rigidLink.nMainNodeK.ToString(), rigidLink.ForeignID);
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOADTOMASS");
            foreach (LoadMass massData in convertPool["*LOADTOMASS"].DataPool.Keys)
            {
                recordPool.AddData(massData.ID.ToString(), massData.ID.ToString());
            }

            recordPool = RefRecordService.INST.FindRecordPool("*LOAD-GROUP");
            foreach (LoadGroup massData in convertPool["*LOAD-GROUP"].DataPool.Keys)
            {
                // Load groups are keyed by name, with their numeric ID as the stored value.
                recordPool.AddData(massData.strName, massData.ID.ToString());
            }
        }

        /// <summary>
        /// key:nodeID, value:elementID
        /// </summary>
        public Dictionary<int, List<int>> GetNodeJoins()
        { 
            // Builds a map from node id to element ids, using nodeId1 to nodeId4 of each element;
            // no further node slots are read. Example: element 5 on nodes 1 and 2 and element 6 on
            // nodes 2 and 3 give {1: [5], 2: [5, 6], 3: [6]}, with slots holding 0 left out by
            // AddNodeJoins.
            Dictionary<int, List<int>> nodeJoins = new Dictionary<int, List<int>>();
            System.Collections.IEnumerator e = GetElementPool().Keys.GetEnumerator();
            while (e.MoveNext())
            {
                Element element = e.Current as Element;
                AddNodeJoins(element.nodeId1, element.ID, ref nodeJoins);
                AddNodeJoins(element.nodeId2, element.ID, ref nodeJoins);
                AddNodeJoins(element.nodeId3, element.ID, ref nodeJoins);
                AddNodeJoins(element.nodeId4, element.ID, ref nodeJoins);
            }
            return nodeJoins;
        }

        /// <summary>
        /// Ignores ids below 1, which covers empty node slots. An element that names the same node
        /// twice is listed twice for it.
        /// </summary>
        private void AddNodeJoins(int nodeId, int elemId, ref Dictionary<int, List<int>> nodeJoins)
        {
            if (nodeId < 1)
                return;

            if (nodeJoins.ContainsKey(nodeId))
            {
                nodeJoins[nodeId].Add(elemId);
            }
            else
            {
                List<int> elemIds = new List<int>();
                elemIds.Add(elemId);
                nodeJoins.Add(nodeId, elemIds);
            }
        }

        /// <summary>
        /// Re-types this model's elements using member types and node coordinates from sourceModel,
        /// so element and node ids must match between the two models. A BEAM element takes its type
        /// from the member type when that is BEAM, COLUMN or BRACE; otherwise its geometry decides.
        /// A PLATE becomes PLANE when its first three nodes lie in one Z plane, and TRUSS, TENSTR,
        /// AREA and PLANE elements keep their type.
        /// </summary>
        public void JustifyElementType(JalnodexConvertService sourceModel, double beamAngle = 15, double columnAngle = 75)
        {
            System.Collections.IEnumerator e = GetElementPool().Keys.GetEnumerator();
            // The as-cast yields null when *MEMBERTYPE is not a MemberTypeConverter, and the first
            // BEAM element then throws.
            MemberTypeConverter memberTypeConvertService = sourceModel.GetConvert("*MEMBERTYPE") as MemberTypeConverter;
            while (e.MoveNext())
            {
                Element element = e.Current as Element;
                if (element.elementType == ElementType.BEAM)
                {
                    // Member types map as follows: BEAM stays BEAM, COLUMN becomes TRUSS and BRACE
                    // becomes TENSTR.
                    MEMBERTYPE memberType = memberTypeConvertService.GetType(element.ID);
                    if (memberType == MEMBERTYPE.BEAM)
                    {
                        element.elementType = ElementType.BEAM;
                    }
                    else if (memberType == MEMBERTYPE.COLUMN)
                    {
                        element.elementType = ElementType.TRUSS;
                    }
                    else if (memberType == MEMBERTYPE.BRACE)
                    {
                        element.elementType = ElementType.TENSTR;
                    }
                    else
                    {
                        Node node11 = sourceModel.FindNode(element.nodeId1);
                        Node node12 = sourceModel.FindNode(element.nodeId2);
                        // Geometry rule: different XY with the same Z gives BEAM, different XY
                        // with different Z is classified by GetZDegree, same XY with different Z
                        // gives TRUSS, and same XY with the same Z gives BEAM.
                        if (!NorbeviaUtil.IsSameXY(node11, node12))
                        {
                            if (NorbeviaUtil.IsSameZ(node11, node12))
                            {
                                element.elementType = ElementType.BEAM;
                            }
                            else
                            {
                                double zDegree = NorbeviaUtil.GetZDegree(node11, node12);
                                // The thresholds are strict. With the defaults 15 and 75, an angle
                                // of 10 gives BEAM, 80 gives TRUSS, and 15, 30 or 75 give TENSTR.
                                if (zDegree < beamAngle)
                                {
                                    element.elementType = ElementType.BEAM;
                                }
                                else if (zDegree > columnAngle)
                                {
                                    element.elementType = ElementType.TRUSS;
                                }
                                else
                                {
                                    element.elementType = ElementType.TENSTR;
                                }
                            }
                        }
                        else if (!NorbeviaUtil.IsSameZ(node11, node12))
                        {
                            element.elementType = ElementType.TRUSS;
                        }
                        else
                        {
                            element.elementType = ElementType.BEAM;
                        }
                    }
                }
                else if (element.elementType == ElementType.TRUSS)
                {
                    element.elementType = ElementType.TRUSS;
                }
                else if (element.elementType == ElementType.TENSTR)
                {
                    element.elementType = ElementType.TENSTR;
                }
                else if (element.elementType == ElementType.AREA)
                {
                    element.elementType = ElementType.AREA;
                }
                else if (element.elementType == ElementType.PLANE)
                {
                    element.elementType = ElementType.PLANE;
                }
                else if (element.elementType == ElementType.PLATE)
                {
                    Node node11 = sourceModel.FindNode(element.nodeId1);
                    Node node12 = sourceModel.FindNode(element.nodeId2);
                    Node node13 = sourceModel.FindNode(element.nodeId3);
                    if (NorbeviaUtil.IsSameZPlane(node11, node12, node13))
                    {
                        element.elementType = ElementType.PLANE;
                    }
                    else
                    {
                        element.elementType = ElementType.PLATE;
                    }
                }
            }
        }

        /// <summary>
        /// Takes the first non-empty, non-comment line after *UNIT, with force before length, and
        /// sets both unit managers to convert from those units into the destination units. The load
        /// manager also receives them through SetJalnodexConvert. Returns false when there is no
        /// *UNIT line or no data line after it. The line after *UNIT is taken even if it is another
        /// '*' header.
        /// </summary>
        protected bool ReadUnit(ref List<string> arrLine)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            bool bRead1 = false;
            string strWords = "";
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                else if (bRead && strLine.Length > 0)
                {
                    strWords = strLine;
                    bRead1 = true;
                    break;
                }
                else if (strLine.StartsWith("*UNIT"))
                {
                    bRead = true;
                    continue;
                }
            }
            if (bRead1)
            {
                // The fields are not trimmed, so any space after a comma stays in the unit strings
                // passed to the unit managers and stored in strJalnodexUnitLength. A line with no comma
                // throws IndexOutOfRangeException here.
                string[] arrWord = strWords.Split(',');
                // Example: "KN,MM" gives force KN and length MM, and the value MM is also stored
                // in strJalnodexUnitLength.
                string strLengthUnit = arrWord[1];
                string strForceUnit = arrWord[0];
                strJalnodexUnitLength = strLengthUnit;
                IUnitMgr.Instance().GeomUnitMgr.Initial(strLengthUnit, strForceUnit, strDes_Length, strDes_Force);
                IUnitMgr.Instance().LoadUnitMgr.Initial(strLengthUnit, strForceUnit, strDes_Length, strDes_Force);
                IUnitMgr.Instance().LoadUnitMgr.SetJalnodexConvert(strLengthUnit, strForceUnit);
            }
            return bRead1;
        }

        /// <summary>
        /// Stores the whole trimmed first data line after *VERSION in VerStr, without splitting it,
        /// and returns whether such a line was found. Like ReadUnit, it does not stop at a
        /// following header.
        /// </summary>
        protected bool ReadVersion(ref List<string> arrLine, ref string VerStr)
        {
            int nTotalRows = arrLine.Count;
            string strLine;
            bool bRead = false;
            bool bRead1 = false;
            for (int i = 0; i < nTotalRows; i++)
            {
                strLine = arrLine[i].Trim();
                if (strLine.StartsWith(";"))
                {
                    continue;
                }
                else if (bRead && strLine.Length > 0)
                {
                    VerStr = strLine;
                    bRead1 = true;
                    break;
                }
                else if (strLine.StartsWith("*VERSION"))
                {
                    bRead = true;
                    continue;
                }
            }
            return bRead1;
        }

        /// <summary>
        /// The grid-line helpers cast the *GRIDLINE converter to GridLineConverter; AddX and AddY
        /// each take a single coordinate.
        /// </summary>
        public void AddGridLineX(double dX)
        {
            ((GridLineConverter)convertPool["*GRIDLINE"]).AddX(dX);
        }

        public void AddGridLineY(double dY)
        {
            ((GridLineConverter)convertPool["*GRIDLINE"]).AddY(dY);
        }

        public NorbeviaDataPool GetGridLinePool()
        {
            return convertPool["*GRIDLINE"].DataPool;
        }

        public void AddGridLine(GridLine gridLine)
        {
            ((GridLineConverter)convertPool["*GRIDLINE"]).AddData(gridLine);
        }

        /// <summary>
        /// Returns the value produced by the node converter's AddData.
        /// </summary>
        public int AddNode(Node node)
        {
            return convertPool["*NODE"].AddData(node);
        }

        /// <summary>
        /// Adds a node only when FindNode returns -1 for these coordinates; otherwise it returns
        /// the id of the node already there. Two calls with equal coordinates therefore yield one
        /// node.
        /// </summary>
        public int AddNode(double x, double y, double z)
        {
            if (FindNode(x, y, z) == -1)
            {
                Node node = NorbeviaDataCreator.INST.CreateNode(x, y, z);
                return AddNode(node);
            }

            return FindNode(x, y, z);
        }

        /// <summary>
        /// No coordinate check is made here; the node gets the given id even if another node sits
        /// at the same point.
        /// </summary>
        public int AddNode(int id, double x, double y, double z)
        {
            Node node = NorbeviaDataCreator.INST.CreateNode(x, y, z);
            node.ID = id;
            return AddNode(node);
        }

        /// <summary>
        /// The story tolerance is 0.5 for m, 5 for cm and 500 for any other destination unit, mm
        /// included. The comparison is case-sensitive, so "M" falls through to 500.
        /// </summary>
        public Dictionary<double, List<Node>> GetStoryNodeMap()
        {
            double MIN_DIF_Z = 500;
            if (strDes_Length.Equals("m"))
            {
                MIN_DIF_Z = 0.5;
            }
            else if (strDes_Length.Equals("cm"))
            {
                MIN_DIF_Z = 5;
            }

            return ((NodeConverter)convertPool["*NODE"]).GetStoryNodeMap(MIN_DIF_Z);
        }

        public Node FindNode(int id)
        {
            return (Node)convertPool["*NODE"].FindData(id);
        }

        /// <summary>
        /// Calls ToPoint3D on FindNode's result without a check, so the id must exist in the node
        /// pool.
        /// </summary>
        public Point3D GetNodePoint3D(int id)
        {
            return FindNode(id).ToPoint3D();
        }

        public int FindNode(double x, double y, double z)
        {
            return ((NodeConverter)convertPool["*NODE"]).FindNode(x, y, z);
        }

        public NorbeviaDataPool GetNodePool()
        {
            return convertPool["*NODE"].DataPool;
        }

        public NorbeviaDataPool GetMaterialPool()
        {
            return convertPool["*MATERIAL"].DataPool;
        }

        public Element FindElement(int id)
        {
            return (Element)convertPool["*ELEMENT"].FindData(id);
        }

        public void RemoveElement(int id)
        {
            convertPool["*ELEMENT"].RemoveData(id);
        }

        public int AddElement(Element elem)
        {
            return convertPool["*ELEMENT"].AddData(elem);
        }

        /// <summary>
        /// ID defaults to 0 and the foreign id and justification to empty text. The element is
        /// created by NorbeviaDataCreator, then given foreignId and justLine before it is added.
        /// </summary>
        public int AddElement(ElementType elementType, int matlId, int proId, int nodeId1, int nodeId2, double angle, int ID = 0, string foreignId = "", string justLine = "")
        {
            Element elem = NorbeviaDataCreator.INST.CreateElement(elementType, matlId, proId, nodeId1, nodeId2, angle, ID);
            elem.ForeignID = foreignId;
            elem.JustLine = justLine;
            return AddElement(elem);
        }

        /// <summary>
        /// Walks nodeList from the end in steps of two, pairing nodeList[i] with nodeList[i - 1].
        /// For [a, b, c, d] it adds d-c and then b-a; for the odd list [a, b, c] it adds only c-b,
        /// and a gets no element. The returned ids follow that order.
        /// </summary>
        public IntList AddElement(ElementType elementType, int matlId, int proId, IntList nodeList, double angle)
        {
            IntList elementIds = new IntList();
            for (int i = nodeList.Count - 1; i > 0; i -= 2)
            {
                int elementId = AddElement(elementType, matlId, proId, nodeList[i], nodeList[i - 1], angle);
                elementIds.Add(elementId);
            }

            return elementIds;
        }

        public int AddElement(int id, ElementType elementType, int nodeId1, int nodeId2, int nodeId3, int nodeId4, double angle, string foreignId = "", string justLine = "")
        {
            Element elem = NorbeviaDataCreator.INST.CreateElement(id, elementType, nodeId1, nodeId2, nodeId3, nodeId4, angle);
            elem.ForeignID = foreignId;
            elem.JustLine = justLine;
            return AddElement(elem);
        }

        public int AddElement(ElementType elementType, int matlId, int proId, int nodeId1, int nodeId2, int nodeId3, int nodeId4, int iSub, int iWallMembID, int Id = 0, string foreignId = "", string justLine = "")
        {
            Element elem = NorbeviaDataCreator.INST.CreateElement(elementType, matlId, proId, nodeId1, nodeId2, nodeId3, nodeId4, iSub, iWallMembID, Id);
            elem.ForeignID = foreignId;
            elem.JustLine = justLine;
            return AddElement(elem);
        }

        public int FindElement(ElementType elementType, int nodeId1, int nodeId2, double angle)
        {
            return ((ElementConverter)convertPool["*ELEMENT"]).FindElement(elementType, nodeId1, nodeId2, angle);
        }

        public int FindElement(ElementType elementType, int nodeId1, int nodeId2, int nodeId3, int nodeId4)
        {
            return ((ElementConverter)convertPool["*ELEMENT"]).FindElement(elementType, nodeId1, nodeId2, nodeId3, nodeId4);
        }

        public NorbeviaDataPool GetElementPool()
        {
            return convertPool["*ELEMENT"].DataPool;
        }

        public int AddOffset(int id, double dx, double dy)
        {
            Offset offset1 = NorbeviaDataCreator.INST.CreateOffset(id, dx, dy);
            return convertPool["*OFFSET"].AddData(offset1);
        }

        public int AddOffset(int id, double dx1, double dy1, double dz1, double dx2, double dy2, double dz2)
        {
            Offset offset1 = NorbeviaDataCreator.INST.CreateOffset(id, dx1, dy1, dz1, dx2, dy2, dz2);
            return convertPool["*OFFSET"].AddData(offset1);
        }

        public NorbeviaDataPool GetOffsetPool()
        {
            return convertPool["*OFFSET"].DataPool;
        }

        public Offset FindOffset(int id)
        {
            return (Offset)convertPool["*OFFSET"].FindData(id);
        }

        public Material FindMatl(int id)
        {
            return (Material)convertPool["*MATERIAL"].FindData(id);
        }

        public void RemoveMatl(int id)
        {
            convertPool["*MATERIAL"].RemoveData(id);
        }

        public int AddMatl(Material matl)
        {
            return convertPool["*MATERIAL"].AddData(matl);
        }

        public int AddMatlCopy(Material matl)
        {
            Material tempMatl = NorbeviaDataCreator.INST.CreateMaterial(matl);
            return convertPool["*MATERIAL"].AddData(tempMatl);
        }

        public int AddMatl(MaterialType matType, string strName, double dSpheat, double dHeatco, bool bMass, string strDBName, string strCode)
        {
            Material matl = NorbeviaDataCreator.INST.CreateMaterial(matType, strName, dSpheat, dHeatco, bMass, strDBName, strCode);
            return AddMatl(matl);
        }

        public int GetMatlCount()
        {
            return ((MaterialConverter)convertPool["*MATERIAL"]).GetCount();
        }

        public NorbeviaDataPool GetMatlPool()
        {
            return convertPool["*MATERIAL"].DataPool;
        }

        public int GetConcMatlId()
        {
            return ((MaterialConverter)convertPool["*MATERIAL"]).GetConcMatlId();
        }

        public int FindMatl(MaterialType matType, string strName, string strDBName)
        {
            return ((MaterialConverter)convertPool["*MATERIAL"]).FindMat(matType, strName, strDBName);
        }

        public int FindMatl(string strName)
        {
            return ((MaterialConverter)convertPool["*MATERIAL"]).FindMat(strName);
        }

        public int FindMatl(MaterialType matType, string strName, double dElast, double dPoisn, double dThermal, double dDen, double fy, double fu, double dFci)
        {
            return ((MaterialConverter)convertPool["*MATERIAL"]).FindMat(matType, strName, dElast, dPoisn, dThermal, dDen);
        }

        public Section FindSection(int id)
        {
            return (Section)convertPool["*SECTION"].FindData(id);
        }

        public void RemoveSection(int id)
        {
            convertPool["*SECTION"].RemoveData(id);
        }

        public int AddSection(Section data)
        {
            return convertPool["*SECTION"].AddData(data);
        }

        public int AddSectionCopy(Section dataCode)
        {
            Section data = NorbeviaDataCreator.INST.CreateSection(dataCode);
            return AddSection(data);
        }

        public int AddSection(SectionType type, string strFlag, string strOffset, bool bSD, string strShape, string strCode, string strName)
        {
            Section sect = NorbeviaDataCreator.INST.CreateSection(type, strFlag, strOffset, bSD, strShape, strCode, strName);
            return AddSection(sect);
        }

        public int AddSection(SectionType type, string strFlag, string Offtype, bool bSD, string strShape, double dSize1, double dSize2, double dSize3, double dSize4, double dSize5)
        {
            Section sect = NorbeviaDataCreator.INST.CreateSection(type, strFlag, Offtype, bSD, strShape, dSize1, dSize2, dSize3, dSize4, dSize5);
            return AddSection(sect);
        }

        public int FindSection(string strName, string strCode)
        {
            return ((SectionConverter)convertPool["*SECTION"]).FindSect(strName, strCode);
        }

        public int FindSection(string strName)
        {
            return ((SectionConverter)convertPool["*SECTION"]).FindSect(strName);
        }

        public int FindSection(string strFlag, double dSize1, double dSize2, double dSize3, double dSize4, double dSize5)
        {
            return ((SectionConverter)convertPool["*SECTION"]).FindSect(strFlag, dSize1, dSize2, dSize3, dSize4, dSize5);
        }

        public NorbeviaDataPool GetSectionPool()
        {
            return convertPool["*SECTION"].DataPool;
        }

        public Thickness FindThickness(int id)
        {
            return (Thickness)convertPool["*THICKNESS"].FindData(id);
        }

        public void RemoveThickness(int id)
        {
            convertPool["*THICKNESS"].RemoveData(id);
        }

        public int AddThickness(Thickness data)
        {
            return convertPool["*THICKNESS"].AddData(data);
        }

        public int AddThicknessCopy(Thickness dataCode)
        {
            Thickness tempData = NorbeviaDataCreator.INST.CreateThickness(dataCode);
            return convertPool["*THICKNESS"].AddData(tempData);
        }

        /// <summary>
        /// The id, 0 by default, is set on the created thickness before it is added.
        /// </summary>
        public int AddThickness(string strName, bool bSame, double dThickIn, double dThickOut, int id = 0)
        {
            Thickness data = NorbeviaDataCreator.INST.CreateThickness(strName, bSame, dThickIn, dThickOut);
            data.ID = id;
            return AddThickness(data);
        }

        public int FindThickness(double dThickIn, double dThickOut)
        {
            return ((ThicknessConverter)convertPool["*THICKNESS"]).FindThickness(dThickIn, dThickOut);
        }

        public NorbeviaDataPool GetThicknessPool()
        {
            return convertPool["*THICKNESS"].DataPool;
        }

        public void AddConstraint(Constraint data)
        {
            convertPool["*CONSTRAINT"].AddData(data);
        }

        public void AddConstraint(int nNodeK, string ConstFlag, string strGroup)
        {
            Constraint data = NorbeviaDataCreator.INST.CreateConstraint(nNodeK, ConstFlag, strGroup);
            AddConstraint(data);
        }

        public void AddConstraint(int nNodeK, int nDx, int nDy, int nDz, int nRx, int nRy, int nRz, string strGroup)
        {
            Constraint Constr = NorbeviaDataCreator.INST.CreateConstraint(nNodeK, nDx, nDy, nDz, nRx, nRy, nRz, strGroup);
            AddConstraint(Constr);
        }
        public NorbeviaDataPool GetConstraintPool()
        {
            return convertPool["*CONSTRAINT"].DataPool;
        }

        public Constraint FindConstraint(int id)
        {
            return (Constraint)convertPool["*CONSTRAINT"].FindData(id);
        }

        public void AddSpring(Spring data)
        {
            convertPool["*SPRING"].AddData(data);
        }

        public void AddSpring(int nNodeK, double dSDx, double dSDy, double dSDz, double dSRx, double dSRy, double dSRz, string strGroup)
        {
            Spring data = NorbeviaDataCreator.INST.CreateSpring(nNodeK, dSDx, dSDy, dSDz, dSRx, dSRy, dSRz, strGroup);
            AddSpring(data);
        }

        public NorbeviaDataPool GetSpringPool()
        {
            return convertPool["*SPRING"].DataPool;
        }

        public void AddFrameRLS(FrameRLS data)
        {
            convertPool["*FRAME-RLS"].AddData(data);
        }

        public void AddFrameRLS(int iElemK, bool bValue, string strFlagi, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi, string strFlagj, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, string strGroup)
        {
            FrameRLS data = NorbeviaDataCreator.INST.CreateFrameRLS(iElemK, bValue, strFlagi, dFxi, dFyi, dFzi, dMxi, dMyi, dMzi, strFlagj, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);
            AddFrameRLS(data);
        }

        public void AddFrameRLS(int iElemK, bool bValue, int releaseCount1, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi, int releaseCount2, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, string strGroup)
        {
            FrameRLS data = NorbeviaDataCreator.INST.CreateFrameRLS(iElemK, bValue, dFxi, dFyi, dFzi, dMxi, dMyi, dMzi, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);
            AddFrameRLS(data);
        }

        public NorbeviaDataPool GetFrameRLSPool()
        {
            return convertPool["*FRAME-RLS"].DataPool;
        }

        public FrameRLS FindFrameRLS(int id)
        {
            return (FrameRLS)convertPool["*FRAME-RLS"].FindData(id);
        }

        public void AddRigidlink(Rigidlink data)
        {
            convertPool["*RIGIDLINK"].AddData(data);
        }

        public void AddRigidlink(int nMainNodeK, int nSubNodeK)
        {
            Rigidlink data = NorbeviaDataCreator.INST.CreateRigidlink(nMainNodeK, nSubNodeK);

            AddRigidlink(data);
        }

        public Rigidlink FindRigidlink(int MainId)
        {
            return ((RigidlinkConverter)convertPool["*RIGIDLINK"]).FindRigidlink(MainId);
        }

        public NorbeviaDataPool GetRigidlinkPool()
        {
            return convertPool["*RIGIDLINK"].DataPool;
        }

        public void AddSTLDCase(STLDCase data)
        {
            convertPool["*STLDCASE"].AddData(data);
        }

        public void AddSTLDCase(string strName, LoadCaseType nType, string strDesc)
        {
            STLDCase data = NorbeviaDataCreator.INST.CreateSTLDCase(strName, nType, strDesc);
            AddSTLDCase(data);
        }

        public bool ExistSTLDCase(string caseName)
        {
            return ((STLDCaseConverter)convertPool["*STLDCASE"]).Exist(caseName);
        }

        public STLDCase FindSTLDCase(string caseName)
        {
            return ((STLDCaseConverter)convertPool["*STLDCASE"]).FindLoadCase(caseName);
        }

        public NorbeviaDataPool GetSTLDCasePool()
        {
            return convertPool["*STLDCASE"].DataPool;
        }

        public NorbeviaDataPool GetLoadMassPool()
        {
            return convertPool["*LOADTOMASS"].DataPool;
        }

        public void AddLoadMass(LoadMass data)
        {
            convertPool["*LOADTOMASS"].AddData(data);
        }

        /// <summary>
        /// Skips a story whose elevation is within 0.01 of any pooled story, measured in
        /// destination length units. For example, 3.005 is skipped against 3.0, while 3.02 would be
        /// added. The loop reads every story even after a match is found.
        /// </summary>
        public void AddStory(Story data)
        {
            System.Collections.IEnumerator i = GetStoryPool().Keys.GetEnumerator();
            bool bRead = true;
            while (i.MoveNext())
            {
                if (Math.Abs((i.Current as Story).elevation - data.elevation) < 0.01)
                {
                    bRead = false;
                }
            }
            if (bRead)
            {
                convertPool["*STORY"].AddData(data);
            }
        }

        public void AddStory(string name, double elevation, bool bFLDIAP)
        {
            Story data = NorbeviaDataCreator.INST.CreateStory(name, elevation, bFLDIAP);
            AddStory(data);
        }

        public NorbeviaDataPool GetStoryPool()
        {
            return convertPool["*STORY"].DataPool;
        }

        public Dictionary<string, List<ConLoad>> GetConLoadMap()
        {
            return ((CaseLoadConverter)convertPool["*USE-STLD"]).GetAllConLoad();
        }

        public Dictionary<string, List<BeamLoad>> GetBeamLoadMap()
        {
            return ((CaseLoadConverter)convertPool["*USE-STLD"]).GetAllBeamLoad();
        }

        public Dictionary<string, List<Pressure>> GetPressureMap()
        {
            return ((CaseLoadConverter)convertPool["*USE-STLD"]).GetAllPressure();
        }

        public Dictionary<string, List<WindCodeLoad>> GetAllWindLoadMap()
        {
            return ((CaseLoadConverter)convertPool["*USE-STLD"]).GetAllWindLoadMap();
        }

        /// <summary>
        /// A null case, or one with an empty name, is logged as an error and the load is dropped.
        /// Otherwise the load is filed under the case name in the *USE-STLD converter.
        /// </summary>
        public void AddLoad(STLDCase loadCase, IJalnodexObject data)
        {
            if ((null == loadCase || loadCase.strName.Length < 1))
            {
                logService.Error("工况为空，无法添加荷载");
                return;
            }
            ((CaseLoadConverter)convertPool["*USE-STLD"]).AddLoad(loadCase.strName, data);
        }

        public void AddConLoad(STLDCase loadCase, int nNodeK, double dFx, double dFy, double dFz, double dMx, double dMy, double dMz, string strGroup)
        {
            ConLoad data = NorbeviaDataCreator.INST.CreateConLoad(nNodeK, dFx, dFy, dFz, dMx, dMy, dMz, strGroup);
            AddLoad(loadCase, data);
        }

        /// <summary>
        /// Single-point beam load: the second to fourth distance and value pairs are zero, and the
        /// description and group are empty.
        /// </summary>
        public void AddBeamLoad(STLDCase loadCase, int nElemK, string strCmd, LoadType nType, string strDir, bool bProj, double dDist1, double dVal1)
        {
            BeamLoad data = NorbeviaDataCreator.INST.CreateBeamLoad(nElemK, strCmd, nType, strDir, bProj, dDist1, dVal1, 0, 0, 0, 0, 0, 0, "", "");
            AddLoad(loadCase, data);
        }

        public void AddBeamLoad(STLDCase loadCase, int nElemK, string strCmd, LoadType nType, string strDir, bool bProj, double dDist1, double dVal1, double dDist2, double dVal2)
        {
            BeamLoad data = NorbeviaDataCreator.INST.CreateBeamLoad(nElemK, strCmd, nType, strDir, bProj, dDist1, dVal1, dDist2, dVal2, 0, 0, 0, 0, "", "");
            AddLoad(loadCase, data);
        }

        /// <summary>
        /// dDists and dVals must each have at least four entries, and only the first four are used.
        /// </summary>
        public void AddBeamLoad(STLDCase loadCase, int nElemK, string strCmd, LoadType nType, string strDir, bool bProj, double[] dDists, double[] dVals, string strDesc, string strGroup)
        {
            BeamLoad data = NorbeviaDataCreator.INST.CreateBeamLoad(nElemK, strCmd, nType, strDir, bProj, dDists[0], dVals[0], dDists[1], dVals[1], dDists[2], dVals[2], dDists[3], dVals[3], strDesc, strGroup);
            AddLoad(loadCase, data);
        }

        public void AddFloorLoadType(FloorLoadType data)
        {
            convertPool["*FLOADTYPE"].AddData(data);
        }

        public void AddFloorLoadType(string strName, string strDesc, string strCase1, double dLoad1, bool bSub1, string strCase2, double dLoad2, bool bSub2, string strCase3, double dLoad3, bool bSub3, string strCase4, double dLoad4, bool bSub4)
        {
            FloorLoadType data = NorbeviaDataCreator.INST.CreateFloorLoadType(strName, strDesc, strCase1, dLoad1, bSub1, strCase2, dLoad2, bSub2, strCase3, dLoad3, bSub3, strCase4, dLoad4, bSub4);
            AddFloorLoadType(data);
        }

        public NorbeviaDataPool GetFloorLoadTypePool()
        {
            return convertPool["*FLOADTYPE"].DataPool;
        }

        /// <summary>
        /// Linear scan that returns the first floor-load type whose name matches exactly, case
        /// included, or null when none does.
        /// </summary>
        public FloorLoadType FindLoadType(string strName)
        {
            foreach (FloorLoadType type in GetFloorLoadTypePool().Keys)
            {
                if (type.strName.Equals(strName))
                {
                    return type;
                }
            }
            return null;
        }

        public void AddFloorLoad(FloorLoad data)
        {
            convertPool["*FLOORLOAD"].AddData(data);
        }

        public void AddFloorLoad(string strName, int iDist, double dAngle, int iSBeam, double dSbang, double dSbuw, string strDir, bool bProj, string strDesc, string strGroup, ref int[] lstKey)
        {
            FloorLoad data = NorbeviaDataCreator.INST.CreateFloorLoad(strName, iDist, dAngle, iSBeam, dSbang, dSbuw, strDir, bProj, strDesc, strGroup, ref lstKey);
            AddFloorLoad(data);
        }

        public NorbeviaDataPool GetFloorLoadPool()
        {
            return convertPool["*FLOORLOAD"].DataPool;
        }

        public void AddPressure(STLDCase loadCase, Pressure data)
        {
            AddLoad(loadCase, data);
        }

        public void AddLoadComb(LoadComb data)
        {
            convertPool["*LOADCOMB"].AddData(data);
        }

        public int GetLoadCombCountByName(string combName)
        {
            return ((LoadCombConverter)convertPool["*LOADCOMB"]).GetCountByName(combName);
        }

        public NorbeviaDataPool GetLoadCombPool()
        {
            return convertPool["*LOADCOMB"].DataPool;
        }

        public void AddMember(Member data)
        {
            convertPool["*MEMBER"].AddData(data);
        }

        public NorbeviaDataPool GetMemberPool()
        {
            return convertPool["*MEMBER"].DataPool;
        }

        public void AddMemberType(MemberType data)
        {
            convertPool["*MEMBERTYPE"].AddData(data);
        }

        public NorbeviaDataPool GetMemberTypePool()
        {
            return convertPool["*MEMBERTYPE"].DataPool;
        }

        public void AddSPLDData(SPLDData data)
        {
            convertPool["*SPLDCASE"].AddData(data);
        }

        public void AddLoadGroup(LoadGroup data)
        {
            convertPool["*LOAD-GROUP"].AddData(data);
        }

        public NorbeviaDataPool GetSPLDPool()
        {
            return convertPool["*SPLDCASE"].DataPool;
        }

        public NorbeviaDataPool GetSFuncPool()
        {
            return convertPool["*SFUNCTION"].DataPool;
        }

        public void AddSFUNCData(SFuncData data)
        {
            convertPool["*SFUNCTION"].AddData(data);
        }

        public NorbeviaDataPool GetWindLoadPool()
        {
            return convertPool["*WIND"].DataPool;
        }

        public void AddWindLoad(WindCodeLoad data)
        {
            convertPool["*WIND"].AddData(data);
        }

        /// <summary>
        /// Maps the names of materials that elements actually reference to MapMaterialService
        /// names. A name shared by several materials is looked up once, and elements whose matlId
        /// finds nothing are skipped.
        /// </summary>
        public Dictionary<string, string> GetJalnodexMaterialMaps()
        {
            Dictionary<string, string> matlNames = new Dictionary<string, string>();
            foreach (Element element in convertPool["*ELEMENT"].DataPool.Keys)
            {
                Material matl = (Material)convertPool["*MATERIAL"].FindData(element.matlId);
                if (null != matl && !matlNames.ContainsKey(matl.strName))
                {
                    string mapName = MapMaterialService.INST.FindMapName(matl.strName);
                    matlNames.Add(matl.strName, mapName);
                }
            }
            return matlNames;
        }

        public List<Section> GetAllSections()
        {
            List<Section> sections = new List<Section>();
            foreach (Section section in convertPool["*SECTION"].DataPool.Keys)
            {
                sections.Add(section);
            }
            return sections;
        }

        public List<Material> GetAllMaterials()
        {
            List<Material> materials = new List<Material>();
            foreach (Material material in convertPool["*MATERIAL"].DataPool.Keys)
            {
                materials.Add(material);
            }
            return materials;
        }

        /// <summary>
        /// Covers every pooled section, used or not, and looks up each full name with
        /// ElementType.UNDEFINED.
        /// </summary>
        public Dictionary<string, string> GetJalnodexSectionMaps()
        {
            Dictionary<string, string> jalnodexSectNames = new Dictionary<string, string>();
            foreach (Section section in convertPool["*SECTION"].DataPool.Keys)
            {
                if (!jalnodexSectNames.ContainsKey(section.strFullName))
                {
                    string mapName = MapSectionService.INST.FindMapName(section.strFullName, ElementType.UNDEFINED);
                    jalnodexSectNames.Add(section.strFullName, mapName);
                }
            }
            return jalnodexSectNames;
        }

        /// <summary>
        /// Covers only the sections used by elements of elemType and looks their names up for that
        /// type.
        /// </summary>
        public Dictionary<string, string> GetJalnodexSectionMaps(ElementType elemType)
        {
            Dictionary<string, string> jalnodexSectNames = new Dictionary<string, string>();
            foreach (Element element in convertPool["*ELEMENT"].DataPool.Keys)
            {
                if (element.elementType == elemType)
                {
                    Section section = (Section)convertPool["*SECTION"].FindData(element.proId);
                    if (null != section && !jalnodexSectNames.ContainsKey(section.strFullName))
                    {
                        string mapName = MapSectionService.INST.FindMapName(section.strFullName, elemType);
                        jalnodexSectNames.Add(section.strFullName, mapName);
                    }
                }
            }
            return jalnodexSectNames;
        }

        /// <summary>
        /// For each element of elemType, DBName is read from a copy of its thickness after dThickIn
        /// on that copy is converted to millimetres and rounded to two places; with destination m,
        /// a thickness of 0.2 becomes 200. PLATE requests curved mappings and every other type
        /// requests flat ones.
        /// </summary>
        public Dictionary<string, string> GetJalnodexThicknessMaps(ElementType elemType)
        {
            Dictionary<string, string> thickNames = new Dictionary<string, string>();
            foreach (Element element in convertPool["*ELEMENT"].DataPool.Keys)
            {
                if (element.elementType == elemType)
                {

                    bool isPlateCurve = elemType == ElementType.PLATE;

                    Thickness thickness = new Thickness((Thickness)convertPool["*THICKNESS"].FindData(element.proId));
                    thickness.dThickIn = ConvertDesLengthUnitToMM(thickness.dThickIn);
                    thickness.dThickIn = Math.Round(thickness.dThickIn, 2);
                    if (null != thickness && !thickNames.ContainsKey(thickness.DBName))
                    {
                        string mapName = MapThicknessService.INST.FindMapName(thickness.DBName, isPlateCurve);
                        thickNames.Add(thickness.DBName, mapName);
                    }
                }
            }
            return thickNames;
        }

        /// <summary>
        /// With stories in the pool, returns their names and elevations in pool order. Otherwise it
        /// names the level keys of GetStoryNodeMap F0, F1 and so on from lowest to highest, so
        /// levels 0, 3000 and 6000 give F0, F1 and F2. The name list is then reversed, which puts
        /// the top level first in the fallback case. Duplicate story names throw from
        /// storyEvelMap.Add.
        /// </summary>
        public List<string> GetJalnodexStorys(out Dictionary<string, double> storyEvelMap)
        {
            Dictionary<double, List<Node>> nodeStoryMap = GetStoryNodeMap();
            List<string> storys = new List<string>();
            storyEvelMap = new Dictionary<string, double>();
            if (GetStoryPool().Count > 0)
            {
                System.Collections.IEnumerator e = GetStoryPool().Keys.GetEnumerator();
                while (e.MoveNext())
                {
                    Story story = e.Current as Story;
                    storys.Add(story.name);
                    storyEvelMap.Add(story.name, story.elevation);
                }
            }
            else
            {
                ArrayList tempZSet = new ArrayList();
                System.Collections.IEnumerator zValue = nodeStoryMap.Keys.GetEnumerator();
                while (zValue.MoveNext())
                {
                    double z1 = (double)zValue.Current;
                    tempZSet.Add(z1);
                }
                tempZSet.Sort();
                int i = 0;
                foreach (double z in tempZSet)
                {
                    string storyName = String.Format("F{0}", i++);
                    storys.Add(storyName);
                    storyEvelMap.Add(storyName, z);
                }
            }
            storys.Reverse();
            return storys;
        }

        /// <summary>
        /// Picks the factor from the lower-cased, trimmed destination length unit, and an unlisted
        /// unit leaves the value unchanged. Example with cm: 250 becomes 2.5.
        /// </summary>
        public double ConvertDesLengthUnitToM(double data)
        {
            double dRat = 1;
            switch (strDes_Length.ToLower().Trim())
            {
                case "m":
                    dRat = 1.0;
                    break;
                case "cm":
                    dRat = 0.01;
                    break;
                case "mm":
                    dRat = 0.001;
                    break;
                case "in":
                    dRat = 0.0254;
                    break;
                case "ft":
                    dRat = 0.304804;
                    break;
                default:
                    break;
            }
            data *= dRat;
            return data;
        }

        /// <summary>
        /// Uses the same lookup as ConvertDesLengthUnitToM with millimetre factors: for m, 0.2
        /// becomes 200, and an unlisted unit leaves the value unchanged.
        /// </summary>
        public double ConvertDesLengthUnitToMM(double data)
        {
            double dRat = 1;
            switch (strDes_Length.ToLower().Trim())
            {
                case "m":
                    dRat = 1000.0;
                    break;
                case "cm":
                    dRat = 10;
                    break;
                case "mm":
                    dRat = 1;
                    break;
                case "in":
                    dRat = 25.399986284;
                    break;
                case "ft":
                    dRat = 304.803706;
                    break;
                default:
                    break;
            }
            data *= dRat;
            return data;
        }
    }
}
