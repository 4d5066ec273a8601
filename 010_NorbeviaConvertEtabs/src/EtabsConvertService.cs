/*
 * Converts between an E2K-style text model and Jalnodex data through a pool of converters keyed by
 * name. ImportModel reads the file and joins continued lines. It then hands each line to
 * DoConverter, which switches the active converter whenever a header line appears and otherwise
 * gathers that section's data lines into one shared list. Whenever a new header arrives, and once
 * more at the end of the file, the previous converter receives its Command and the gathered lines.
 * ExportModel lets each pooled converter append to one builder and writes the result. The map and
 * story helpers read converted data back through FindConvert.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.Etabs {
public class EtabsConvertService {
  private const int DOCONVERT_NOCONVERT = 0;
  private const int DOCONVERT_INIT = 1;
  private const int DOCONVERT_CONVERTING = 2;

  /// <summary>
  /// Converter of the section being read. It is null before the first header and after a header
  /// that maps to no pool key, which makes DoConverter drop that section's lines.
  /// </summary>
  private AbsEtabsConverter m_CurrentConvert;
  private Dictionary<string, AbsEtabsConverter> m_ConvertPool;
  /// <summary>
  /// Header text of the active section; GetCommandKey turns it into the converter's Command when
  /// the section's lines are flushed.
  /// </summary>
  private string m_strCurrentConvertCmd;
  /// <summary>
  /// Holds every "$ " line met by ReadLine. FindConverter treats a line equal to one of these as a
  /// section start even when no converter handles it.
  /// </summary>
  private List<string> m_ImportLineList;
  private bool m_bImportLineOK;
  private AbsEtabsConverter m_CurrentConvert2;

  public EtabsConvertService()
  {
    // InitialConvert runs first, so the pool exists before any import or export.
    InitialConvert();
    m_CurrentConvert = null;
    m_strCurrentConvertCmd = string.Empty;
    m_bImportLineOK = false;
    m_ImportLineList = new System.Collections.Generic.List<string>();
    m_CurrentConvert2 = null;
  }
  #pragma warning disable 0219
  /** Import Etabs model -> Jalnodex Data
   */
  public bool ImportModel(string EtabsFileName, ref string strError)
  {
    // Stays true until the first section is flushed, so InitData runs once per import, on the
    // first converter that receives data.
    bool bIntData = true;
    string oneLine = string.Empty;
    strError = string.Empty;
    try {
      System.IO.StreamReader srE2K = new System.IO.StreamReader(EtabsFileName, Encoding.Default);
      string str = srE2K.ReadToEnd();
      srE2K.Close();
      // CR and LF are split separately; the empty pieces this leaves are dropped by the length
      // check.
      string[] arr = str.Split("\r\n".ToCharArray());
      List<string> arrLine = new List<string>();
      for (int i = 0; i < arr.Length; ++i) {
        oneLine = arr[i].Trim();
        if (oneLine.Length > 0)
          arrLine.Add(oneLine);
      }
      List<string> newLineList = new List<string>();
      for (int i = 0; i < arrLine.Count; ++i) {
        // ReadLine may advance i past continuation lines, so the loop's ++i resumes after the
        // joined record.
        oneLine = ReadLine(arrLine, ref i);
        if (oneLine.Length < 1)
          continue;
        // Header lines return DOCONVERT_INIT, and lines outside any handled section return
        // DOCONVERT_NOCONVERT. Only lines that belong to the active section are kept for its
        // converter.
        int nRet = DoConverter(oneLine, ref newLineList, ref bIntData);
        if (nRet == DOCONVERT_INIT)
          continue;
        if (nRet == DOCONVERT_NOCONVERT)
          continue;
        newLineList.Add(oneLine);
      }
      // The last section has no following header to flush it.
      if (m_CurrentConvert != null) {
        // With a single section no earlier flush cleared bIntData, so this last converter
        // initializes the data.
        if (bIntData)
          m_CurrentConvert.InitData();
        EConventCmd ee = EConventCmd.None;
        GetCommandKey(m_strCurrentConvertCmd, ref ee);
        m_CurrentConvert.Command = ee;
        m_CurrentConvert.ImportModel(ref newLineList, 0);
        m_CurrentConvert = null;
      }
      return true;
    } catch (Exception ex) {
      // Debug builds stop on the assertion. strError receives the last line read, which shows
      // where parsing stopped.
      System.Diagnostics.Debug.Assert(false);
      strError = oneLine;
      return false;
    }
  }
  public bool ExportModel(string EtabsFileName, ref string strError)
  {
    StringBuilder modelBuilder = new StringBuilder();
    bool bIntData = true;
    // All converters append to the same builder in the order the pool enumerates them, and only
    // the first one calls InitData.
    foreach (var convert in m_ConvertPool.Values) {
      if (bIntData) {
        convert.InitData();
        bIntData = false;
      }
      convert.ExportModel(ref modelBuilder);
    }
    // The false argument overwrites any existing file.
    System.IO.StreamWriter swE2K = new System.IO.StreamWriter(EtabsFileName, false, Encoding.Default);
    swE2K.Write(modelBuilder.ToString());
    swE2K.Close();
    return true;
  }

  //读取一行
  private string ReadLine(List<string> arLine, ref int i)
  {
    // End-of-model markers come back empty so ImportModel skips them. They return before being
    // recorded, so they are not treated as headers.
    string ret = arLine[i].Trim();
    //文件结束符号
    if (ret.StartsWith("$ END OF MODEL FILE") || ret.StartsWith("$ File"))
      return string.Empty;
    // Every other "$ " line is recorded before FindConverter sees it, so it counts as a section
    // header even when GetCommandKey does not list it. Such a header ends the previous section,
    // and the lines under it are dropped.
    if (ret.StartsWith("$ "))
      m_ImportLineList.Add(ret);
    // A trailing underscore continues the record on the next line: "A _" followed by "B" becomes
    // "A   B", and i moves onto each consumed line.
    while (ret.EndsWith("_")) {
      ret = ret.TrimEnd('_') + "  " + arLine[i + 1];
      ++i;
    }
    return ret;
  }
  /// <summary>
  /// Reports whether strLine starts a section. When its GetCommandKey result is a pool key,
  /// Converter and strConvertCmd are set. When it only equals a recorded "$ " line, Converter stays
  /// null and the result is still true.
  /// </summary>
  private bool FindConverter(string strLine, ref AbsEtabsConverter Converter, ref string strConvertCmd)
  {
    Converter = null;
    strConvertCmd = string.Empty;
    EConventCmd eCmd = EConventCmd.None;
    string strKey = GetCommandKey(strLine, ref eCmd);
    bool bSucc = false;
    int nMaxLen = 0;
    foreach (var key in m_ConvertPool.Keys) {
      if (strKey != key)
        continue;
      Converter = m_ConvertPool[key];
      strConvertCmd = strLine;
      nMaxLen = key.Length;
      bSucc = true;
      break;
    }
    bool bIngoreLine = false;
    int nLen1 = 0;
    foreach (string strIngore in m_ImportLineList) {
      string sKey = strIngore;
      if (strLine != sKey)
        continue;
      bIngoreLine = true;
      nLen1 = sKey.Length;
    }
    return (bIngoreLine ? true : bSucc);
  }
  /** 0  : 当前没有命令行，忽略不用的命令行
   *  1  : 找到命令， 保存 m_strCurrentConvertCmd = 该命令
   *  2  : 刚刚读取的数据行为转换器的当前命令行数据： 属性行或者数据行
  */
  private int DoConverter(string strLine, ref List<string> newLineList, ref bool bIntData)
  {
    AbsEtabsConverter Converter = null;
    string strConvertCmd = string.Empty;
    bool bFind = FindConverter(strLine, ref Converter, ref strConvertCmd);
    if (bFind) {
      // A new header first flushes the lines gathered for the previous converter, with Command
      // taken from that converter's own header, and only then becomes active.
      if (m_CurrentConvert != null) {
        if (bIntData) {
          m_CurrentConvert.InitData();
          bIntData = false;
        }

        EConventCmd ee = EConventCmd.None;
        GetCommandKey(m_strCurrentConvertCmd, ref ee);
        m_CurrentConvert.Command = ee;
        m_CurrentConvert.ImportModel(ref newLineList,0 );
        // Cleared after the flush, so the next section starts empty.
        newLineList.Clear();
        m_CurrentConvert = Converter;
        m_strCurrentConvertCmd = strConvertCmd;
      } else {
        m_CurrentConvert = Converter;
        m_strCurrentConvertCmd = strConvertCmd;
        newLineList.Clear();
      }
      return DOCONVERT_INIT;
    }
    // No active converter means the line comes before any header or belongs to a section no
    // converter handles.
    if (m_CurrentConvert == null)
      return DOCONVERT_NOCONVERT;

    return DOCONVERT_CONVERTING;
  }

    //查询转换池
  public AbsEtabsConverter FindConvert(string strKey)
  {
    // Returns null for any key not added in InitialConvert.
    if (m_ConvertPool.ContainsKey(strKey))
      return m_ConvertPool[strKey];
    return null;
  }
  // 构造转换池
  private void InitialConvert()
  {
    m_ConvertPool = new Dictionary<string, AbsEtabsConverter>();
    m_ConvertPool["UNIT"]   = new UnitConverter();
    m_ConvertPool["MATERIAL"] = new MaterialConverter();
    m_ConvertPool["SECTION"] = new SectionConverter();
    m_ConvertPool["STORY"]   = new StoryConverter();
    m_ConvertPool["NODE"]    = new NodeConverter();
    m_ConvertPool["THICKNESS"] = new ThicknessConverter();
    m_ConvertPool["ELEMENT"]   = new ElementConverter();
    m_ConvertPool["LOADCASE"]  = new LoadCaseConverter();
    m_ConvertPool["POINTLOAD"] = new PointLoadConverter();
    m_ConvertPool["LINELOAD"]  = new LineLoadConverter();
    m_ConvertPool["AREALOAD"]  = new AreaLoadConverter();
    foreach (var convert in m_ConvertPool.Values) {
      // This back-reference lets a converter reach the others through FindConvert, as
      // LineLoadConverter does for ELEMENT.
      convert.EtabsService = this;
    }
  }
  #region Convert Relevant
  /** keyName, nameaccord(etabs)
   *  根据keyName找到转换器，将数据库中所有的材料信息转换到nameaccord里面
  */
  public Dictionary<string, string> GetEtabsMaterialMaps()
  {
    // Maps each named material from the MATERIAL converter to its name in MapMaterialService. The
    // material is first stored there when the service has no entry for it, or has one with an
    // empty code name. A material without a mapped name gets an identity mapping, and a repeated
    // name keeps its first entry.
    Dictionary<string, string> arMap = new Dictionary<string, string>();
    var enumerator = FindConvert("MATERIAL").GetValuesEnumerator();
    while (enumerator.MoveNext()) {
      var mat = (Material)(enumerator.Current);
      if (mat != null && mat.strName != string.Empty) {
        var material = MapMaterialService.INST.FindDataByNorbeviaName(mat.strName);
        if (material == null)
          MapMaterialService.INST.AddDataDB(mat);
        else {
          if (material.m_Mat1.strCodeName == string.Empty)
            MapMaterialService.INST.AddDataDB(mat);
        }
      }
      if (mat != null && mat.strName != string.Empty && !arMap.ContainsKey(mat.strName)) {
        string otherName = MapMaterialService.INST.FindNorbeviaName(mat.strName);
        if (otherName == null || otherName == string.Empty) {
          MapMaterialService.INST.AddNameMap(mat.strName, mat.strName);
          otherName = mat.strName;
        }
        arMap.Add(mat.strName, otherName);
      }
    }
    return arMap;
  }
  public Dictionary<string, string> GetEtabsSectionMaps()
  {
    // A named section with an empty shape maps to an empty string and skips the service. Every
    // other section is stored, given an identity name map, and mapped to the name FindNorbeviaName
    // returns for beams.
    Dictionary<string, string> arMap = new Dictionary<string, string>();
    var enumerator = FindConvert("SECTION").GetValuesEnumerator();
    while (enumerator.MoveNext()) {
      var sec = (Section)(enumerator.Current);
      if (sec != null && sec.strFullName != string.Empty) {
        if (sec.strShape == string.Empty) {
          arMap.Add(sec.strFullName, string.Empty);
          continue;
        }
        MapSectionService.INST.AddDataDB(sec);
      }
      if (sec != null && sec.strFullName != string.Empty && !arMap.ContainsKey(sec.strFullName)) {
        // 名字相同
        MapSectionService.INST.AddNameMap(sec.strFullName, sec.strFullName, ElementType.e2DBeam);
        string sNorbeviaS = MapSectionService.INST.FindNorbeviaName(sec.strFullName, Norbevia.DataBase.Jalnodex.ElementType.eBeam);
        arMap.Add(sec.strFullName, sNorbeviaS);
      }
    }
    return arMap;
  }
  public List<string> GetJalnodexStorys(out  System.Collections.Generic.Dictionary<string, double> storyEvelMap)
  {
    // Stories come from the distinct Z values (exact equality) of nodes whose ID is above zero.
    // For example, Z values 3, 0 and 6 give level1 = 0, level2 = 3 and level3 = 6 in storyEvelMap,
    // and the returned list is level3, level2, level1, top first.
    List<string> arStoryName = new List<string>();
    List<double> arStoryValue = new List<double>();
    storyEvelMap = new System.Collections.Generic.Dictionary<string, double>();
    var enumerator = FindConvert("NODE").GetValuesEnumerator();
    while (enumerator.MoveNext()) {
      var node = (Node)(enumerator.Current);
      if (((IJalnodexObject)node).ID > 0 && !arStoryValue.Contains(node.Z)) {
        arStoryValue.Add(node.Z);
      }
    }
    arStoryValue.Sort();
    for (int i = 0; i < arStoryValue.Count; i++) {
      double zz = arStoryValue[i];
      string sName = "level" + (i + 1);
      arStoryName.Add(sName);
      storyEvelMap.Add(sName, zz);
    }
    arStoryName.Reverse();
    return arStoryName;
  }
  #endregion
  // 根据命令行取得转换池的键
  private string GetCommandKey(string strE2KCmd, ref EConventCmd eCmd)
  {
    // Turns a header into a pool key and a command. Any other line comes back unchanged with
    // EConventCmd.None, which matches no pool key unless the line is itself one of the key names.
    string strKey = strE2KCmd;
    eCmd = EConventCmd.None;
    switch (strE2KCmd) {
      case "$ CONTROLS":
        strKey = "UNIT";
        eCmd = EConventCmd.Unit;
        break;
      case "$ STORIES - IN SEQUENCE FROM TOP":
        strKey = "STORY";
        eCmd = EConventCmd.Story;
        break;
      case "$ POINT COORDINATES":
        strKey = "NODE";
        eCmd = EConventCmd.Node;
        break;
      // Point coordinates and point assigns both go to NODE with the same command, so the node
      // converter receives them as separate flushes.
      case "$ POINT ASSIGNS":
        strKey = "NODE";
        eCmd = EConventCmd.Node;
        break;
      case "$ MATERIAL PROPERTIES":
        strKey = "MATERIAL";
        eCmd = EConventCmd.MatlGeneral;
        break;
      case "$ FRAME SECTIONS":
        strKey = "SECTION";
        eCmd = EConventCmd.FrameSect;
        break;
      case "$ WALL/SLAB/DECK PROPERTIES":
        strKey = "THICKNESS";
        eCmd = EConventCmd.AreaSect;
        break;
      // Assigns and connectivities share ELEMENT and one command per object kind, so Command alone
      // does not tell the two apart.
      case "$ LINE ASSIGNS":
      case "$ LINE CONNECTIVITIES":
        strKey = "ELEMENT";
        eCmd = EConventCmd.FrameConnect;
        break;
      case "$ AREA ASSIGNS":
      case "$ AREA CONNECTIVITIES":
        strKey = "ELEMENT";
        eCmd = EConventCmd.AreaConnect;
        break;
      case "$ STATIC LOADS":
        strKey = "LOADCASE";
        eCmd = EConventCmd.LoadCase;
        break;
      case "$ POINT OBJECT LOADS":
        strKey = "POINTLOAD";
        eCmd = EConventCmd.PointLoad;
        break;
      case "$ LINE OBJECT LOADS":
        strKey = "LINELOAD";
        eCmd = EConventCmd.BeamLoad;
        break;
      case "$ AREA OBJECT LOADS":
        strKey = "AREALOAD";
        eCmd = EConventCmd.AreaLoad;
        break;
    }
    return strKey;
  }
}
}
