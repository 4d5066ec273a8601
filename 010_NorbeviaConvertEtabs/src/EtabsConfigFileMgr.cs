/*
 * Reads EtabsConfig.cfg from a Config folder beside the entry assembly and adds to the caller's
 * list each non-empty line under an *IGNORE heading, upper-cased and without duplicates.
 */
using System;
using System.Collections.Generic;

namespace Norbevia.Convert.Etabs {
/** Read Config File of EtabsConvert
 */
public class EtabsConfigFileMgr {
  #region Instacne
  private static EtabsConfigFileMgr _Instance = null;
  /// <summary>
  /// Created on first access and reused afterwards.
  /// </summary>
  public static EtabsConfigFileMgr Instance { get { if (_Instance == null) _Instance = new EtabsConfigFileMgr(); return _Instance; } }
  #endregion
  // 读配置文件
  public void ReadCongfigFile(ref List<string> IgnorKey)
  {
    int    nStatus = 0;
    string sKey;
    string fileName;
    System.Reflection.Assembly aA = System.Reflection.Assembly.GetEntryAssembly();
    fileName = aA.Location;
    //////////////////////////////////
    System.IO.DirectoryInfo myDIinfo = new System.IO.DirectoryInfo(fileName);
    // DirectoryInfo is built on the assembly's file path, so Parent is the folder holding that
    // file; an assembly in folder Bin gives Bin\Config\EtabsConfig.cfg.
    fileName = System.IO.Path.Combine(myDIinfo.Parent.FullName, "Config", "EtabsConfig.cfg");
    //////////////////////////////////
    System.IO.StreamReader sr = new System.IO.StreamReader(fileName);
    if (sr == null)
      return;
    string str = sr.ReadToEnd();
    sr.Close();
    // CR and LF are split separately, which leaves empty entries between CR LF pairs; the length
    // check below skips them.
    string[] arr = str.Split("\r\n".ToCharArray());
    int count = arr.Length;
    for (int i = 0; i < count; ++i) {
      sKey = arr[i].Trim().ToUpper();
      if (sKey.Length < 1)
        continue;
      /////////////////////////////////////////////
      if (sKey.StartsWith("*")) {
        nStatus = 0;
        if (sKey == ("*IGNORE"))
          nStatus = 1;
        continue;
      }
      /////////////////////////////////////////////
      if (1 == nStatus) {
        if (!IgnorKey.Contains(sKey))
          IgnorKey.Add(sKey);
      }
    }
  }
}
}
