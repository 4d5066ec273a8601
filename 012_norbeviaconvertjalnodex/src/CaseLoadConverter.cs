using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// The loads of the static load cases: one "*USE-STLD, CASE" block per case, holding the
    /// case's *CONLOAD, *BEAMLOAD and *PRESSURE blocks (and *WIND, written only). Each case has its
    /// own converter per load command.
    /// </summary>
    public class CaseLoadConverter : AbsNorbeviaConverter
    {
        private static readonly string[] subCommands =
            { JalnodexCommand.CONLOADCMD, JalnodexCommand.BEAMLOADCMD, JalnodexCommand.PRESSURECMD };

        /// <summary>
        /// Case name, then load command, to the converter holding those loads.
        /// </summary>
        private Dictionary<string, Dictionary<string, INorbeviaConverter>> caseConverters =
            new Dictionary<string, Dictionary<string, INorbeviaConverter>>();

        public CaseLoadConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {
        }

        /// <summary>
        /// The converter of subCmd loads of case subKey, made on first use.
        /// </summary>
        public INorbeviaConverter GetSubConver(string subKey, string subCmd)
        {
            Dictionary<string, INorbeviaConverter> subConverters;
            if (!caseConverters.TryGetValue(subKey, out subConverters))
            {
                subConverters = new Dictionary<string, INorbeviaConverter>();
                caseConverters.Add(subKey, subConverters);
            }

            INorbeviaConverter converter;
            if (!subConverters.TryGetValue(subCmd, out converter))
            {
                converter = JalnodexConvertBuilder.INST.Create(subCmd);
                subConverters.Add(subCmd, converter);
            }
            return converter;
        }

        /// <summary>
        /// Adds a ConLoad, BeamLoad, Pressure or WindCodeLoad to the case.
        /// </summary>
        public void AddLoad(string caseName, IJalnodexObject data)
        {
            string subCmd = data is ConLoad ? JalnodexCommand.CONLOADCMD
                : data is BeamLoad ? JalnodexCommand.BEAMLOADCMD
                : data is Pressure ? JalnodexCommand.PRESSURECMD
                : data is WindCodeLoad ? JalnodexCommand.WINDLOADCMD : null;
            GetSubConver(caseName, subCmd).AddData(data);
        }

        public Dictionary<string, List<ConLoad>> GetAllConLoad()
        {
            return GetAllLoad<ConLoad>(JalnodexCommand.CONLOADCMD);
        }

        public Dictionary<string, List<BeamLoad>> GetAllBeamLoad()
        {
            return GetAllLoad<BeamLoad>(JalnodexCommand.BEAMLOADCMD);
        }

        public Dictionary<string, List<Pressure>> GetAllPressure()
        {
            return GetAllLoad<Pressure>(JalnodexCommand.PRESSURECMD);
        }

        public Dictionary<string, List<WindCodeLoad>> GetAllWindLoadMap()
        {
            return GetAllLoad<WindCodeLoad>(JalnodexCommand.WINDLOADCMD);
        }

        /// <summary>
        /// Per case that has such loads, its loads of command subCmd.
        /// </summary>
        private Dictionary<string, List<T>> GetAllLoad<T>(string subCmd) where T : IJalnodexObject
        {
            Dictionary<string, List<T>> loadMap = new Dictionary<string, List<T>>();
            foreach (KeyValuePair<string, Dictionary<string, INorbeviaConverter>> caseItem in caseConverters)
            {
                INorbeviaConverter converter;
                if (caseItem.Value.TryGetValue(subCmd, out converter))
                {
                    List<T> loads = new List<T>();
                    foreach (IJalnodexObject load in converter.DataPool.Keys)
                    {
                        loads.Add((T)load);
                    }
                    loadMap.Add(caseItem.Key, loads);
                }
            }
            return loadMap;
        }

        /// <summary>
        /// Reads every "*USE-STLD, CASE" block: each load block that follows goes to that case's
        /// converter, until a line of another command ends the case.
        /// </summary>
        public override int ImportModel(ref List<string> arrLine, int startIndex)
        {
            string caseName = null;
            int nIndex;
            for (nIndex = startIndex; nIndex < arrLine.Count; nIndex++)
            {
                string lineStr = arrLine[nIndex].Trim();
                if (IsStartLine(lineStr))
                {
                    string[] words = ConvertTool.SplitAndTrim(lineStr.Split(';')[0], ",");
                    caseName = words.Length > 1 && words[1].Length > 0 ? words[1] : null;
                }
                else if (caseName != null && lineStr.StartsWith("*"))
                {
                    string subCmd = Array.Find(subCommands, cmd => lineStr.StartsWith(cmd));
                    if (subCmd == null)
                    {
                        caseName = null;
                    }
                    else
                    {
                        nIndex = GetSubConver(caseName, subCmd).ImportModel(ref arrLine, nIndex);
                    }
                }
            }
            return nIndex - 1;
        }

        public override void ExportModel(ref StringBuilder modelBuilder)
        {
            foreach (KeyValuePair<string, Dictionary<string, INorbeviaConverter>> caseItem in caseConverters)
            {
                modelBuilder.AppendFormat("{0}, {1}\n\n", command, caseItem.Key);
                foreach (INorbeviaConverter converter in caseItem.Value.Values)
                {
                    converter.ExportModel(ref modelBuilder);
                }
                modelBuilder.AppendFormat("; End of data for load case [{0}]\n\n", caseItem.Key);
            }
        }

        public override void Clear()
        {
            caseConverters.Clear();
            base.Clear();
        }

        protected override void ImportData(StringCollection lineStrList)
        {
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
        }
    }
}
