/*
 * Turns line-object-load records into BeamLoad objects and back. ImportData passes each LINELOAD
 * line to ReadData, which resolves the element through the shared m_L2LPool. ReadData then merges
 * the line into a load found by GetByKey or builds a new one, and uses m_bCanAdd to say whether
 * the result still needs adding; the added loads are then unit-converted. ExportData reverses the
 * type and direction codes. It finds the element number, story and load case through m_E2EPool,
 * the ELEMENT converter and m_Node2StoryPool, and skips any load for which one of these is
 * missing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.Etabs {
/// <summary>
/// Reads and writes "LINELOAD" records; one BeamLoad per element, load case, type and direction,
/// with up to four point values collected from repeated point-load lines.
/// </summary>
public class LineLoadConverter : AbsEtabsConverter {
  /// <summary>
  /// Set on the first export call and not cleared anywhere in this class, so the section header is
  /// written once per converter instance.
  /// </summary>
  private bool bHadWriteHeader = false;
  /// <summary>
  /// Written by ReadData: true after it creates a load and false after it merges into an existing
  /// one, so ImportData adds only new loads.
  /// </summary>
  private bool m_bCanAdd = true;
  protected override void ImportData(List<string> arrLine)
  {
    BeamLoad CurLnLoad = null;
    // The count before this call marks where the newly added loads begin, so loads from earlier
    // calls are not converted again.
    int nFirst = Count;
    for (int i = 0; i < arrLine.Count; ++i) {
      string strText = arrLine[i];
      // Only lines containing the LINELOAD keyword, anywhere in their text, are read.
      if (!strText.Contains("LINELOAD"))
        continue;
      bool iferror = false;
      ReadData(ref CurLnLoad, ref iferror, strText);
      if (iferror)
        continue;
      if (CurLnLoad == null || !m_bCanAdd)
        continue;
      ((IJalnodexObject)CurLnLoad).ID = Count + 1;
      Add(CurLnLoad);
    }
    // The loads added here are converted once every line is read, so values merged from later
    // lines are converted too.
    for (int i = nFirst; i < Count; ++i) {
      BeamLoad load = (BeamLoad)m_aSIObjects.GetByIndex(i);
      UnitConvert(ref load);
    }
  }
  protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
  {
    if (!bHadWriteHeader) { // 首次添加标题行
      modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), "$ LINE OBJECT LOADS\r\n");
      bHadWriteHeader = true;
    }

    var data = (BeamLoad)item;
    int nID = 0;
    int nStoryIdx = 0;
    string sStory   = string.Empty;
    string sLCName     = string.Empty;
    string sType    = string.Empty;
    string sDir     = string.Empty;
    string sLoadType = string.Empty;
    string sFormat  = string.Empty;
    // A load whose element has no export number in m_E2EPool is left out of the file.
    if (AbsEtabsConverter.m_E2EPool.ContainsKey(data.nElemK)) {
      nID = AbsEtabsConverter.m_E2EPool[data.nElemK];
    } else {
      return;
    }
    ///////////////////////////////
    var elem = (ElementConverter)(EtabsService.FindConvert("ELEMENT"));
    var val = elem.GetByID(data.nElemK);
    if (val != null) {
      // The story name comes from the element's nodeId2 through m_Node2StoryPool.
      nStoryIdx = val.nodeId2;
    } else {
      return;
    }
    /////////
    if (AbsEtabsConverter.m_Node2StoryPool.ContainsKey(nStoryIdx))
      sStory = AbsEtabsConverter.m_Node2StoryPool[nStoryIdx];
    else {
      return;
    }

    switch (data.nType) {
      case LoadType.eConcentratedForce:
        sType = "POINTF";
        break;
      case LoadType.eConcentratedMoment:
        sType = "POINTM";
        break;
      case LoadType.eConfiguredForce:
        sType = "UNIFF";
        break;
      case LoadType.eConfiguredMoment:
        sType = "UNIFM";
        break;
      default:
        return;
    }
    switch (data.strDir) {
      case "GX":
        sDir = "X";
        break;
      case "GY":
        sDir = "Y";
        break;
      case "GZ":
        // GZ is written as GRAV with its value negated, whether it was read from GRAV or from Z.
        sDir = "GRAV";
        break;
      case "LX":
        sDir = "1";
        break;
      case "LY":
        sDir = "2";
        break;
      case "LZ":
        sDir = "3";
        break;
      default:
        return;
    }
    // GRAV values are written negated; the stored load keeps its sign.
    double dSign = sDir == "GRAV" ? -1 : 1;
    ///////////////////////////////
    // Import keeps the load case in strDesc, the model side hands it over in strGroup.
    sLCName = string.IsNullOrEmpty(data.strGroup) ? data.strDesc : data.strGroup;
    switch (data.nType) {
      case LoadType.eConcentratedForce:
      case LoadType.eConfiguredForce:
        sLoadType = "FVAL";
        break;
      case LoadType.eConcentratedMoment:
      case LoadType.eConfiguredMoment:
        sLoadType = "MVAL";
        break;
      default:
        return;
    }

    // ////////////////////////////////////
    if (data.nType == LoadType.eConfiguredMoment || data.nType == LoadType.eConfiguredForce) {
      // A uniform load takes one line, where {5} is FVAL or MVAL and {6} is the signed dVal1;
      // import keeps both end values equal. For example, a GRAV load stored as -5 is written as
      // FVAL 5.
      sFormat = ("  LINELOAD  \"{0}\"  \"{1}\"  TYPE \"{2}\"  DIR \"{3}\"  LC \"{4}\"  {5} {6}\r\n");
      modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), sFormat,
          nID, sStory, sType, sDir, sLCName, sLoadType, dSign * data.dVal1);
    } else {
      // A point load writes one line per slot whose distance or value is non-zero. For example,
      // dVal1 = 10 at dDist1 = 0.5 in GX gives DIR "X" FVAL 10 RDIST 0.5, and an all-zero slot is
      // treated as unused.
      if (data.dDist1 != 0 || data.dVal1 != 0) {
        sFormat = ("  LINELOAD  \"{0}\"  \"{1}\"  TYPE \"{2}\"  DIR \"{3}\"  LC \"{4}\"  " + sLoadType + " {5}  RDIST {6}\r\n");
        modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), sFormat,
            nID, sStory, sType, sDir, sLCName, dSign * data.dVal1, data.dDist1);
      }
      ///////////////////////////////
      if (data.dDist2 != 0 || data.dVal2 != 0) {
        sFormat = ("  LINELOAD  \"{0}\"  \"{1}\"  TYPE \"{2}\"  DIR \"{3}\"  LC \"{4}\"  " + sLoadType + " {5}  RDIST {6}\r\n");
        modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), sFormat,
            nID, sStory, sType, sDir, sLCName, dSign * data.dVal2, data.dDist2);
      }
      ///////////////////////////////
      if (data.dDist3 != 0 || data.dVal3 != 0) {
        sFormat = ("  LINELOAD  \"{0}\"  \"{1}\"  TYPE \"{2}\"  DIR \"{3}\"  LC \"{4}\"  " + sLoadType + " {5}  RDIST {6}\r\n");
        modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), sFormat,
            nID, sStory, sType, sDir, sLCName, dSign * data.dVal3, data.dDist3);
      }
      ///////////////////////////////
      if (data.dDist4 != 0 || data.dVal4 != 0) {
        sFormat = ("  LINELOAD  \"{0}\"  \"{1}\"  TYPE \"{2}\"  DIR \"{3}\"  LC \"{4}\"  " + sLoadType + " {5}  RDIST {6}\r\n");
        modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), sFormat,
            nID, sStory, sType, sDir, sLCName, dSign * data.dVal4, data.dDist4);
      }
    }


  }

  private void ReadData(ref BeamLoad CurLnLoad, ref bool iferror, string strText)
  {
    // arSplitSpace[1] and [2] are the line name and story, which together key m_L2LPool to the
    // element number; without a match the line is flagged as an error.
    var arSplitSpace = SplitToSingle(strText);
    e2kLine Line = new e2kLine();
    int nOID = 0;
    Line.lineName = arSplitSpace[1];
    Line.sStory = arSplitSpace[2];
    CurLnLoad = null;
    if (AbsEtabsConverter.m_L2LPool.ContainsKey(Line)) {
      nOID = AbsEtabsConverter.m_L2LPool[Line];
    } else {
      iferror = true;
      return;
    }
    var dict = SplitToMap(strText);
    if (!dict.ContainsKey("LC")) {
      iferror = true;
      return;
    }
    // Lines with the same element, LC text, type and direction merge into one load; dict["TYPE"]
    // throws when TYPE is missing.
    CurLnLoad = GetByKey(nOID, dict["LC"], dict["TYPE"], dict["DIR"]);
    // A new load takes the LC text as strDesc and the file's type and direction codes mapped to
    // LoadType and strDir. An unknown code sets iferror before ImportData can add the load.
    if (CurLnLoad == null) {
      m_bCanAdd = true;
      CurLnLoad = new BeamLoad();
      CurLnLoad.nElemK = nOID;
      CurLnLoad.strDesc = dict["LC"];
      switch (dict["TYPE"]) {
        case "POINTF": CurLnLoad.nType = LoadType.eConcentratedForce; break;
        case "POINTM": CurLnLoad.nType = LoadType.eConcentratedMoment; break;
        case "UNIFF": CurLnLoad.nType = LoadType.eConfiguredForce; break;
        case "UNIFM": CurLnLoad.nType = LoadType.eConfiguredMoment; break;
        default: iferror = true; return;
      }
      switch (dict["DIR"]) {
        case "GRAV": CurLnLoad.strDir = "GZ"; break;
        case "X":
        case "Y":
        case "Z": CurLnLoad.strDir = "G" + dict["DIR"]; break;
        case "1": CurLnLoad.strDir = "LX"; break;
        case "2": CurLnLoad.strDir = "LY"; break;
        case "3": CurLnLoad.strDir = "LZ"; break;
        default: iferror = true; return;
      }
    } else
      m_bCanAdd = false;
    // A uniform load spans relative distance 0 to 1 with equal end values, and a further line for
    // the same load adds to them; GRAV values are negated on import and again on export.
    if (dict["TYPE"] == "UNIFF" || dict["TYPE"] == "UNIFM") {
      // Two UNIFF lines for the same load in DIR X, with FVAL 2 and FVAL 3, leave dVal1 = dVal2 =
      // 5.
      CurLnLoad.dDist1 = 0;
      CurLnLoad.dDist2 = 1;
      if (dict["DIR"] == "GRAV") {
        // MVAL is read whenever FVAL is absent, so a line with neither key throws on that lookup.
        if (dict.ContainsKey("FVAL"))
          CurLnLoad.dVal2 = CurLnLoad.dVal1 += -1 * System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
        else
          CurLnLoad.dVal2 = CurLnLoad.dVal1 += -1 * System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
      } else {
        if (dict.ContainsKey("FVAL"))
          CurLnLoad.dVal2 = CurLnLoad.dVal1 += System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
        else
          CurLnLoad.dVal2 = CurLnLoad.dVal1 += System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
      }
    } else {
      // Point values fill the first free slot: slot 1 while its distance and value are both 0,
      // slots 2 to 4 while their distance is 0. For example, POINTF GRAV FVAL 5 RDIST 0.25
      // followed by FVAL 8 RDIST 0.75 gives dDist1 0.25, dVal1 -5, dDist2 0.75 and dVal2 -8. A
      // line that finds no free slot changes nothing.
      if (CurLnLoad.dDist1 == 0 && CurLnLoad.dVal1 == 0) {
        // Without RDIST the slot's distance stays 0.
        if (dict.ContainsKey("RDIST"))
          CurLnLoad.dDist1 = System.Convert.ToDouble(dict["RDIST"], CultureInfo.InvariantCulture);
        if (dict["DIR"] == "GRAV") {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal1 = -1 * System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal1 = -1 * System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        } else {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal1 = System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal1 = System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        }
      } else if (CurLnLoad.dDist2 == 0) {
        if (dict.ContainsKey("RDIST"))
          CurLnLoad.dDist2 = System.Convert.ToDouble(dict["RDIST"], CultureInfo.InvariantCulture);
        if (dict["DIR"] == "GRAV") {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal2 = -1 * System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal2 = -1 * System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        } else {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal2 = System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal2 = System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        }
      } else if (CurLnLoad.dDist3 == 0) {
        if (dict.ContainsKey("RDIST"))
          CurLnLoad.dDist3 = System.Convert.ToDouble(dict["RDIST"], CultureInfo.InvariantCulture);
        if (dict["DIR"] == "GRAV") {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal3 = -1 * System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal3 = -1 * System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        } else {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal3 = System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal3 = System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        }
      } else if (CurLnLoad.dDist4 == 0) {
        if (dict.ContainsKey("RDIST"))
          CurLnLoad.dDist4 = System.Convert.ToDouble(dict["RDIST"], CultureInfo.InvariantCulture);
        if (dict["DIR"] == "GRAV") {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal4 = -1 * System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal4 = -1 * System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        } else {
          if (dict.ContainsKey("FVAL"))
            CurLnLoad.dVal4 = System.Convert.ToDouble(dict["FVAL"], CultureInfo.InvariantCulture);
          else
            CurLnLoad.dVal4 = System.Convert.ToDouble(dict["MVAL"], CultureInfo.InvariantCulture);
        }
      }
    }
  }
  private void UnitConvert(ref BeamLoad data)
  {
    // Only values are converted, a point force as a force, a point moment as a moment and the
    // others per length; the relative distances stay unitless.
    CUnitConvert u = IUnitMgr.Instance().GeomUnitMgr;
    // Any type other than the three named ones falls through to ConvertUnitForce, which covers
    // uniform forces.
    Func<double, double> f = data.nType == LoadType.eConcentratedForce ? (Func<double, double>)u.ConvertForce
        : data.nType == LoadType.eConcentratedMoment ? u.ConvertMoment : data.nType == LoadType.eConfiguredMoment ? u.ConvertUnitMoment : u.ConvertUnitForce;
    data.dVal1 = f(data.dVal1);
    data.dVal2 = f(data.dVal2);
    data.dVal3 = f(data.dVal3);
    data.dVal4 = f(data.dVal4);
  }
/// <summary>
/// Finds the load by element, LC text, type and direction; an unknown type or direction name
/// finds nothing.
/// </summary>
public BeamLoad GetByKey(int nKey, string strDesc, string sType, string sDir)
{
// These lookup tables are rebuilt on every call, and ReadData calls GetByKey once per LINELOAD
// line.
Dictionary<string, LoadType> dic = new Dictionary<string,LoadType>();
dic.Add("POINTF",LoadType.eConcentratedForce);
dic.Add("POINTM",LoadType.eConcentratedMoment);
dic.Add("UNIFF",LoadType.eConfiguredForce);
dic.Add("UNIFM",LoadType.eConfiguredMoment);
// The file's direction names as ReadData stores them.
Dictionary<string, string> dirs = new Dictionary<string, string>();
// GRAV and Z both map to GZ, so a GRAV line and a Z line for the same element, LC and type merge
// into one load.
dirs.Add("GRAV", "GZ"); dirs.Add("X", "GX"); dirs.Add("Y", "GY"); dirs.Add("Z", "GZ");
dirs.Add("1", "LX"); dirs.Add("2", "LY"); dirs.Add("3", "LZ");

  // Scans all stored loads in order. LC text is compared exactly, so names that differ in case or
  // spacing give separate loads.
  int nCount = m_aSIObjects.Count;
  for (int i = 0; i < nCount; i++) {
    BeamLoad curLoadData = m_aSIObjects.GetByIndex(i) as BeamLoad;
    if (dic.ContainsKey(sType) && curLoadData.nType == dic[sType])
    {
    if (curLoadData.nElemK == nKey && curLoadData.strDesc == strDesc && dirs.ContainsKey(sDir) && curLoadData.strDir == dirs[sDir]) {
      return curLoadData;
    }
   }
  }
  return null;
}
}
}
