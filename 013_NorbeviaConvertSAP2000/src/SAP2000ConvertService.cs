/*
 * Owns one converter per kind of model data and wires each into a table list whose order drives
 * import. Import reads the whole file, joins continuation lines and groups data lines under their
 * uppercased table names. It then hands each listed table to its converter after setting the
 * converter's Command, since several tables share one converter. Export asks converters in a fixed
 * order to append their tables, then writes the terminator. The remaining methods feed imported
 * materials, sections and node elevations into the mapping services and story names.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// Reads and writes a SAP2000 text model (.s2k). Import buffers every "TABLE:" block and hands
    /// each to its converter in dependency order (nodes before elements, sections and materials
    /// before assignments, load patterns before loads), not in file order. Tables named under
    /// *IGNORE in Config\SAP2000Config.cfg are skipped.
    /// </summary>
    public class SAP2000ConvertService
    {
        /// <summary>
        /// The same converter instances serve import, export and the Get...Mgr accessors, so the
        /// accessors expose what was imported.
        /// </summary>
        private UnitConvert m_UnitMgr = new UnitConvert();
        private GridLineConverter m_GridLineMgr = new GridLineConverter();
        private NodeConverter m_NodeMgr = new NodeConverter();
        private MaterialConverter m_MaterialMgr = new MaterialConverter();
        private SectionConverter m_SectionMgr = new SectionConverter();
        private ThicknessConverter m_ThicknessMgr = new ThicknessConverter();
        private ElementConverter m_ElementMgr = new ElementConverter();
        private ConstraintConverter m_ConstraintMgr = new ConstraintConverter();
        private RigidLinkConverter m_RigidLinkMgr = new RigidLinkConverter();
        private LoadCaseConverter m_LoadCaseMgr = new LoadCaseConverter();
        private PointLoadConverter m_PointLoadMgr = new PointLoadConverter();
        private LineLoadConverter m_LineLoadMgr = new LineLoadConverter();
        private AreaLoadConverter m_AreaLoadMgr = new AreaLoadConverter();

        // 表名 -> 转换器和命令，按导入顺序排列
        private List<KeyValuePair<string, KeyValuePair<AbsSAP2000Converter, EConventCmd>>> m_TableList
            = new List<KeyValuePair<string, KeyValuePair<AbsSAP2000Converter, EConventCmd>>>();
        /// <summary>
        /// Filled from the config file. Entries are compared by exact, case-sensitive match against
        /// the uppercase names given to AddTable.
        /// </summary>
        private List<string> m_IgnoreTables = new List<string>();

        public SAP2000ConvertService()
        {
            // The order of these calls is the import order. For example, JOINT COORDINATES runs
            // before the restraint and joint load tables, which skip joints the node converter has
            // not read.
            AddTable("PROGRAM CONTROL", m_UnitMgr, EConventCmd.Unit);
            AddTable("GRID LINES", m_GridLineMgr, EConventCmd.GridLine);
            AddTable("JOINT COORDINATES", m_NodeMgr, EConventCmd.Node);
            // Several tables share one converter, and the command stored with each tells the
            // converter which table it is reading.
            AddTable("MATERIAL PROPERTIES 01 - GENERAL", m_MaterialMgr, EConventCmd.MatlGeneral);
            AddTable("MATERIAL PROPERTIES 02 - BASIC MECHANICAL PROPERTIES", m_MaterialMgr, EConventCmd.MatlMechnical);
            AddTable("MATERIAL PROPERTIES 03A - STEEL DATA", m_MaterialMgr, EConventCmd.MatlSteel);
            AddTable("MATERIAL PROPERTIES 03B - CONCRETE DATA", m_MaterialMgr, EConventCmd.MatlConc);
            AddTable("FRAME SECTION PROPERTIES 01 - GENERAL", m_SectionMgr, EConventCmd.FrameSect);
            AddTable("AREA SECTION PROPERTIES", m_ThicknessMgr, EConventCmd.AreaSect);
            AddTable("CONNECTIVITY - FRAME", m_ElementMgr, EConventCmd.FrameConnect);
            AddTable("CONNECTIVITY - AREA", m_ElementMgr, EConventCmd.AreaConnect);
            AddTable("FRAME SECTION ASSIGNMENTS", m_ElementMgr, EConventCmd.FrameSectAssign);
            AddTable("AREA SECTION ASSIGNMENTS", m_ElementMgr, EConventCmd.AreaSectAssign);
            AddTable("FRAME INSERTION POINT ASSIGNMENTS", m_ElementMgr, EConventCmd.AreaOffSetAssign);
            AddTable("JOINT RESTRAINT ASSIGNMENTS", m_ConstraintMgr, EConventCmd.Constraint);
            AddTable("LINK PROPERTY DEFINITIONS 01 - GENERAL", m_RigidLinkMgr, EConventCmd.RigidLinkGeneral);
            AddTable("LINK PROPERTY DEFINITIONS 02 - LINEAR", m_RigidLinkMgr, EConventCmd.RigidLinkProp);
            AddTable("CONNECTIVITY - LINK", m_RigidLinkMgr, EConventCmd.RigidConnect);
            AddTable("LINK PROPERTY ASSIGNMENTS", m_RigidLinkMgr, EConventCmd.RigidAssign);
            AddTable("LOAD PATTERN DEFINITIONS", m_LoadCaseMgr, EConventCmd.LoadCase);
            AddTable("JOINT LOADS - FORCE", m_PointLoadMgr, EConventCmd.PointLoad);
            AddTable("FRAME LOADS - POINT", m_LineLoadMgr, EConventCmd.BeamPointLoad);
            AddTable("FRAME LOADS - DISTRIBUTED", m_LineLoadMgr, EConventCmd.BeamLineLoad);
            AddTable("JOINT PATTERN ASSIGNS", m_AreaLoadMgr, EConventCmd.JointPattenAssin);
            AddTable("AREA LOADS - GRAVITY", m_AreaLoadMgr, EConventCmd.AreaGravityLoad);
            AddTable("AREA LOADS - UNIFORM", m_AreaLoadMgr, EConventCmd.AreaUniformLoad);
            AddTable("AREA LOADS - UNIFORM TO FRAME", m_AreaLoadMgr, EConventCmd.AreaUniformToFrameLoad);
            AddTable("AREA LOADS - SURFACE PRESSURE", m_AreaLoadMgr, EConventCmd.AreaPressureLoad);

            // Reads the ignore list after the tables are registered. ImportModel checks it for
            // each table.
            SAP2000ConfigFileMgr.Instance.ReadCongfigFile(ref m_IgnoreTables);
        }

        private void AddTable(string strTable, AbsSAP2000Converter converter, EConventCmd cmd)
        {
            // Shared converters get this back-reference once per table, with the same value each
            // time.
            converter.SAP2000Service = this;
            m_TableList.Add(new KeyValuePair<string, KeyValuePair<AbsSAP2000Converter, EConventCmd>>(
                strTable, new KeyValuePair<AbsSAP2000Converter, EConventCmd>(converter, cmd)));
        }

        /** Import SAP2000 model (.s2k) -> Jalnodex Data
         */
        public bool ImportModel(string s2kFile, ref string strError)
        {
            strError = string.Empty;
            string strTable = string.Empty;
            try
            {
                // The whole file is read at once with Encoding.Default. ExportModel writes with
                // the same encoding, so the two stay matched.
                System.IO.StreamReader sr = new System.IO.StreamReader(s2kFile, Encoding.Default);
                string str = sr.ReadToEnd();
                sr.Close();

                // 表名 -> 数据行
                Dictionary<string, List<string>> mapTables = new Dictionary<string, List<string>>();
                List<string> curLines = null;
                // Splitting on both CRLF and LF accepts files with either line ending.
                string[] arr = str.Split(new string[] { "\r\n", "\n" }, StringSplitOptions.None);
                for (int i = 0; i < arr.Length; i++)
                {
                    string oneLine = arr[i].Trim();
                    // " _" 结尾为续行
                    while (oneLine.EndsWith(" _") && i + 1 < arr.Length)
                    {
                        oneLine = oneLine.Substring(0, oneLine.Length - 1) + arr[++i].Trim();
                    }
                    // Blank lines and lines starting with an apostrophe are dropped after
                    // continuations are joined.
                    if (oneLine.Length < 1 || oneLine.StartsWith("'"))
                        continue;
                    // Nothing after the terminator is read, which matches the terminator that
                    // ExportModel writes last.
                    if (oneLine.StartsWith("END TABLE DATA"))
                        break;
                    if (oneLine.StartsWith("TABLE:"))
                    {
                        // For example, TABLE:  "Joint Coordinates" gives JOINT COORDINATES, so
                        // table names match the registered ones whatever their case.
                        string strName = oneLine.Substring(6).Trim().Trim('"').Trim().ToUpper();
                        // A table name that appears twice adds its lines to the same list.
                        if (!mapTables.ContainsKey(strName))
                            mapTables.Add(strName, new List<string>());
                        curLines = mapTables[strName];
                        continue;
                    }
                    // 第一个表之前的内容忽略
                    if (curLines != null)
                        curLines.Add(oneLine);
                }

                // Tables are converted in m_TableList order, not file order. Tables that are in
                // the file but not registered are never read.
                foreach (var table in m_TableList)
                {
                    strTable = table.Key;
                    if (!mapTables.ContainsKey(strTable) || m_IgnoreTables.Contains(strTable))
                        continue;
                    List<string> lines = mapTables[strTable];
                    AbsSAP2000Converter converter = table.Value.Key;
                    // Command must be set before each call, because the converter may have just
                    // been used for another table.
                    converter.Command = table.Value.Value;
                    converter.ImportModel(ref lines, 0);
                }
                return true;
            }
            catch (Exception ex)
            {
                // strTable names the table being processed when the exception occurred, so an
                // error while reading the file gets no prefix. For example, a failure in JOINT
                // COORDINATES gives TABLE:  "JOINT COORDINATES": followed by the message.
                strError = (strTable.Length > 0 ? "TABLE:  \"" + strTable + "\": " : "") + ex.Message;
                return false;
            }
        }

        /** Export Jalnodex Data -> SAP2000 model (.s2k)
         */
        public bool ExportModel(string s2kFile, ref string strError)
        {
            strError = string.Empty;
            try
            {
                StringBuilder modelBuilder = new StringBuilder();
                // Export order differs from import: materials, sections and thicknesses come
                // before nodes. Converters write their own table headers, as the load case
                // converter does.
                AbsSAP2000Converter[] arrConverter = { m_UnitMgr, m_GridLineMgr, m_MaterialMgr, m_SectionMgr, m_ThicknessMgr,
                    m_NodeMgr, m_ElementMgr, m_ConstraintMgr, m_RigidLinkMgr, m_LoadCaseMgr, m_PointLoadMgr, m_LineLoadMgr, m_AreaLoadMgr };
                foreach (AbsSAP2000Converter converter in arrConverter)
                {
                    converter.ExportModel(ref modelBuilder);
                }
                modelBuilder.Append("END TABLE DATA\r\n");

                // false overwrites any existing file.
                System.IO.StreamWriter sw = new System.IO.StreamWriter(s2kFile, false, Encoding.Default);
                sw.Write(modelBuilder.ToString());
                sw.Close();
                return true;
            }
            catch (Exception ex)
            {
                strError = ex.Message;
                return false;
            }
        }

        #region Convert Relevant
        /** SAP2000材料名 -> Norbevia材料名，并把材料加入材料库
         */
        public Dictionary<string, string> GetSAP2000MaterialMaps()
        {
            Dictionary<string, string> arMap = new Dictionary<string, string>();
            var enumerator = m_MaterialMgr.GetValuesEnumerator();
            while (enumerator.MoveNext())
            {
                var mat = (Material)(enumerator.Current);
                if (mat == null || mat.strName == string.Empty)
                    continue;
                // A material is added to the material library when no entry with that name exists
                // or the entry found has an empty code name. This check runs for every material,
                // even one with a repeated name.
                var material = MapMaterialService.INST.FindDataByNorbeviaName(mat.strName);
                if (material == null || material.m_Mat1.strCodeName == string.Empty)
                    MapMaterialService.INST.AddDataDB(mat);
                // Each name is mapped once. When no mapping exists, the name maps to itself, and
                // that identity mapping is also registered in the service.
                if (!arMap.ContainsKey(mat.strName))
                {
                    string otherName = MapMaterialService.INST.FindNorbeviaName(mat.strName);
                    if (otherName == null || otherName == string.Empty)
                    {
                        MapMaterialService.INST.AddNameMap(mat.strName, mat.strName);
                        otherName = mat.strName;
                    }
                    arMap.Add(mat.strName, otherName);
                }
            }
            return arMap;
        }

        /** SAP2000截面名 -> Norbevia截面名，并把截面加入截面库
         */
        public Dictionary<string, string> GetSAP2000SectionMaps()
        {
            Dictionary<string, string> arMap = new Dictionary<string, string>();
            var enumerator = m_SectionMgr.GetValuesEnumerator();
            while (enumerator.MoveNext())
            {
                var sec = (Section)(enumerator.Current);
                // Null, unnamed and already mapped sections are skipped, so the first section with
                // a given name decides its entry.
                if (sec == null || sec.strFullName == string.Empty || arMap.ContainsKey(sec.strFullName))
                    continue;
                // A section with no shape maps to an empty string and is not added to the section
                // library.
                if (sec.strShape == string.Empty)
                {
                    arMap.Add(sec.strFullName, string.Empty);
                    continue;
                }
                // Shaped sections are added to the library and given an identity name map under
                // ElementType.BEAM. The returned value is whatever FindNorbeviaName then gives for
                // that element type.
                MapSectionService.INST.AddDataDB(sec);
                MapSectionService.INST.AddNameMap(sec.strFullName, sec.strFullName, ElementType.BEAM);
                arMap.Add(sec.strFullName, MapSectionService.INST.FindNorbeviaName(sec.strFullName, ElementType.BEAM));
            }
            return arMap;
        }

        /// <summary>
        /// Builds story names from the distinct node Z values: Z of 0 and 3 gives level1=0 and
        /// level2=3, returned top first (level2, level1).
        /// </summary>
        public List<string> GetJalnodexStorys(ref Dictionary<string, double> storyEvelMap)
        {
            List<string> arStoryName = new List<string>();
            List<double> arStoryValue = new List<double>();
            // The caller's dictionary is replaced, not cleared, and maps each name to its
            // elevation.
            storyEvelMap = new Dictionary<string, double>();
            var enumerator = m_NodeMgr.GetValuesEnumerator();
            while (enumerator.MoveNext())
            {
                var node = (Node)(enumerator.Current);
                // Only nodes with a positive ID count, and Z values are compared exactly, so 3.0
                // and 3.0000001 become two stories.
                if (node.ID > 0 && !arStoryValue.Contains(node.Z))
                    arStoryValue.Add(node.Z);
            }
            arStoryValue.Sort();
            for (int i = 0; i < arStoryValue.Count; i++)
            {
                string sName = "level" + (i + 1);
                arStoryName.Add(sName);
                storyEvelMap.Add(sName, arStoryValue[i]);
            }
            // Names are created from the lowest elevation up and then reversed, while storyEvelMap
            // keeps the name-to-elevation pairs.
            arStoryName.Reverse();
            return arStoryName;
        }
        #endregion

        /// <summary>
        /// The accessors return the live converter instances, so changes made through them affect
        /// what ExportModel writes.
        /// </summary>
        public UnitConvert GetUnitMgr() { return m_UnitMgr; }
        public GridLineConverter GetGridLineMgr() { return m_GridLineMgr; }
        public NodeConverter GetNodeMgr() { return m_NodeMgr; }
        public MaterialConverter GetMaterialMgr() { return m_MaterialMgr; }
        public SectionConverter GetSectionMgr() { return m_SectionMgr; }
        public ThicknessConverter GetThicknessMgr() { return m_ThicknessMgr; }
        public ElementConverter GetElementMgr() { return m_ElementMgr; }
        public ConstraintConverter GetConstraintMgr() { return m_ConstraintMgr; }
        public RigidLinkConverter GetRigidLinkMgr() { return m_RigidLinkMgr; }
        public LoadCaseConverter GetLoadCaseMgr() { return m_LoadCaseMgr; }
        public PointLoadConverter GetPointLoadMgr() { return m_PointLoadMgr; }
        public LineLoadConverter GetLineLoadMgr() { return m_LineLoadMgr; }
        public AreaLoadConverter GetAreaLoadMgr() { return m_AreaLoadMgr; }
    }
}
