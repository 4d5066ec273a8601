/*
 * Keeps a singleton set of reference-record pools, one per command keyword, and saves or loads
 * them as versioned .rcd files in a record folder. Setting RecordPath creates the folder and
 * rescans it, and LoadRecordVersions lists the .rcd files by creation time, which gives
 * LastVersionName. LoadRefRecordPool rebuilds the pool map from JalnodexCommand and lets each pool
 * deserialize from the same line array. SaveRefRecordPool serializes every pool into one file and
 * records the version name. FindRecordPool and FindSubRecordPool create a pool on demand when the
 * map lacks it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Reflection;
using norbevia.util;

namespace norbevia.convert
{
    public class RefRecordService
    {
        /// <summary>
        /// Created on first use of the class, so the private constructor runs while recordPath is
        /// still empty.
        /// </summary>
        private static RefRecordService intance = new RefRecordService();
        protected LogService logService;

        private String recordPath = String.Empty;
        /// <summary>
        /// Keyed by command string, and each key is a JalnodexCommand value, since CreateRecordPool
        /// throws for any other.
        /// </summary>
        private Dictionary<String, IRefRecordPool> recordPoolMap = new Dictionary<string, IRefRecordPool>();
        /// <summary>
        /// Version names without extension, oldest first by file creation time; SaveRefRecordPool
        /// appends new names at the end.
        /// </summary>
        private List<String> versionNames = new List<string>();
        private String projectName = String.Empty;

        #region 构造方法
        /// <summary>
        /// 构造方法
        /// </summary>
        private RefRecordService()
        {
            logService = new LogService(this.GetType() );
            recordPath = "";
            // With an empty path, Directory.Exists is false, so versionNames stays empty until
            // RecordPath is set.
            LoadRecordVersions();
        }
        #endregion

        public static RefRecordService INST
        {
            get { return intance; }
        }

        public String RecordPath
        {
            get { return recordPath; }
            set {
                // Only a changed value takes effect: the folder is created if absent and the
                // version list is rebuilt from it, while setting the same path again does nothing.
                if (!recordPath.Equals(value))
                {
                    recordPath = value;
                    if(!Directory.Exists(recordPath))
                    {
                        Directory.CreateDirectory(recordPath);
                    }                    
                    LoadRecordVersions();
                }
            }
        }

       
        public List<String> VersionNames
        {
            get { return versionNames; }
        }

        public String LastVersionName
        {
            get {
                // An empty list triggers one rescan of the folder; if it is still empty, the
                // getter logs an error and returns an empty string.
                if (versionNames.Count < 1)
                {
                    LoadRecordVersions();
                }
                if (versionNames.Count > 0) 
                { 
                    // The last entry is the .rcd file with the latest creation time, so with
                    // versions A then B this returns B.
                    return versionNames[versionNames.Count - 1]; 
                }
                else 
                { 
                    logService.Error( "没有备份记录");
                    return ""; 
                }
            }
        }

        public String LastVersionFile
        {
            // Joins path, name and extension with no separator inserted; with no versions the name
            // part is empty.
            get { return recordPath + LastVersionName + ".jalnodex";}
        }

        public String GetVersionFile(String verName, String ext = ".jalnodex")
        {
            // Uses the same joining as LastVersionFile, and ext can pick other files of a version,
            // such as "_new.jalnodex" as checked by GetAllUpdateVersion.
            return recordPath + verName + ext;
        }


        /// <summary>
        /// 清除
        /// </summary>
        public void Clear()
        {
            // Calls Clear on each pool and keeps the pools themselves in the map.
            foreach (IRefRecordPool pool in recordPoolMap.Values)
            {
                pool.Clear();
            }
        }

        /// <summary>
        /// 加载ID记录池
        /// </summary>
        public bool LoadRefRecordPool(String versionName)
        {
            // The map is emptied and refilled with one fresh pool per command before reading, so
            // pools created on demand earlier are replaced.
            recordPoolMap.Clear();
            InitialRecordPool();
            //加载mgt和ID对应关系
            try
            {
                // A separator goes between folder and name here, and Encoding.Default matches the
                // encoding SaveRefRecordPool writes with.
                StreamReader sr = new StreamReader( recordPath+ Path.DirectorySeparatorChar + versionName + ".rcd", Encoding.Default);
                // Splitting on '\r' and '\n' separately makes each CRLF leave an empty string
                // between lines, so pools see blank entries in the array.
                String[] arrLine = sr.ReadToEnd().Split("\r\n".ToCharArray());
                int index = 0;
                foreach (IRefRecordPool pool in recordPoolMap.Values)
                {
                    if (!pool.Command.Equals(JalnodexCommand.ENDFLAG))
                    {
                        // index is reset for every pool, so each one reads the whole array from
                        // its start instead of continuing where the previous pool stopped.
                        index = 0;
                        pool.Deserialize(arrLine, ref index);
                    }
                    
                }
                sr.Close();
                return true;
            }
            catch (System.Exception ex)
            {
                // Any exception, such as a missing file, is logged and yields false; the map keeps
                // the fresh pools and whatever they had read.
                logService.Error(ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// 保存ID记录池
        /// </summary>
        public bool SaveRefRecordPool(String versionName)
        {
            // All pools are written in map order into one text, which then overwrites the file
            // because append is false.
            StringBuilder modelBuilder = new StringBuilder();
            foreach (IRefRecordPool pool in recordPoolMap.Values)
            {
                pool.Serialize(ref modelBuilder);
            }
            try
            {
                StreamWriter sw = new StreamWriter(recordPath+ Path.DirectorySeparatorChar + versionName + ".rcd", false, Encoding.Default);
                sw.Write(modelBuilder.ToString());
                // After the write, a new name is appended at the end, which keeps the oldest-first
                // order; a name already in the list keeps its place.
                sw.Close();

                //加入版本号
                if (!versionNames.Contains(versionName)) { versionNames.Add(versionName); }
                return true;
            }
            catch (System.Exception ex)
            {
                logService.Error(ex.ToString());
                return false;
            }           
        }

        /// <summary>
        /// 创建新版本
        /// </summary>
        public String CreateNewRecordVersion()
        {
            // Builds only a name from today's date and a count one past the known versions, so
            // with three versions the suffix is v4; nothing is saved until SaveRefRecordPool.
            String date = DateTime.Now.ToString("yyyy-MM-dd");
            int number = versionNames.Count + 1;
            return String.Format("{0}-v{1}", date, number);
        }

        /// <summary>
        /// 寻找指定的子池
        /// </summary>
        public IRefRecordPool FindRecordPool(String command)
        {
            if (recordPoolMap.ContainsKey(command))
            {
                return recordPoolMap[command];
            }
            else
            {
                // Creates and registers the pool on first use; throws for a command that is not
                // one of the JalnodexCommand constants.
                IRefRecordPool newPool = CreateRecordPool(command);
                recordPoolMap.Add(command, newPool);
                return newPool;
            }
        }

        /// <summary>
        /// 寻找指定的子池
        /// </summary>
        public IRefRecordPool FindSubRecordPool(String command, String foreignRef, String subCommand)
        {
            // Uses the same on-demand creation as FindRecordPool, then hands the sub-pool lookup
            // to the top pool by foreign reference and sub-command.
            if (recordPoolMap.ContainsKey(command))
            {
                return recordPoolMap[command].FindSubPool(foreignRef, subCommand);
            }
            else
            {
                IRefRecordPool newPool = CreateRecordPool(command);
                recordPoolMap.Add(command, newPool);
                return newPool.FindSubPool(foreignRef, subCommand);
            }
        }

        /// <summary>
        /// 加载记录版本
        /// </summary>
        protected void LoadRecordVersions()
        {
            versionNames.Clear();
            if (Directory.Exists(recordPath))
            {
                Dictionary<DateTime, String> dataPool = new Dictionary<DateTime, string>();
                List<DateTime> dateList = new List<DateTime>();
                foreach (String path in Directory.GetFiles(recordPath))
                {
                    FileInfo fInfo = new FileInfo(path);
                    // The extension test is exact and case-sensitive, so a file ending in .RCD is
                    // ignored.
                    if (fInfo.Extension.Equals(".rcd"))
                    {
                        // Replace removes every ".rcd" in the file name, not only the extension.
                        String name = fInfo.Name.Replace(".rcd", "");
                        DateTime date =File.GetCreationTime(path);
                        // Files that share a creation time are moved one tick later until each has
                        // a distinct key; their relative order then follows GetFiles order.
                        while(dataPool.ContainsKey(date))
                        {
                            date = date.AddTicks(1);
                        }
                        dataPool.Add(date,name);
                        dateList.Add(date);
                    }
                }
                dateList.Sort();
                foreach (DateTime date in dateList)
                {
                    versionNames.Add(dataPool[date]);
                }
            }
        }


        public StringBuilder GetRecordNodes()
        {
            StringBuilder builder = new StringBuilder();
            foreach (IRefRecordPool pool in recordPoolMap.Values)
            {
                builder.Append(pool.RecordNote);
                // Appends the two characters '/' and 'n' after each note, not a newline.
                builder.Append("/n");
            }
            return builder;
        }

        /// <summary>
        /// 初始化所有构建记录池
        /// </summary>
        protected void InitialRecordPool()
        {
            IRefRecordPool pool = null;
            // One pool per public constant of JalnodexCommand, added to a map the caller must have
            // cleared, or duplicate keys throw.
            FieldInfo[] fieldsInfo = typeof(JalnodexCommand).GetFields(BindingFlags.Static | BindingFlags.Public);
            foreach (FieldInfo info in fieldsInfo)
            {
                String command = info.GetValue(null).ToString();
                pool = CreateRecordPool(command);
                recordPoolMap.Add(command, pool);
            }            
        }
        public IRefRecordPool CreateRecordPool(String command)
        {
            IRefRecordPool pool = null;
            FieldInfo[] fieldsInfo = typeof(JalnodexCommand).GetFields(BindingFlags.Static | BindingFlags.Public);
            foreach (FieldInfo info in fieldsInfo)
            {
                // Only a command string equal to one of the JalnodexCommand values gets a pool;
                // anything else falls through to the throw.
                if (command.Equals(info.GetValue(null).ToString()))
                {
                    // Every command gets the same RefRecordPool type, and only its Command
                    // differs.
                    pool = new RefRecordPool();
                    pool.Command = command;
                    return pool;
                }
            }
            throw new Exception("未实现");
        }
      
        /// <summary>
        /// 清除所有备份文件
        /// </summary>
        public void ClearAllBackupFile()
        {
            try
            {
                foreach (String path in Directory.GetFiles(this.recordPath))
                {
                    // Deletes every file in the folder, not just record files, then the folder
                    // itself, which is made again empty; any failure is swallowed and later steps are skipped.
                    File.Delete(path);
                }
                Directory.Delete(this.recordPath);
                Directory.CreateDirectory(this.recordPath);
                // Once the folder is recreated, the pool map and version list are emptied, and
                // MapParamSectionService then reloads its data and name map.
                recordPoolMap.Clear();
                  versionNames.Clear();
                MapParamSectionService.INST.LoadNorbeviaDataDB();
                MapParamSectionService.INST.LoadNameMap();
                  
            }
            catch { }
        }


        /// <summary>
        /// 获取所有含修改的版本
        /// </summary>
        public List<String> GetAllUpdateVersion()
        {
            List< String> versions = new List<string>();
            foreach (String version in VersionNames)
            {
                // A version counts as updated if any of its three change files exists; the paths
                // use the same no-separator joining as GetVersionFile.
                if (File.Exists(recordPath + version + "_new.jalnodex") ||
                    File.Exists(recordPath + version + "_update.jalnodex") ||
                     File.Exists(recordPath + version + "_delete.jalnodex"))
                { versions.Add(version); }
            }
            return versions;
        }
    }
}
