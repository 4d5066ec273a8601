/*
 * Builds the file and folder paths the application reads and writes, rooted in the executing
 * assembly's folder, and configures log4net from a config file under that root. A single instance
 * is created by a static initializer and exposed through INST. Its one piece of mutable state is
 * AppPath, which most paths derive from and a caller may override; DefaultAppPath ignores that
 * override. Most folder properties create their folder on read if it is missing, while file
 * properties only compose a path. Static helpers test whether a file can be opened for read-write
 * and copy a folder tree recursively.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;

namespace norbevia.util
{
	public class AppPathService
	{
		/// <summary>
		/// Private so INST is the only instance. The constructor runs the log4net setup, so
		/// DataPath, and with it the Data folder, is resolved and created when the static
		/// initializer builds the instance, before any caller can change AppPath.
		/// </summary>
		private AppPathService()
		{
			Log4NetConfig();
		}
        /// <summary>
        /// The value _lopen returns on failure. Static initializers run in textual order, so this
        /// is set before _intance is built below.
        /// </summary>
        public static IntPtr HFILE_ERROR = new IntPtr(-1);
        /// <summary>
        /// Win32 open used by IsFileOpen; OF_READWRITE and OF_SHARE_DENY_NONE below are OR'd into
        /// its second argument.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr _lopen(string lpPathName, int iReadWrite);
        [DllImport("kernel32.dll")]
        public static extern bool CloseHandle(IntPtr hObject);
        /// <summary>
        /// Mode bits for _lopen: 2 combined with 0x40 gives 0x42 when IsFileOpen ORs them.
        /// </summary>
        public const int OF_READWRITE = 2;
        public const int OF_SHARE_DENY_NONE = 0x40;

        /// <summary>
        /// Tries to open the file for read-write. A missing file gives false, a failed open gives
        /// true, and a successful open is closed at once and gives false. Any cause of a failed
        /// open is reported as true, not only a lock held by another process.
        /// </summary>
        public static bool IsFileOpen(string fileName)
        {
            if (!File.Exists(fileName)) return false;
            IntPtr vHandle = _lopen(fileName, OF_READWRITE | OF_SHARE_DENY_NONE);
           
            if (vHandle == HFILE_ERROR)
            {
               
                return true;
            }
            // Closed straight away so the probe itself does not leave the file held open.
            CloseHandle(vHandle);
            return false;
        }


		/// <summary>
		/// Built once by the static initializer; building it runs the constructor and so the
		/// log4net setup.
		/// </summary>
		private static AppPathService _intance = new AppPathService();
		public static AppPathService INST
		{
			get
			{
				return _intance;
			}
		}

		/// <summary>
		/// This and the two unit defaults below are literal constants, not read from any file.
		/// </summary>
		public static string DefaultJalnodexVersion
		{
			get { return "8.3.6"; }
		}


		public static string DefaultForceUnit
		{
			get { return "KN"; }
		}
		public static string DefaultLengthUnit
		{
			get { return "mm"; }
		}

        /// <summary>
        /// Bare file names that DbFileName, NameMapFileName and the section properties join to
        /// DataPath; nothing in this class changes them.
        /// </summary>
        private string dbFileName = "NorbeviaSection.mdb";

        private string nameMapFileName = "SectionCode.map";
		/// <summary>
		/// Read by Log4NetConfig as DataPath plus this name.
		/// </summary>
		private string logConfigFile = "log4net.config";
		/// <summary>
		/// Loads log4net settings from the Data folder and keeps watching the file, so edits are
		/// picked up while the program runs. Reading DataPath here creates the Data folder if
		/// missing, and a later change to AppPath does not re-point logging.
		/// </summary>
		public void Log4NetConfig()
		{
			FileInfo fi=new FileInfo(DataPath+logConfigFile);
			log4net.Config.XmlConfigurator.ConfigureAndWatch(fi);
		}

		#region 初始化默认对应的文件
		/// <summary>
		/// Recomputed on each read as the executing assembly's folder plus a trailing separator,
		/// and unaffected by the AppPath setter, so every path built on it stays beside the
		/// assembly.
		/// </summary>
		public string DefaultAppPath
		{
			get
			{
				return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + Path.DirectorySeparatorChar;
			}
		}
		/// <summary>
		/// Unlike most folder properties, this one does not create its folder.
		/// </summary>
		public string DefaultDataPath
		{
			get
			{
                return DefaultAppPath + "DefaultData" + Path.DirectorySeparatorChar;
			}
		}
        /// <summary>
        /// Created on demand. EventUrlPath and EventFile sit below this folder and, like it, follow
        /// DefaultAppPath rather than AppPath.
        /// </summary>
        public string SchedulerPath
        {
            get
            {
                string vPath = DefaultAppPath + "SchedulerPath" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);

                return vPath;
            }
        }
        public string EventUrlPath
        {
            get
            {
                // Temp subfolder of SchedulerPath; CreateDirectory also makes SchedulerPath itself
                // if it is absent.
                string vPath = DefaultAppPath + "SchedulerPath" + Path.DirectorySeparatorChar + "Temp" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);

                return vPath;
            }
        }
        /// <summary>
        /// Composes the path only: neither the Data subfolder nor the file is created here, so a
        /// reader must expect it may not exist.
        /// </summary>
        public string EventFile
        {
            get
            {
                string vFile = DefaultAppPath + "SchedulerPath" + Path.DirectorySeparatorChar + "Data" + Path.DirectorySeparatorChar + "events.xml";
               

                return vFile;
            }
        }
        public string TempPath
        {
            get
            {
                // The system temp folder, independent of AppPath.
                return Path.GetTempPath();
            }
        }
        /// <summary>
        /// Null means not yet resolved; the getter fills it lazily.
        /// </summary>
        private string appPath = null;
        /// <summary>
        /// Root for most folders and files below. The first read caches the assembly folder with a
        /// trailing separator. A value set here is used as given by every later AppPath-based read,
        /// so it must end with a separator: a root D\Work without one yields D\WorkData\ for
        /// DataPath. Setting null makes the next read fall back to the assembly folder.
        /// </summary>
        public string AppPath 
        {
            get
            {
                if (appPath == null)
                {
                    appPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + Path.DirectorySeparatorChar;
                }
                return appPath;
            }
            set
            {
                appPath = value;
            }
        }

        /// <summary>
        /// Built on DataPath, so reading it creates the Data folder.
        /// </summary>
        public string LoadCombinRatioFile
        {
            get
            {
                return DataPath + "LoadCombinRatio.lcr";
            }
        }

        /// <summary>
        /// Beside the assembly, not under AppPath.
        /// </summary>
        public string NorbeviaUIFile
        {
            get
            {
                return DefaultAppPath + "norbevia.uic";
            }
        }



		/// <summary>
		/// Follows DefaultAppPath, so it stays beside the assembly even when AppPath is changed.
		/// </summary>
		public string PMLPath
		{
			get
			{
                string vPath = DefaultAppPath + "PMLLIB" + Path.DirectorySeparatorChar;
				if ( !Directory.Exists(vPath) )
					Directory.CreateDirectory( vPath);
				return vPath;
			}
		}

        /// <summary>
        /// Per-structure backup folder. Slashes in strucRef become dashes so the reference forms
        /// one folder name: "A/B/C" gives BackUp\A-B-C\ under AppPath. BackupPath is evaluated
        /// first, so with a null strucRef the BackUp folder is already created before Replace
        /// throws.
        /// </summary>
        public string GetBackupPath(string strucRef)
        {
            string vPath = BackupPath + strucRef.Replace('/','-') + Path.DirectorySeparatorChar;
            if (!Directory.Exists(vPath))
                Directory.CreateDirectory(vPath);
            return vPath;
        }
        public string BackupPath
        {
            get
            {
                string vPath = AppPath + "BackUp" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath))
                    Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        /// <summary>
        /// This and the folder properties after it follow one pattern: AppPath plus a fixed name
        /// and separator, created on any read that finds it missing. A read can therefore throw if
        /// the root is not writable.
        /// </summary>
        public string ModelFilePath
        {
            get
            {
                string vPath = AppPath + "ModelFile" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string UpdatePath
        {
            get
            {
                string vPath = AppPath + "Update" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string WorkFlowPath
        {
            get
            {
                string vPath = AppPath + "WorkFlow" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string SignNamePath
        {
            get
            {
                string vPath = AppPath + "SignName" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string VMTemplatePath
        {
            get
            {
                string vPath = AppPath + "Template" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string EXCELTemplatePath
        {
            get
            {
                string vPath = AppPath + "EXCELTemplate" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string DataBasePath
        {
            get
            {
                string vPath = AppPath + "DataBase" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }
        /// <summary>
        /// Log4NetConfig, the section, wall, slab and material files, and the config files below
        /// all compose on this folder, so reading any of them creates it.
        /// </summary>
        public string DataPath
        {
            get
            {
                string vPath = AppPath + "Data" + Path.DirectorySeparatorChar;
				if ( !Directory.Exists(vPath) )
					Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        public string CaesarDataPath
        {
            get
            {
                string vPath = AppPath + "CaesarData" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }
        
        /// <summary>
        /// Nested under DataPath, so one read can create both Data and Support.
        /// </summary>
        public string SupportPath
        {
            get
            {
                string vPath = DataPath + "Support" + Path.DirectorySeparatorChar; 
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }
        public string RevitFamilyPath
        {
            get
            {
                string vPath = AppPath + "Family" + Path.DirectorySeparatorChar;
                if (!Directory.Exists(vPath))
                    Directory.CreateDirectory(vPath);
                return vPath;
            }
        }

        /// <summary>
        /// File path only; the DataBaseXml folder is not created, here or for DataMaterialXmlPath.
        /// </summary>
        public string DataSectionXmlPath
        {
            get
            {
                return AppPath + "DataBaseXml" + Path.DirectorySeparatorChar + "SectionDB.xml";
                
            }
        } 
        
        #region Material

        public string DataMaterialXmlPath
        {
            get
            {
                return AppPath + "DataBaseXml" + Path.DirectorySeparatorChar +"MaterialDB.xml";
            }
        }

		public string DbFileName
		{
			get { return this.dbFileName; }
		}
	
		public string NameMapFileName
		{
			get { return this.nameMapFileName; }
		}



		/// <summary>
		/// DefaultGenSectionDBFile below returns this same path.
		/// </summary>
		public string DefaultSectionDBFile
		{
            get
            {
				return DataPath + DbFileName;
            }
		}

		public string DefaultRevitSectionMapFile
		{
			get { return DataPath + "RevitSection.map"; }
		}

        public string DefaultIsmSectionMapFile
        {
            get { return DataPath + "IsmSection.map"; }
        }

        public string DefaultS2kSectionMapFile
        {
            get { return DataPath + "S2kSection.map"; }
        }

        public string DefaultE2kSectionMapFile
        {
            get { return DataPath + "E2kSection.map"; }
        }

		/// <summary>
		/// Uses the nameMapFileName field rather than a literal like its siblings.
		/// </summary>
		public string DefaultPdmsSectionMapFile
		{
			get { return DataPath +nameMapFileName; }
		}

        public string DefaultGenSectionDBFile
        {
            get
            {
                return DataPath + DbFileName;
            }
        }

		public string DefaultStaadSectionMapFile
		{
			get { return DataPath + "StaadSection.map"; }
		}


		#region wall
		/// <summary>
		/// The wall, slab and material groups each pair a database file with one map file per
		/// external format, all as plain names under DataPath.
		/// </summary>
		public string DefaultWallThickDBFile
		{
			get
			{
				return DataPath + "NorbeviaWallThickness.mdb";
			}
		}

		public string DefaultRevitWallThicknessMapFile
		{
			get
			{
				return DataPath + "RevitWallThickness.map";
			}
		}

		public string DefaultIsmWallThicknessMapFile
		{
			get
			{
				return DataPath + "IsmWallThickness.map";
			}
		}

		public string DefaultS2kWallThicknessMapFile
		{
			get
			{
                return DataPath + "S2kWallThickness.map";
			}
		}
        public string DefaultE2kWallThicknessMapFile
        {
            get
            {
                return DataPath + "E2kWallThickness.map";
            }
        }


		public string DefaultPdmsWallThicknessMapFile
		{
			get
			{
				return DataPath + "PdmsWallThickness.map";
			}
		}



		public string DefaultStaadWallThicknessMapFile
		{
			get
			{
				return DataPath + "StaadWallThickness.map";
			}
		}
		#endregion

		#region slab

		public string DefaultSlabThickDBFile
		{
			get
			{
				return DataPath + "NorbeviaSlabThickness.mdb";
			}
		}


		public string DefaultRevitSlabThicknessMapFile
		{
			get
			{
				return DataPath + "RevitSlabThickness.map";
			}
		}

		public string DefaultIsmSlabThicknessMapFile
		{
			get
			{
				return DataPath + "IsmSlabThickness.map";
			}
		}

		public string DefaultS2kSlabThicknessMapFile
		{
			get
			{
				return DataPath + "S2kSlabThickness.map";
			}
		}
        public string DefaultE2kSlabThicknessMapFile
        {
            get
            {
                return DataPath + "E2kSlabThickness.map";
            }
        }

		public string DefaultPdmsSlabThicknessMapFile
		{
			get
			{
				return DataPath + "PdmsSlabThickness.map";
			}
		}



		public string DefaultStaadSlabThicknessMapFile
		{
			get
			{
				return DataPath + "StaadSlabThickness.map";
			}
		}
		#endregion

		#region Material
		public string DefaultMaterialDBFile
		{
			get
			{
				return DataPath + "NorbeviaMaterial.mdb";
			}
		}


		public string DefaultRevitMaterialMapFile
		{
			get
			{
				return DataPath + "RevitMaterial.map";
			}
		}

		public string DefaultIsmMaterialMapFile
		{
			get
			{
				return DataPath + "IsmMaterial.map";
			}
		}

		public string DefaultS2kMaterialMapFile
		{
			get
			{
				return DataPath + "S2kMaterial.map";
			}
		}
        public string DefaultE2kMaterialMapFile
        {
            get
            {
                return DataPath + "E2kMaterial.map";
            }
        }

		public string DefaultPdmsMaterialMapFile
		{
			get
			{
				return DataPath + "PdmsMaterial.map";
			}
		}



		public string DefaultStaadMaterialMapFile
		{
			get
			{
				return DataPath + "StaadMaterial.map";
			}
		}

		#endregion

		#endregion

        /// <summary>
        /// Config files under DataPath; reading any of these creates the Data folder but not the
        /// file.
        /// </summary>
        public string ConfigFile
        {
            get
            {
                return DataPath + "configFile.config";
            }
        }


        public string NameFormatConfig
        {
            get
            {
                return DataPath + "NameFormatConfig.config";
            }
        }


        public string StruDesignConfig
        {
            get
            {
                return DataPath + "StruDesignConfig.config";
            }
        }
        public string SupportDesignConfig
        {
            get
            {
                return DataPath + "SupportDesignConfig.config";
            }
        }


        public string VirtualEquipConfig
        {
            get
            {
                return DataPath + "VirtualEquipConfig.config";
            }
        }

        /// <summary>
        /// Beside the assembly, not under AppPath.
        /// </summary>
        public string PdmsShortCutFile
        {
            get
            {
                return DefaultAppPath + "ShortCutFile.txt";
            }
        }
        /// <summary>
        /// Copies every file of sPath into dPath, overwriting existing copies, then recurses into
        /// each subfolder depth-first. Returns true only when the whole tree copied; the first
        /// exception or failed subfolder stops the walk and returns false, leaving what was already
        /// copied in place. A missing sPath also gives false, after dPath may already have been
        /// created.
        /// </summary>
        public static bool CopyFolder(string sPath, string dPath)   
        {
            bool isSuccess = false;
            try
            {
                if (!Directory.Exists(dPath)) 	       
                {
                    Directory.CreateDirectory(dPath);
                }
                DirectoryInfo dir = new DirectoryInfo(sPath);
                FileInfo[] files = dir.GetFiles();
                foreach (FileInfo file in files) 	      
                {
                    file.CopyTo(dPath + @"\" + file.Name, true);
                }
                DirectoryInfo cDir = new DirectoryInfo(dPath);
                {
                    DirectoryInfo[] directories = dir.GetDirectories();
                    foreach (DirectoryInfo subDir in directories) 		      
                    {
                        if (!AppPathService.CopyFolder(subDir.FullName, dPath + "//" + subDir.Name)) return false;
                    }
                    isSuccess = true;
                }
            }
            catch (Exception)
            {
                isSuccess = false;
            }
            return isSuccess;
        }
        /// <summary>
        /// Same folder as DataPath but composed directly, so reading it does not create the Data
        /// folder.
        /// </summary>
        public string PdmsOtherDesparamConfig
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "OtherDesparamConfig.config";
            }
        }

        #region PDMS-GLIF


        /// <summary>
        /// Empty means use the default, which the getter fills in from AppPath.
        /// </summary>
        private string pdmsGlifOutDirectory = "";
        /// <summary>
        /// Returns a set value as is. When unset, or set to empty or null, it computes the GlifData
        /// out folder from the current AppPath and caches it, so a later AppPath change is not seen
        /// until this is reset to empty. The result has no trailing separator, and the folder is
        /// not created.
        /// </summary>
        public string PdmsGlifOutDirectory
        {
            get
            {
                if (string.IsNullOrEmpty(pdmsGlifOutDirectory))
                {
                    this.pdmsGlifOutDirectory = AppPath + "GlifData" + Path.DirectorySeparatorChar + "out";
                }
                return pdmsGlifOutDirectory;
            }
            set
            {
                pdmsGlifOutDirectory = value;
            }
        }

        /// <summary>
        /// The GlifData paths below are composed only, never created, and the folder ones carry no
        /// trailing separator. PdmsGlifExePath, PdmsGlifInFile, PdmsGlifOutFile and
        /// PdmsGlifCheckFile are files inside this folder.
        /// </summary>
        public string PdmsGlifExeDirectory
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "EXE";
            }
        }

        public string PdmsGlifExePath
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "EXE" + Path.DirectorySeparatorChar + "glifw.exe";
            }
        }

        public string PdmsGlifOverParaInFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "In";
            }
        }

        public string PdmsGlifInFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "EXE" + Path.DirectorySeparatorChar + "INP.txt";
            }
        }

        public string PdmsGlifOutFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "EXE" + Path.DirectorySeparatorChar + "OUT.txt";
            }
        }
        public string PdmsGlifCheckFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "EXE" + Path.DirectorySeparatorChar + "Check.txt";
            }
        }

        /// <summary>
        /// This and the next two sit in AppPath's Data folder but, unlike DataPath, do not create
        /// it.
        /// </summary>
        public string PdmsGlifMaskHeatFile
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "MaskHeatMatl.mdb";
            }
        }
        public string PdmsPipeTypeFile
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "PipeType.mdb";
            }
        }
        public string PdmsMatlToGlifFile
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "PdmsMatlToGlif.mdb";
            }
        }

        /// <summary>
        /// Inside the GlifData In folder that PdmsGlifOverParaInFile returns.
        /// </summary>
        public string PdmsVtwayDataFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "In" + Path.DirectorySeparatorChar + "PdmsVtwayData.mdb";
            }
        }

        public string PdmsBranchLinkFile
        {
            get
            {
                return AppPath + "GlifData" + Path.DirectorySeparatorChar + "In" + Path.DirectorySeparatorChar + "BranchLink.xml";
            }
        }

        #endregion PDMS-Caesar

        /// <summary>
        /// Same folder as CaesarDataPath and created on read, but returned without a trailing
        /// separator; PdmsCaesarResult adds its own separator before "result".
        /// </summary>
        public string PmdsCaesarFile
        {
            get
            {
                string vPath = AppPath + "CaesarData";
                if (!Directory.Exists(vPath)) Directory.CreateDirectory(vPath);
                return vPath;
            }
        }
        public string PdmsCaesarResult
        {
            get
            {
                return AppPath + "CaesarData" + Path.DirectorySeparatorChar + "result";
            }
        }

        #region Staad
        /// <summary>
        /// Staad database files in AppPath's Data folder, separate from the Default*Staad map
        /// files; reading them does not create the folder.
        /// </summary>
        public string StaadSectionPath
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "StaadSectMap.mdb";
            }
        }
        public string StaadMaterialPath
        {
            get
            {
                return AppPath + "Data" + Path.DirectorySeparatorChar + "StaadMatlMap.mdb";
            }
        }

        #endregion
    }
    #endregion  
}
