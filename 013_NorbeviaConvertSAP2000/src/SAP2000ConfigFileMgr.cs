/*
 * Reads SAP2000Config.cfg from a Config folder beside the entry assembly and adds each upper-cased
 * line under an *IGNORE header to the caller's list, skipping duplicates.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Norbevia.Convert.SAP2000
{
    public class SAP2000ConfigFileMgr
    {
        #region Instance
        private static SAP2000ConfigFileMgr _Instance;
        public static SAP2000ConfigFileMgr Instance
        {
            get
            {
                if (_Instance == null)
                {
                    _Instance = new SAP2000ConfigFileMgr();
                }
                return _Instance;
            }
        }
        #endregion Instance

        /// <summary>
        /// Lines before any header, or under another header, are dropped, and entries already in
        /// the list are kept.
        /// </summary>
        public void ReadCongfigFile(ref List<string> IgnorKey)
        {
            int nOptionValue = 0;

            // Application directory.
            Assembly entryAssembly = Assembly.GetEntryAssembly();
            if (entryAssembly == null)
                return;

            // Location is the assembly's file path, so Parent is its folder.
            DirectoryInfo fileInfo = new DirectoryInfo(entryAssembly.Location);
            StreamReader sr = new StreamReader(Path.Combine(fileInfo.Parent.FullName, "Config", "SAP2000Config.cfg"));
            if (sr == null)
                return;

            string cfgAll = sr.ReadToEnd();
            sr.Close();

            // Splitting on \r and \n separately leaves an empty entry for each CRLF, which the
            // length check skips.
            string[] cfgLine = cfgAll.Split("\r\n".ToCharArray());
            int Len = cfgLine.Length;

            for (int Ind = 0; Ind < Len; Ind++)
            {
                // Trimming and upper-casing make matching case-insensitive, so ' *ignore ' still
                // matches *IGNORE.
                string S = cfgLine[Ind].Trim().ToUpper();

                if (S.Length < 1)
                    continue;

                if (S.StartsWith("*"))
                {
                    // Any header closes the previous section, and only *IGNORE starts collecting
                    // keys.
                    nOptionValue = 0;
                    if (S == "*IGNORE") nOptionValue = 1;
                    continue;
                }

                if (1 == nOptionValue)
                {
                    if (IgnorKey.Contains(S) == false)
                        IgnorKey.Add(S);
                    continue;
                }
            }
        }
    }
}
