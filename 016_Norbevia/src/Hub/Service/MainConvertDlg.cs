/*
 * Runs a two-way conversion between a Jalnodex model file and an application model file, with a
 * dialog where the user checks material, section and story mappings; only the "s2k" application
 * has an import and export path here. After construction the host sets JalnodexFilePath,
 * AppFilePth and m_Hwnd. When the form is first shown, InitialFromReadData imports the source file
 * and fills the mapping controls, and the OK button applies the mappings and writes the target
 * file. Mapping databases live in the shared MapMaterialService, MapSectionService and
 * MapThicknessService singletons, which are loaded in the constructor and saved after each OK
 * click. Progress text flows through a BackgroundWorker's progress event into the output box, and
 * on close a message carrying the dialog result is sent to m_Hwnd.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.ComponentModel;

using DataBaseXml;
using norbevia.convert;
using norbevia.convert.jalnodex;
using norbevia.util;
using Norbevia.Convert.Hub;

namespace Norbevia.Hub.Service
{
    /// <summary>
    /// IsCvtToJalnodex decides which import, apply and export methods run. ChangeConvertState sets
    /// it and creates fresh mapping controls for the chosen direction.
    /// </summary>
    public class MainConvertDlg : Form
    {
        /// <summary>
        /// bIsToJalnodex defaults to true, which means the application file is read and a Jalnodex
        /// file is written.
        /// </summary>
        public MainConvertDlg(string sAppName, bool bIsToJalnodex = true)
        {
            InitializeComponent();

            this.progressBar.Style = ProgressBarStyle.Continuous;
            // The worker must exist before ChangeConvertState runs, because ChangeConvertState
            // posts an empty progress report through ReportPercentInt, which uses this field.
            m_backgroundWorker = new System.ComponentModel.BackgroundWorker();
            m_backgroundWorker.WorkerReportsProgress = true;
            m_backgroundWorker.DoWork += _backgroundWorker_DoWork;
            m_backgroundWorker.RunWorkerCompleted += _backgroundWorker_RunWorkerCompleted;
            m_backgroundWorker.ProgressChanged += _backgroundWorker_ProgressChanged;

            // Set before ChangeConvertState and LoadDB, because the first builds the window title
            // from it and the second chooses the mapping files by it.
            this.sAppName = sAppName;

            ChangeConvertState(bIsToJalnodex);
            // An empty shape code maps to no bitmap, so the preview starts blank.
            ChangeSectImage("");
            // Runs before any import, because InitialSAP2000ToJalnodexData reads the material and
            // section lists that LoadDB fills.
            LoadDB();

            // The paths and the notification handle start empty. The host must assign them between
            // construction and showing the form, because the Shown handler starts the import at
            // once.
            JalnodexFilePath = "";
            AppFilePth = "";
            m_Hwnd = IntPtr.Zero;
        }

        /// <summary>
        /// Set by ChangeConvertState and read by InitialFromReadData, buttonOK_Click, the worker's
        /// DoWork handler and ChangeSectSize to pick the direction.
        /// </summary>
        public bool IsCvtToJalnodex { get; set; }

        public string AppName { get { return sAppName; } }
        private string sAppName;
        private IWizard MaterialWizard;
        private IWizard SectionWizard;
        /// <summary>
        /// Hosts the section-size control. It is replaced on each ChangeConvertState call and
        /// refreshed by ChangeSectSize.
        /// </summary>
        public IWizard SectionSizeWizard;
        private IWizard StoryWizard;
        /// <summary>
        /// In the to-Jalnodex direction ChangeConvertState creates it. In the other direction
        /// InitialSAP2000FromJalnodexData replaces it with the imported model, which
        /// ApplySAP2000FromJalnodex then converts.
        /// </summary>
        public JalnodexConvertService jalnodexModel;
        /// <summary>
        /// Filled by GetJalnodexStorys during initialisation. In the from-Jalnodex direction it
        /// keeps the values as read, and only the copy handed to the story control is converted.
        /// </summary>
        private Dictionary<string, double> storyEvelMap;//<楼层名,标高值>
        /// <summary>
        /// Story names in the order the importer returns them, passed to the story control together
        /// with the elevations.
        /// </summary>
        private List<string> storyList;
        /// <summary>
        /// Set only by InitialSAP2000ToJalnodexData and read by ApplySAP2000ToJalnodex, so the
        /// to-Jalnodex apply relies on that import having run first.
        /// </summary>
        private Norbevia.Convert.SAP2000.SAP2000ConvertService mSAP2000Converter;
        /// <summary>
        /// Serves as the channel for progress text and, through Start, as a second way to run the
        /// apply step.
        /// </summary>
        private BackgroundWorker m_backgroundWorker;//进度条线程
        /// <summary>
        /// Import source in the from-Jalnodex direction and export target in the to-Jalnodex
        /// direction.
        /// </summary>
        public string JalnodexFilePath;//过渡使用
        /// <summary>
        /// Mirror of JalnodexFilePath: import source when converting to Jalnodex, export target
        /// when converting from it.
        /// </summary>
        public string AppFilePth;//过渡使用
        /// <summary>
        /// Window handle that receives the close notification from MainConvertDlg_FormClosed. It
        /// stays IntPtr.Zero unless the host assigns it.
        /// </summary>
        public IntPtr m_Hwnd;

        /// <summary>
        /// Imports the Jalnodex file and fills the mapping controls. For an application name other
        /// than "s2k" nothing is imported, yet the method still enables OK and returns true.
        /// </summary>
        public bool InitialUnAPIFromJalnodexData()
        {
            this.Cursor = Cursors.WaitCursor;

            if (sAppName == "s2k")
            {
                // A false result propagates to MainConvertDlg_Shown, which closes the dialog with
                // DialogResult.Abort.
                if (!InitialSAP2000FromJalnodexData())
                {
                    return false;
                }
            }

            // OK becomes clickable only here, after initialisation; ChangeConvertState disables
            // it.
            this.buttonOK.Enabled = true;

            this.Cursor = Cursors.Default;
            return true;
        }

        /// <summary>
        /// Counterpart of InitialUnAPIFromJalnodexData that reads the application file instead. The
        /// same pass-through rule holds for application names other than "s2k".
        /// </summary>
        public bool InitialUnAPIToJalnodexData()
        {
            // Custom sections can be defined only in the to-Jalnodex direction, and only after
            // initialisation has started.
            buttonUserDefSect.Enabled = true;

            this.Cursor = Cursors.WaitCursor;

            if (sAppName == "s2k")
            {
                if (!InitialSAP2000ToJalnodexData())
                {
                    return false;
                }
            }

            this.buttonOK.Enabled = true;

            this.Cursor = Cursors.Default;
            return true;
        }

        /// <summary>
        /// 根据UI中的映射信息进行数据转换,数据来源自mgtModel
        /// </summary>
        /// <returns></returns>
        private bool UnAPIFromJalnodexApply()
        {
            // Each mapping control's Apply runs in order, and the first failure stops the chain. A
            // bad material mapping therefore keeps sections and stories from being applied, and a
            // failed story mapping returns false without writing any message.
            if (!MaterialWizard.Apply())
            {
                ReportPercentInt(0, "材料数据未完全映射正确，无法转换...\n");
                return false;
            }

            if (!SectionWizard.Apply())
            {
                ReportPercentInt(0, "截面数据未完全映射正确，无法转换...\n");
                return false;
            }

            if (!StoryWizard.Apply())
            {
                return false;
            }

            // Only "s2k" has an export path. Every other application name ends with false after
            // the three Apply calls succeed.
            if (sAppName == "s2k")
            {
                return ApplySAP2000FromJalnodex();
            }
            return false;
        }

        /// <summary>
        /// 根据UI中的映射信息进行数据转换，数据来源自读入的各种格式的模型文件
        /// </summary>
        /// <returns></returns>
        private bool UnAPIToJalnodexApply()
        {
            // Same order as the Jalnodex-to-app direction: materials, then sections, then stories, each
            // required before the export.
            if (!MaterialWizard.Apply())
            {
                ReportPercentInt(0, "材料数据未完全映射正确，无法转换...\n");
                return false;
            }

            if (!SectionWizard.Apply())
            {
                ReportPercentInt(0, "截面数据未完全映射正确，无法转换...\n");
                return false;
            }

            if (!StoryWizard.Apply())
            {
                return false;
            }

            if (sAppName == "s2k")
            {
                return ApplySAP2000ToJalnodex();
            }
            return false;
        }
        /// <summary>
        /// 以MIDASData来源自mgt文件，初始化控件中映射信息
        /// </summary>
        /// <returns></returns>
        private bool InitialSAP2000FromJalnodexData()
        {
            // One StringBuilder is reused for every stage. It is cleared with Remove(0, Length)
            // and refilled before each ReportPercentInt call, all at 0 percent, so the bar does
            // not move during initialisation.
            StringBuilder sb = new StringBuilder();
            sb.Append("Mgt文件读取中......\n");
            jalnodexModel = new JalnodexConvertService();
            // JalnodexFilePath must be set by the host before the dialog is shown, since the
            // constructor clears it to "".
            if (!System.IO.File.Exists(JalnodexFilePath) || !jalnodexModel.ImportModel(JalnodexFilePath))
            {
                // A missing file short-circuits before ImportModel is called. Either failure leads
                // to the Abort close in MainConvertDlg_Shown.
                return false;
            }
            // Reports the node and element counts of the imported model.
            sb.AppendFormat("导入节点数：{0}\n", jalnodexModel.GetNodePool().Count);
            sb.AppendFormat("导入单元数：{0}\n", jalnodexModel.GetElementPool().Count);
            ReportPercentInt(0, sb);

            sb.Remove(0, sb.Length);
            sb.Append("s2k数据模型创建中......\n");
            ReportPercentInt(0, sb);
            Cursor=Cursors.WaitCursor;

            sb.Remove(0, sb.Length);
            sb.Append("数据模型创建完成,正在进行材料、截面、楼层映射......\n");
            ReportPercentInt(0, sb);
            
            // Here the Jalnodex-side material names come from the imported model and the reverse
            // map starts empty. The false flag and the order of the column titles are the reverse
            // of the to-Jalnodex call.
            Dictionary<string, string> Norbevia2Sap2000MaterialMaps = jalnodexModel.GetJalnodexMaterialMaps();
            Dictionary<string, string> Sap2000NorbeviaMaterialMaps = new Dictionary<string, string>();
            ((CheckMaterialCtrl)MaterialWizard).InitialData(false, "MIDAS材料", "映射材料", Norbevia2Sap2000MaterialMaps, Sap2000NorbeviaMaterialMaps);
            sb.Remove(0, sb.Length);
            sb.Append("映射材料完成\n");
            ReportPercentInt(0, sb);

            Dictionary<string, string> Norbevia2Sap2000SectionMaps = jalnodexModel.GetJalnodexSectionMaps();
            Dictionary<string, string> Sap2000NorbeviaSectionMaps = new Dictionary<string, string>();
            Dictionary<string, string> Norbevia2Sap2000SectionTypeMaps = new Dictionary<string, string>();
            Dictionary<string, string> Sap2000NorbeviaSectionTypeMaps = new Dictionary<string, string>();
            // The keys are copied with ToArray so the same dictionary can be written inside the
            // loop. Every section name maps to itself: a key "A" gets the value "A" in both the
            // name map and the type map.
            foreach (var item in Norbevia2Sap2000SectionMaps.Keys.ToArray())
            {
                Norbevia2Sap2000SectionMaps[item] = item;
                // Add cannot meet a duplicate here, because the keys come from a dictionary.
                Norbevia2Sap2000SectionTypeMaps.Add(item, item);
            }
            Dictionary<string, string> Sap2000NorbeviaSectionNameMaps = new Dictionary<string, string>();
            Dictionary<string, string> Sap2000NorbeviaSectionTypeNameMaps = new Dictionary<string, string>();
            ((CheckSectionCtrl)SectionWizard).InitialData(false, "MIDAS截面", "映射截面", Norbevia2Sap2000SectionMaps, Sap2000NorbeviaSectionMaps, Sap2000NorbeviaSectionTypeMaps, Norbevia2Sap2000SectionTypeMaps, Sap2000NorbeviaSectionNameMaps, Sap2000NorbeviaSectionTypeNameMaps);
            sb.Remove(0, sb.Length);
            sb.Append("映射截面完成\n");
            ReportPercentInt(0, sb);

            storyEvelMap = new Dictionary<string, double>();
            // GetJalnodexStorys takes an out parameter, so the dictionary created on the line
            // above is replaced by the one the service returns.
            storyList = jalnodexModel.GetJalnodexStorys(out storyEvelMap);

            Dictionary<string, double> storyMap = new Dictionary<string, double>();
            var listStoryName = new List<string>();
            // Iterates over a copy of the names. storyMap receives the converted elevation for
            // each name, while storyEvelMap is left as returned.
            listStoryName.AddRange(storyEvelMap.Keys);
            foreach (var storyname in listStoryName)
            {
                // Elevations given to the story control in this direction go through
                // ConvertDesLengthUnitToM. The to-Jalnodex direction passes storyEvelMap unchanged.
                storyMap.Add(storyname, jalnodexModel.ConvertDesLengthUnitToM(storyEvelMap[storyname]));
            }
            ((CheckStoryCtrl)StoryWizard).InitialData(storyList, storyMap);

            sb.Remove(0, sb.Length);
            sb.Append("映射楼层完成\n导入文件成功，可进行模型转换\n");
            ReportPercentInt(0, sb);
            return true;
        } 
        /// <summary>
        /// 以MIDASData来源自S2K，初始化控件中映射信息
        /// </summary>
        /// <returns></returns>
        private bool InitialSAP2000ToJalnodexData()
        {
            //初始化材料、截面和楼层Mapping Grid
            StringBuilder sb = new StringBuilder();
            sb.Append("s2k文件读取中......\n");
            ReportPercentInt(0, sb);
            // Kept in a field because ApplySAP2000ToJalnodex later converts from this same
            // imported instance.
            mSAP2000Converter = new Norbevia.Convert.SAP2000.SAP2000ConvertService();
            string strErrInfo = "";
            // strErrInfo receives the importer's error text, which is not shown here. A failure
            // returns false and leads to the Abort close.
            if (!mSAP2000Converter.ImportModel(AppFilePth, ref strErrInfo))
            {
                return false;
            }
            
            sb.Remove(0, sb.Length);
            sb.Append("正在进行材料、截面、楼层映射......\n");
            ReportPercentInt(0, sb);

            Dictionary<string, string> Sap2000NorbeviaMaterialMaps = mSAP2000Converter.GetSAP2000MaterialMaps();
            // The Norbevia-side list comes from the material database that LoadDB loaded for this
            // application name, not from the file being converted.
            Dictionary<string, string> Norbevia2Sap2000MaterialMaps = MapMaterialService.INST.GetNorbeviaMaps();
            ((CheckMaterialCtrl)MaterialWizard).InitialData(true, "映射材料", "MIDAS材料", Sap2000NorbeviaMaterialMaps, Norbevia2Sap2000MaterialMaps);
            sb.Remove(0, sb.Length);
            sb.Append("映射材料完成\n");
            ReportPercentInt(0, sb);
            

            Dictionary<string, string> Sap2000NorbeviaSectionMaps = mSAP2000Converter.GetSAP2000SectionMaps();
            Dictionary<string, string> Norbevia2Sap2000SectionMaps = new Dictionary<string, string>();
            Dictionary<string, string> Sap2000NorbeviaSectionTypeMaps = new Dictionary<string, string>();
            // The section type list likewise comes from the section database, and the remaining
            // maps are passed in empty.
            Dictionary<string, string> Norbevia2Sap2000SectionTypeMaps = MapSectionService.INST.GetNorbeviaMaps();
            Dictionary<string, string> Sap2000NorbeviaSectionNameMaps = new Dictionary<string, string>();
            Dictionary<string, string> Sap2000NorbeviaSectionTypeNameMaps = new Dictionary<string, string>();
            ((CheckSectionCtrl)SectionWizard).InitialData(true, "映射截面", "MIDAS截面", Sap2000NorbeviaSectionMaps, Norbevia2Sap2000SectionMaps, Sap2000NorbeviaSectionTypeMaps, Norbevia2Sap2000SectionTypeMaps, Sap2000NorbeviaSectionNameMaps, Sap2000NorbeviaSectionTypeNameMaps);
            sb.Remove(0, sb.Length);
            sb.Append("映射截面完成\n");
            ReportPercentInt(0, sb);

            storyEvelMap = new Dictionary<string, double>();
            // Unlike the Jalnodex service's GetJalnodexStorys, this call takes the dictionary by
            // ref, so the instance created above is passed in.
            storyList = mSAP2000Converter.GetJalnodexStorys(ref storyEvelMap);
            ((CheckStoryCtrl)StoryWizard).InitialData(storyList, storyEvelMap);

            sb.Remove(0, sb.Length);
            sb.Append("映射楼层完成\n导入文件成功，可进行模型转换\n");
            ReportPercentInt(0, sb);
            return true;
        }

        /// <summary>
        /// Converts the imported Jalnodex model into a new SAP2000 service and writes it to
        /// AppFilePth. The conversion runs before the first progress report, and the export runs
        /// between the 50 and 100 percent reports.
        /// </summary>
        private bool ApplySAP2000FromJalnodex()
        {
            Norbevia.Convert.SAP2000.SAP2000ConvertService SAP2000Convter = new Norbevia.Convert.SAP2000.SAP2000ConvertService();
            JalnodexToSAP2000.Instance.Convert2Sap2000(jalnodexModel, ref SAP2000Convter);

            // Two steps of 50 take the counter from 0 to 50 to 100, the three values this method
            // reports.
            int iAverageStep = 50;
            int iCurProgress = 0;
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("开始转换！\n");
            ReportPercentInt(iCurProgress, sb);
            iCurProgress += iAverageStep;

            sb.Remove(0, sb.Length);
            sb.AppendFormat("转换中......\n");
            ReportPercentInt(iCurProgress, sb);
            iCurProgress += iAverageStep;
            string strErrInfo = "";
            // Only a failed export is acted on: its error text is shown in a message box and false
            // is returned, so the 100 percent report is skipped.
            if (SAP2000Convter.ExportModel(AppFilePth, ref strErrInfo))
            {

            }
           else
            {
                MessageBox.Show("写入S2K文件出错在:\n" + strErrInfo, "S2K文件写入", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            sb.Remove(0, sb.Length);
            sb.AppendFormat("转换完成！\n");
            ReportPercentInt(iCurProgress, sb);
            return true;
        }
        /// <summary>
        /// 过渡Mgt使用
        /// </summary>
        /// <returns></returns>
        private bool ApplySAP2000ToJalnodex()
        {
            // Converts from the application model imported during initialisation into a new
            // Jalnodex service and writes it to JalnodexFilePath. The method returns true once
            // ExportModel returns.
            JalnodexConvertService convertService = null;
            // Convert2Jalnodex must assign convertService through the ref argument; otherwise
            // ExportModel below throws NullReferenceException.
            SAP2000ToJalnodex.Instance.Convert2Jalnodex(mSAP2000Converter, ref convertService);

            // Follows the same 0, 50, 100 progress sequence as ApplySAP2000FromJalnodex.
            int iAverageStep = 50;
            int iCurProgress = 0;
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("开始转换！\n");
            ReportPercentInt(iCurProgress, sb);
            iCurProgress += iAverageStep;

            sb.Remove(0, sb.Length);
            sb.AppendFormat("转换中......\n");
            ReportPercentInt(iCurProgress, sb);
            iCurProgress += iAverageStep;

            convertService.ExportModel(JalnodexFilePath);

            sb.Remove(0, sb.Length);
            sb.AppendFormat("转换完成！\n");
            ReportPercentInt(iCurProgress, sb);
            return true;
        }

        /// <summary>
        /// 初始化界面
        /// </summary>
        /// <param name="bIsConvertToJalnodex"></param>
        public void ChangeConvertState(bool bIsConvertToJalnodex)
        {
            //界面控件设置
            MaterialWizard = new CheckMaterialCtrl(0);
            // Each panel is cleared before its new control is added, so a repeat call replaces the
            // mapping controls instead of stacking them. Each call also creates new controls, so
            // mappings held by the previous ones are dropped.
            this.panelMaterial.Controls.Clear();
            this.panelMaterial.Controls.Add(MaterialWizard as Control);

            this.panelSection.Controls.Clear();
            // The section control receives this dialog as a constructor argument.
            SectionWizard = new CheckSectionCtrl(0, this);
            this.panelSection.Controls.Add(SectionWizard as Control);

            panelSectSize.Controls.Clear();
            panelStory.Controls.Clear();
            // OK stays disabled until InitialUnAPIFromJalnodexData or InitialUnAPIToJalnodexData
            // finishes successfully.
            this.buttonOK.Enabled = false;
            // Resets the bar and the percentage label through the normal progress path with an
            // empty message.
            this.ReportPercentInt(0, "");
            richTextBoxOutMsg.Text = "";//清除输出信息

            IsCvtToJalnodex = bIsConvertToJalnodex;
            // In the to-Jalnodex direction the user-defined section controls are shown, and the
            // material and section controls get null maps with the true flag. The unit managers
            // are also given their source units here.
            if (bIsConvertToJalnodex)
            {
                this.Text = sAppName + "转Mgt";
                this.labelUserDefSect.Visible = true;
                this.buttonUserDefSect.Visible = true;
                // Stays disabled until InitialUnAPIToJalnodexData enables it after a model has been
                // read.
                this.buttonUserDefSect.Enabled = false;

                ((CheckMaterialCtrl)MaterialWizard).InitialData(true, "映射材料", "MIDAS材料", null, null);

                ((CheckSectionCtrl)SectionWizard).InitialData(true, "映射截面", "MIDAS截面", null, null, null, null,null,null);
                // A fresh Jalnodex service is created with the arguments "8.0.0", "KN" and "m" as
                // written.
                jalnodexModel = new JalnodexConvertService("8.0.0", "KN", "m");
                //Sap2000模型单位
                IUnitMgr.Instance().GeomUnitMgr.SrcUnit_Length = "ft";
                // The load manager also gets length "ft" and force "N", and the geometry manager
                // gets force "N", so both managers hold the same source units before ReSetSrc2Des
                // is called on each.
                IUnitMgr.Instance().LoadUnitMgr.SrcUnit_Length = "ft";
                IUnitMgr.Instance().LoadUnitMgr.SrcUnit_Force = "N";
                IUnitMgr.Instance().GeomUnitMgr.SrcUnit_Force = "N";
                IUnitMgr.Instance().GeomUnitMgr.ReSetSrc2Des();//midas内部单位
                IUnitMgr.Instance().LoadUnitMgr.ReSetSrc2Des();
            }
            else
            {
                // In the from-Jalnodex direction the user-defined section label and button are
                // hidden, and the unit managers are not touched.
                this.Text = "Mgt转" + sAppName;
                this.labelUserDefSect.Visible = false;
                this.buttonUserDefSect.Visible = false;

                ((CheckMaterialCtrl)MaterialWizard).InitialData(false, "MIDAS材料", "映射材料", null, null);

                ((CheckSectionCtrl)SectionWizard).InitialData(false, "MIDAS截面", "映射截面", null, null, null, null, null, null);
            }


            // The section-size and story controls are created after the direction branch, in the
            // same way for both directions, and start with null data.
            SectionSizeWizard = new SectionSizeCtrl(this);
            this.panelSectSize.Controls.Add(SectionSizeWizard as Control);
            ((SectionSizeCtrl)SectionSizeWizard).InitialData(false, null);

            StoryWizard = new CheckStoryCtrl(0);
            panelStory.Controls.Add(StoryWizard as Control);
            ((CheckStoryCtrl)StoryWizard).InitialData(null, null);
        }

        /// <summary>
        /// Shows the preview bitmap for a shape code. An empty or unknown code clears the picture
        /// box.
        /// </summary>
        public void ChangeSectImage(string strShape)
        {
            this.pictureBoxSectShape.Image = GetBitMapByShape(strShape);
        }

        /// <summary>
        /// Maps a shape code to its bitmap resource by exact, case-sensitive match. "" and any code
        /// not listed return null.
        /// </summary>
        public Bitmap GetBitMapByShape(string strShape)
        {
            switch (strShape)
            {
                case "":
                    return null;
                case "1CW1":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_1CW1;
                case "1CW2":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_1CW2;
                case "2C":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2C;
                case "2CW1":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2CW1;
                case "2CW2":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2CW2;
                case "2H":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2H;
                case "2L":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2L;
                case "2T1":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2T1;
                case "2T2":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_2T2;
                case "4L":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_4L;
                case "B":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_B;
                case "C":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_C;
                case "CBC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_CBC;
                case "CBO":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_CBO;
                case "CHB":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_CHB;
                case "CPC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_CPC;
                case "CPO":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_CPO;
                case "EBC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_EBC;
                case "EPC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_EPC;
                case "H":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_H;
                case "H2T":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_H2T;
                case "HC1":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_HC1;
                case "HC2":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_HC2;
                case "HP":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_HP;
                case "HT":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_HT;
                case "L":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_L;
                case "P":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_P;
                case "RBC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RBC;
                case "RBO":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RBO;
                case "RH2T":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RH2T;
                case "RHB":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RHB;
                case "RHT":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RHT;
                case "RPC":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RPC;
                case "RPO":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_RPO;
                case "SB":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_SB;
                case "SR":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_SR;
                case "SBSF":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_SBSF;
                case "SPSF":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_SPSF;
                case "T":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_T;
                case "UDT":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_UDT;
                case "WOH":
                    return global::Norbevia.Hub.Service.Properties.Resources.NORBEVIA_WOH;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Refreshes the size panel with the given section and passes along the current direction
        /// flag.
        /// </summary>
        public void ChangeSectSize(Norbevia.DataBase.Jalnodex.Section jalnodexSectData)
        {
            ((SectionSizeCtrl)SectionSizeWizard).InitialData(IsCvtToJalnodex, jalnodexSectData);
        }

        /// <summary>
        /// Adds a user-defined section to the shared section database and adds it to the section
        /// control's name list for its shape. Empty names and names already in the database are
        /// rejected with false, and nothing changes. SaveDB, which runs after each OK click, saves
        /// the database.
        /// </summary>
        public bool AddUserSectionToDB(Norbevia.DataBase.Jalnodex.Section newSectD)
        {
            if (MapSectionService.INST.ExitDataDB(newSectD.strFullName)|| newSectD.strFullName == "")
            {
                return false;
            }
            MapSectionService.INST.AddDataDB(newSectD);
            ((CheckSectionCtrl)SectionWizard).ReSetNameComboBoxList(newSectD.strShape, newSectD.strFullName);
            return true;
        }

        /// <summary>
        /// Runs the apply for the current direction directly in this click handler rather than
        /// through Start.
        /// </summary>
        private void buttonOK_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            richTextBoxOutMsg.Clear();

            bool bConvertResult = false;

            if (IsCvtToJalnodex)
            {
                if (UnAPIToJalnodexApply())
                {
                    bConvertResult = true;
                }
            }
            else
            {
                if (UnAPIFromJalnodexApply())
                {
                    bConvertResult = true;
                }
            }

            // The mapping databases are saved whether or not the conversion succeeded.
            SaveDB();

            if (bConvertResult)
            {
                // A successful conversion only disables OK. The dialog result is then set to OK in
                // both cases.
                buttonOK.Enabled = false;
            }

            Cursor = Cursors.Default;
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Points the three mapping services at the files for this application name, then loads
        /// each service's database and name map. For a name not listed here, the file names already
        /// held by the singletons are kept and used for the load.
        /// </summary>
        private void LoadDB()
        {
            //定制自己平台对应的.xml文件
            if (sAppName == "Revit")
            {
                MapMaterialService.INST.MapFileName = AppPathService.INST.DefaultRevitMaterialMapFile;
                MapSectionService.INST.MapFileName = AppPathService.INST.DefaultRevitSectionMapFile;
                MapThicknessService.INST.SlabMapFileName = AppPathService.INST.DefaultRevitSlabThicknessMapFile;
                MapThicknessService.INST.WallMapFileName = AppPathService.INST.DefaultRevitWallThicknessMapFile;
            }
            else if (sAppName == "Ism")
            {
                MapMaterialService.INST.MapFileName = AppPathService.INST.DefaultIsmMaterialMapFile;
                MapSectionService.INST.MapFileName = AppPathService.INST.DefaultIsmSectionMapFile;
                MapThicknessService.INST.SlabMapFileName = AppPathService.INST.DefaultIsmSlabThicknessMapFile;
                MapThicknessService.INST.WallMapFileName = AppPathService.INST.DefaultIsmWallThicknessMapFile;
            }
            else if (sAppName == "s2k")
            {
                MapMaterialService.INST.MapFileName = AppPathService.INST.DefaultS2kMaterialMapFile;
                MapSectionService.INST.MapFileName = AppPathService.INST.DefaultS2kSectionMapFile;
                MapThicknessService.INST.SlabMapFileName = AppPathService.INST.DefaultS2kSlabThicknessMapFile;
                MapThicknessService.INST.WallMapFileName = AppPathService.INST.DefaultS2kWallThicknessMapFile;
            }
            else if (sAppName == "e2k")
            {
                MapMaterialService.INST.MapFileName = AppPathService.INST.DefaultE2kMaterialMapFile;
                MapSectionService.INST.MapFileName = AppPathService.INST.DefaultE2kSectionMapFile;
                MapThicknessService.INST.SlabMapFileName = AppPathService.INST.DefaultE2kSlabThicknessMapFile;
                MapThicknessService.INST.WallMapFileName = AppPathService.INST.DefaultE2kWallThicknessMapFile;
            }

            // Loading happens for every application name, after the file names have been chosen.
            MapMaterialService.INST.LoadNorbeviaDataDB();
            MapMaterialService.INST.LoadNameMap();
            MapSectionService.INST.LoadNorbeviaDataDB();
            MapSectionService.INST.LoadNameMap();
            MapThicknessService.INST.LoadNorbeviaDataDB();
            MapThicknessService.INST.LoadNameMap();
        }

        /// <summary>
        /// Writes back the databases and name maps of all three mapping services.
        /// </summary>
        private void SaveDB()
        {
            MapMaterialService.INST.SaveNorbeviaDataDB();
            MapMaterialService.INST.SaveNameMap();
            MapSectionService.INST.SaveNorbeviaDataDB();
            MapSectionService.INST.SaveNameMap();
            MapThicknessService.INST.SaveNorbeviaDataDB();
            MapThicknessService.INST.SaveNameMap();
        }

        /// <summary>
        /// Runs _backgroundWorker_DoWork on a worker thread. buttonOK_Click does not go through
        /// this method.
        /// </summary>
        public void Start()
        {
            m_backgroundWorker.RunWorkerAsync();
        }

        /// <summary>
        /// obj may be a string or a StringBuilder, and the progress handler calls ToString on it. i
        /// sets the bar value and is kept between 0 and 100 in this file.
        /// </summary>
        public void ReportPercentInt(int i, object obj)
        {
            m_backgroundWorker.ReportProgress(i, obj);
        }

        /// <summary>
        /// Chooses the apply method by direction. Its boolean result is not stored in e.Result.
        /// </summary>
        private void _backgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            if (IsCvtToJalnodex)
            {
                UnAPIToJalnodexApply();
                return;
            }
            UnAPIFromJalnodexApply();
        }

        private void _backgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // Each report pauses half a second before the UI updates, so n reports cost at least n
            // × 0.5 s. ApplySAP2000FromJalnodex, with three reports, adds at least 1.5 s.
            Thread.Sleep(500);
            this.progressBar.Value = e.ProgressPercentage;
            this.labelProgress.Text = e.ProgressPercentage.ToString() + "%";
            // Text is appended, not replaced, so messages build up until buttonOK_Click or
            // ChangeConvertState clears the box.
            richTextBoxOutMsg.AppendText(e.UserState.ToString());
            // Moving the caret to the end and scrolling to it keeps the newest message in view.
            richTextBoxOutMsg.Select(richTextBoxOutMsg.Text.Length, 0);
            richTextBoxOutMsg.ScrollToCaret();
            // Processes pending window messages so the appended text is painted while a long apply
            // is still running on this thread.
            Application.DoEvents();
        }

        /// <summary>
        /// Empty: a run started through Start ends without any message or state change.
        /// </summary>
        private void _backgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
        }

        /// <summary>
        /// The hosted controls are added without docking, so they are resized here to follow their
        /// panels. Font scaling inside InitializeComponent can raise this before the controls exist.
        /// </summary>
        private void MainConvertDlg_SizeChanged(object sender, EventArgs e)
        {
            if (MaterialWizard == null) return;
            ((Control)MaterialWizard).Size = this.panelMaterial.Size;
            ((Control)SectionSizeWizard).Size = this.panelSectSize.Size;
            ((Control)SectionWizard).Size = this.panelSection.Size;
            ((Control)StoryWizard).Size = this.panelStory.Size;
        }

        /// <summary>
        /// Show, unlike ShowDialog, opens the user-defined section window without blocking this
        /// one. The new window receives this dialog as its argument.
        /// </summary>
        private void buttonUserDefSect_Click(object sender, EventArgs e)
        {
            UserDefSection dlg = new UserDefSection(this);
            dlg.Show();
        }

        /// <summary>
        /// Entry point for the import stage, called from MainConvertDlg_Shown. It dispatches on the
        /// direction flag.
        /// </summary>
        public bool InitialFromReadData()
        {
            if (IsCvtToJalnodex)
            {
                return InitialUnAPIToJalnodexData();
            }
            return InitialUnAPIFromJalnodexData();
        }

        /// <summary>
        /// Notifies the host window through MessageMgr.SendMessage with message 16688 and a wparam
        /// derived from the result. OK sends 3, Abort sends 1, and any other result sends 2.
        /// </summary>
        private void MainConvertDlg_FormClosed(object sender, FormClosedEventArgs e)
        {
            IntPtr wparam = new IntPtr(2);
            if (DialogResult == DialogResult.OK)
            {
                wparam = (IntPtr)3;
            }
            else if (DialogResult == DialogResult.Abort)
            {
                wparam = (IntPtr)1;
            }

            MessageMgr.SendMessage(m_Hwnd, 16688, wparam, IntPtr.Zero);
        }

        private void MainConvertDlg_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The import runs here, after the form is visible, so its progress messages show in the
        /// output box. A failed import closes the dialog with Abort, which FormClosed reports as 1.
        /// </summary>
        private void MainConvertDlg_Shown(object sender, EventArgs e)
        {
            if (!InitialFromReadData())
            {
                DialogResult = DialogResult.Abort;
                Close();
            }
        }

        /// <summary>
        /// Designer container; Dispose disposes it only when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Panel panelStory;
        private System.Windows.Forms.Button buttonUserDefSect;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label labelProgress;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.PictureBox pictureBoxSectShape;
        private System.Windows.Forms.Label labelUserDefSect;
        private System.Windows.Forms.Panel panelSectSize;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panelSection;
        private System.Windows.Forms.Label label1;
        public System.Windows.Forms.RichTextBox richTextBoxOutMsg;
        private System.Windows.Forms.Panel panelMaterial;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBoxMaterial;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout that also wires the FormClosed, Load, Shown and SizeChanged handlers.
        /// The four panels are left empty here and receive their mapping controls in
        /// ChangeConvertState. All panels except panelStory stretch vertically with the form, and
        /// MainConvertDlg_SizeChanged sizes the hosted controls to match.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.panelStory = new System.Windows.Forms.Panel();
            this.buttonUserDefSect = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.labelProgress = new System.Windows.Forms.Label();
            this.buttonOK = new System.Windows.Forms.Button();
            this.pictureBoxSectShape = new System.Windows.Forms.PictureBox();
            this.labelUserDefSect = new System.Windows.Forms.Label();
            this.panelSectSize = new System.Windows.Forms.Panel();
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panelSection = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.richTextBoxOutMsg = new System.Windows.Forms.RichTextBox();
            this.panelMaterial = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.groupBoxMaterial = new System.Windows.Forms.GroupBox();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSectShape)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBoxMaterial.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox3
            // 
            this.groupBox3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.groupBox3.Controls.Add(this.panelStory);
            this.groupBox3.Location = new System.Drawing.Point(13, 266);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(306, 170);
            this.groupBox3.TabIndex = 30;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "楼层映射";
            // 
            // panelStory
            // 
            this.panelStory.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.panelStory.Location = new System.Drawing.Point(6, 20);
            this.panelStory.Name = "panelStory";
            this.panelStory.Size = new System.Drawing.Size(294, 144);
            this.panelStory.TabIndex = 5;
            // 
            // buttonUserDefSect
            // 
            this.buttonUserDefSect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonUserDefSect.Location = new System.Drawing.Point(752, 266);
            this.buttonUserDefSect.Name = "buttonUserDefSect";
            this.buttonUserDefSect.Size = new System.Drawing.Size(35, 21);
            this.buttonUserDefSect.TabIndex = 26;
            this.buttonUserDefSect.Text = "...";
            this.buttonUserDefSect.UseVisualStyleBackColor = true;
            this.buttonUserDefSect.Click += new System.EventHandler(this.buttonUserDefSect_Click);
            // 
            // label3
            // 
            this.label3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(803, 271);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(53, 12);
            this.label3.TabIndex = 31;
            this.label3.Text = "示意图：";
            // 
            // labelProgress
            // 
            this.labelProgress.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.labelProgress.AutoSize = true;
            this.labelProgress.Location = new System.Drawing.Point(775, 460);
            this.labelProgress.Name = "labelProgress";
            this.labelProgress.Size = new System.Drawing.Size(17, 12);
            this.labelProgress.TabIndex = 29;
            this.labelProgress.Text = "0%";
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.Location = new System.Drawing.Point(805, 451);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(168, 30);
            this.buttonOK.TabIndex = 27;
            this.buttonOK.Text = "转换";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // pictureBoxSectShape
            // 
            this.pictureBoxSectShape.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxSectShape.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBoxSectShape.Location = new System.Drawing.Point(805, 290);
            this.pictureBoxSectShape.Name = "pictureBoxSectShape";
            this.pictureBoxSectShape.Size = new System.Drawing.Size(162, 140);
            this.pictureBoxSectShape.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBoxSectShape.TabIndex = 25;
            this.pictureBoxSectShape.TabStop = false;
            // 
            // labelUserDefSect
            // 
            this.labelUserDefSect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.labelUserDefSect.AutoSize = true;
            this.labelUserDefSect.Location = new System.Drawing.Point(680, 271);
            this.labelUserDefSect.Name = "labelUserDefSect";
            this.labelUserDefSect.Size = new System.Drawing.Size(71, 12);
            this.labelUserDefSect.TabIndex = 19;
            this.labelUserDefSect.Text = "自定义截面:";
            // 
            // panelSectSize
            // 
            this.panelSectSize.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelSectSize.Location = new System.Drawing.Point(6, 20);
            this.panelSectSize.Name = "panelSectSize";
            this.panelSectSize.Size = new System.Drawing.Size(162, 234);
            this.panelSectSize.TabIndex = 5;
            // 
            // progressBar
            // 
            this.progressBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.progressBar.Location = new System.Drawing.Point(11, 454);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(760, 23);
            this.progressBar.TabIndex = 23;
            // 
            // label2
            // 
            this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(11, 439);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(65, 12);
            this.label2.TabIndex = 22;
            this.label2.Text = "转换进度：";
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.panelSection);
            this.groupBox1.Location = new System.Drawing.Point(327, 1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(466, 260);
            this.groupBox1.TabIndex = 21;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "截面映射";
            // 
            // panelSection
            // 
            this.panelSection.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelSection.Location = new System.Drawing.Point(6, 20);
            this.panelSection.Name = "panelSection";
            this.panelSection.Size = new System.Drawing.Size(454, 234);
            this.panelSection.TabIndex = 5;
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(331, 271);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(65, 12);
            this.label1.TabIndex = 20;
            this.label1.Text = "输出信息：";
            // 
            // richTextBoxOutMsg
            // 
            this.richTextBoxOutMsg.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.richTextBoxOutMsg.EnableAutoDragDrop = true;
            this.richTextBoxOutMsg.Location = new System.Drawing.Point(327, 290);
            this.richTextBoxOutMsg.Name = "richTextBoxOutMsg";
            this.richTextBoxOutMsg.Size = new System.Drawing.Size(466, 140);
            this.richTextBoxOutMsg.TabIndex = 18;
            this.richTextBoxOutMsg.Text = "";
            // 
            // panelMaterial
            // 
            this.panelMaterial.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.panelMaterial.Location = new System.Drawing.Point(6, 20);
            this.panelMaterial.Name = "panelMaterial";
            this.panelMaterial.Size = new System.Drawing.Size(296, 234);
            this.panelMaterial.TabIndex = 5;
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox2.Controls.Add(this.panelSectSize);
            this.groupBox2.Location = new System.Drawing.Point(799, 1);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(174, 435);
            this.groupBox2.TabIndex = 24;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "MIDAS截面尺寸";
            // 
            // groupBoxMaterial
            // 
            this.groupBoxMaterial.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.groupBoxMaterial.Controls.Add(this.panelMaterial);
            this.groupBoxMaterial.Location = new System.Drawing.Point(13, 1);
            this.groupBoxMaterial.Name = "groupBoxMaterial";
            this.groupBoxMaterial.Size = new System.Drawing.Size(308, 260);
            this.groupBoxMaterial.TabIndex = 17;
            this.groupBoxMaterial.TabStop = false;
            this.groupBoxMaterial.Text = "材料映射";
            // 
            // MainConvertDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(984, 483);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.buttonUserDefSect);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.labelProgress);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.pictureBoxSectShape);
            this.Controls.Add(this.labelUserDefSect);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.richTextBoxOutMsg);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBoxMaterial);
            this.Name = "MainConvertDlg";
            this.Text = "MIDAS转换接口";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainConvertDlg_FormClosed);
            this.Load += new System.EventHandler(this.MainConvertDlg_Load);
            this.Shown += new System.EventHandler(this.MainConvertDlg_Shown);
            this.SizeChanged += new System.EventHandler(this.MainConvertDlg_SizeChanged);
            this.groupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSectShape)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBoxMaterial.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
