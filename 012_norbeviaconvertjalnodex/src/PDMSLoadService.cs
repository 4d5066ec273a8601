/*
 * Keeps load combination ratios in a comma-separated text file and builds the list of load cases
 * for an analysis run, through one lazily created shared instance. WriteLoadCombRatio writes one
 * line per load case type: the case name, then eight ratio values. ReadLoadCombRatio resets the
 * given ratio data and fills it back from such lines. The overloads without a file name use the
 * path from AppPathService. MakeLoadCase always adds a fixed set of cases, then adds wind and
 * seismic cases according to the flags in PDMS_CaseCtrl.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 处理荷载信息的类
    /// </summary>
    public partial class PDMSLoadService
    {
        //----------------------------------------------------------------------
        #region 变量区

        /// <summary>
        /// 方便查找WriteFlag时用
        /// </summary>
        private Dictionary<int, PDMS_LoadCombData> m_CombPool;

        /// <summary>
        /// 每种荷载工况对应的名字,需要读取在MidasVariableNameData.XLS中, "DL:B","DL:C"工况对应两个名称，默认拉取“B”
        /// </summary>
        private Dictionary<string, string> m_Type2CaseName;
        /// <summary>
        /// 荷载组合系数文件
        /// </summary>
        private PDMS_LoadRatioData m_LoadRatio;

        /// <summary>
        /// 临时多人协同modos-todb生成的数据文件名转换名字map
        /// 为了查表方便，进行了统一转换
        /// </summary>
        private Dictionary<string, int> m_mapExist;

        /// <summary>
        /// Backing field for INST; it stays null until INST is first read.
        /// </summary>
        private static PDMSLoadService _intance;

        public static PDMSLoadService INST
        {
            get
            {
                // The instance is created on first access, and every later read returns that same
                // object.
                if (_intance == null)
                {
                    _intance = new PDMSLoadService();
                }

                return _intance;
            }
        }

        #endregion

        //----------------------------------------------------------------------
        #region 属性区

        public PDMS_LoadRatioData LoadRatioData
        {
            // The read and write methods here take their ratio data as a parameter and do not use
            // this field.
            get { return m_LoadRatio; }
            set { m_LoadRatio = value; }
        }
        #endregion

        //-----------------------------------------------------------------------
        #region 内部函数

        /// <summary>
        /// 写入荷载组合系数文件
        /// </summary>
        /// <param name="LoadRatio">荷载组合系数数据</param>
        /// <param name="strFileName">文件名</param>
        /// <returns>写入是否成功</returns>
        public bool WriteLoadCombRatio(PDMS_LoadRatioData LoadRatio, string strFileName)
        {
            // Any exception thrown while writing, such as an I/O error, is caught and reported as
            // false.
            try
            {
                // A null argument returns false before the file is opened, so an existing file is
                // left as it was.
                if (LoadRatio == null)
                {
                    return false;
                }

                // This StreamWriter constructor creates the file or overwrites an existing one.
                StreamWriter sw = new StreamWriter(strFileName);

                // Each integer from 0 to 27 is cast to PDMS_LoadCaseType, so the file gets 28
                // lines in enum order.
                for (int i = 0; i < 28; ++i)
                {
                    PDMS_LoadCaseType emType = (PDMS_LoadCaseType)i;
                    PDMS_LoadRatio pRatio = LoadRatio.GetLoadCase(emType);
                    // Each line starts with the enum name from ToString, for example "PL_DL",
                    // followed by eight comma-separated ratios, giving nine fields per line.
                    string strRatio = emType.ToString();

                    for (int j = 0; j < 8; ++j)
                    {
                        strRatio += "," + pRatio.GetRatio((PDMS_RatioType)j).ToString();
                    }

                    sw.WriteLine(strRatio);
                }

                sw.Close();

                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 写入荷载组合系数文件
        /// </summary>
        /// <param name="LoadRatio">荷载组合系数数据</param>
        /// <returns>写入是否成功</returns>
        public bool WriteLoadCombRatio(PDMS_LoadRatioData LoadRatio)
        {
            // Writes to the application's configured ratio file path.
            return WriteLoadCombRatio(LoadRatio, norbevia.util.AppPathService.INST.LoadCombinRatioFile);
        }
        
        /// <summary>
        /// 读取荷载组合系数文件
        /// </summary>
        /// <param name="LoadRatio">荷载组合系数数据</param>
        /// <param name="strFileName">文件名</param>
        /// <returns>读取是否成功</returns>        
        public bool ReadLoadCombRatio(PDMS_LoadRatioData LoadRatio, string strFileName)
        {
            // Any exception during reading or parsing is caught and reported as false.
            try
            {
                // A missing file returns false before InitialRatio runs, so the passed data keeps
                // its current values.
                if (!File.Exists(strFileName))
                {
                    return false;
                }

                StreamReader sr = new StreamReader(strFileName);

                if (sr == null)
                {
                    return false;
                }

                // The data is reset before parsing. Any case or ratio position the file does not
                // supply keeps the value InitialRatio sets, not an earlier value.
                LoadRatio.InitialRatio();

                // Splitting on both CR and LF and dropping empty entries handles both CRLF and LF
                // line endings and skips blank lines.
                char[] splitMark = "\r\n".ToCharArray();
                string[] parameter = sr.ReadToEnd().Split(splitMark, StringSplitOptions.RemoveEmptyEntries);

                foreach (string strLine in parameter)
                {
                    string[] pString = ConvertTool.SplitAndTrim(strLine, ",");

                    // A line with only a name, or with nothing, has no ratios to set and is
                    // skipped.
                    if (pString == null || pString.Length < 2)
                    {
                        continue;
                    }

                    // PL_DL is only an initial value for the ref argument; it is used only when
                    // String2CaseType succeeds.
                    PDMS_LoadCaseType loadType = PDMS_LoadCaseType.PL_DL;

                    // A line whose first field String2CaseType does not accept is ignored.
                    if (PDMS_CaseData.String2CaseType(pString[0], ref loadType))
                    {
                        // At most eight ratios are read. For a line with 5 fields, Math.Min(8, 4)
                        // gives 4, so ratio types 0 to 3 are set. Fields after the ninth are
                        // ignored.
                        for (int i = 0; i < Math.Min(8, pString.Length - 1); ++i )
                        {
                            PDMS_RatioType ratioType = (PDMS_RatioType)i;

                            // The ratio is passed on as text; SetRatio receives the raw field.
                            LoadRatio.SetRatio(pString[1+i], loadType, ratioType);
                        }
                    }
                }

                sr.Close();

                // Returns true once the file has been read, even if no line matched a known case.
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 读取荷载组合系数文件
        /// </summary>
        /// <param name="LoadRatio">荷载组合系数数据</param>
        /// <returns>读取是否成功</returns>
        public bool ReadLoadCombRatio(PDMS_LoadRatioData LoadRatio)
        {
            // Reads from the same configured path that the one-argument WriteLoadCombRatio writes
            // to.
            return ReadLoadCombRatio(LoadRatio, norbevia.util.AppPathService.INST.LoadCombinRatioFile);
        }

        /// <summary>
        /// 生成荷载工况
        /// </summary>
        /// <param name="CaseCtrl"></param>
        /// <returns></returns>
        public bool MakeLoadCase(PDMS_CaseCtrl CaseCtrl, 
            out List<STLDCase> lstCase)
        {
            // The out list is created before anything is added, so callers always receive a
            // non-null list.
            lstCase = new List<STLDCase>();

            // Each case is named by the text of its enum value and passed with a type code and a
            // description. These 23 cases are added unconditionally.
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_DL.ToString(), "D", "结构永久荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_ED.ToString(), "D", "设备永久荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_EL.ToString(), "L", "设备可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_PL.ToString(), "L", "管道可变荷载");
            
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_ODL.ToString(), "D", "除氧器永久荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_OLL.ToString(), "L", "除氧器活荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_TNL.ToString(), "L", "长期作用的水平荷载（导线张力、皮带拉紧等）");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL1.ToString(), "L", "汽机房中间层平台可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL2.ToString(), "L", "汽机房运转层可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL3.ToString(), "L", "除氧间厂用配电装置楼面和通风层、电缆夹层可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL4.ToString(), "L", "除氧间除氧器层楼面可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL5.ToString(), "L", "除氧间运转层（管道层）、其他管道层楼面可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL6.ToString(), "L", "煤仓间皮带层可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_FL7.ToString(), "L", "煤仓间其他各层楼面可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_RL1.ToString(), "L", "汽机房屋面可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_RL2.ToString(), "L", "除氧煤仓间屋面可变荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_ML.ToString(), "L", "煤斗荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_JL.ToString(), "L", "检修荷载");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_CVA.ToString(), "L", "吊车竖向荷载（A轴最大）");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_CVB.ToString(), "L", "吊车竖向荷载（B轴最大）");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_CHA.ToString(), "L", "吊车水平荷载（A轴最大）");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_CHB.ToString(), "L", "吊车水平荷载（B轴最大）");
            AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_CZ.ToString(), "L", "吊车自重");
            
            // Wind cases for the X and Y directions are added only when BCalWind is set.
            if (CaseCtrl.BCalWind)
            {
                AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_WX.ToString(), "W", "X向风荷载");
                AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_WY.ToString(), "W", "Y向风荷载");
            }
            
            // Horizontal seismic cases at 0 and 90 degrees use code "RSH" and are added only when
            // BCalEath_H is set.
            if (CaseCtrl.BCalEath_H)
            {
                AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_EX.ToString(), "RSH", "水平地震[0]");
                AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_EY.ToString(), "RSH", "水平地震[90]");
            }

            // The vertical seismic case uses code "RSV" and is added only when BCalEath_V is set.
            if (CaseCtrl.BCalEath_V)
            {
                AddOneLoadCase(lstCase, PDMS_LoadCaseType.PL_EZ.ToString(), "RSV", "竖向地震");
            }
            
            // Always returns true. The list order is the fixed cases, then wind, then horizontal
            // seismic, then vertical seismic.
            return true;
        }
        #endregion
    }
}
