/*
 * Converts the multi-line records of one command between text lines and SPLDData objects kept in
 * the converter's data pool. ReadLineCount decides how many lines make up a record. ImportData
 * parses those lines in a fixed order into one SPLDData and pools it, and ExportData writes each
 * pooled item back in the same line order. Flags on the first line decide which optional lines
 * follow the function-name line, and values pass through unchanged in both directions because
 * ConvertUnit does nothing.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    public class SPLDConverter : AbsNorbeviaConverter
    {
        public SPLDConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }
        /// <summary>
        /// 数据入池
        /// </summary>
        /// <param name="lineStrList">命令行数据</param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // The first line must hold at least nine comma-separated fields; with fewer, the
            // indexing below throws.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            SPLDData importData = new SPLDData();
            // Drops the first five characters, the NAME= prefix that ReadLineCount looks for, so
            // NAME=SP1 gives the name SP1.
            importData.p_strName = args[0].Remove(0, 5);
            importData.p_strDir = args[1];
            importData.p_dRotAngle = ConvertTool.ParseDouble(args[2]);
            importData.p_dScale = ConvertTool.ParseDouble(args[3]);
            importData.p_dPmft = ConvertTool.ParseDouble(args[4]);
            importData.p_strbDamp = args[5];
            importData.p_strbEcc = args[6];
            importData.p_strInterp = args[7];
            importData.p_strDes = args[8];

            // The second line supplies the four fields that ExportData writes back, in the same
            // order, as its second line.
            args = ConvertTool.SplitAndTrim(lineStrList[1], ",");
            importData.p_strComType = args[0];
            importData.p_strbAddSign = args[1];
            importData.p_nSignType = ConvertTool.ParseInt(args[2]);
            importData.p_strbMode = args[3];

            // Every field of the third line is kept as a function name, and ExportData writes them
            // back joined by commas.
            args = ConvertTool.SplitAndTrim(lineStrList[2], ",");
            for (int j = 0; j < args.Length; j++)
            {
                importData.p_arrFuncName.Add(args[j]);
            }

            // Optional lines start at index 3, and each enabled flag moves the position on by one.
            // For example, with mode and damping both true, the eccentricity line is read at index
            // 5.
            int lineIndex = 3;
            // The mode line is skipped without being read. ExportData writes a fixed line in its
            // place.
            if (ConvertTool.ParseBool(importData.p_strbMode))
            {
                lineIndex++;
            }

            // Nothing from the damping line is kept. ExportData matches this by writing the flag
            // as NO and writing no damping line.
            if (ConvertTool.ParseBool(importData.p_strbDamp))
            {
                lineIndex++;
            }

            // The eccentricity line gives the method, AUTOE and ECC values. A node-distance line
            // may follow it.
            if (ConvertTool.ParseBool(importData.p_strbEcc))
            {
                args = ConvertTool.SplitAndTrim(lineStrList[lineIndex], ",");
                importData.m_nSMETHOD = ConvertTool.ParseInt(args[0]);
                importData.m_strAUTOE = args[1];
                importData.m_dECC = ConvertTool.ParseDouble(args[2]);

                lineIndex++;
                // lineStr长度超过下一个坐标索引.且下个行字符串不为空.视为EC命令
                if ((lineStrList.Count > lineIndex) && (lineStrList[lineIndex].Trim().Length > 1))
                {
                    // Fields alternate between node id and distance, so N1, 2.5, N2, 3 gives two
                    // pairs. An odd number of fields makes the read of args[i + 1] throw.
                    args = ConvertTool.SplitAndTrim(lineStrList[lineIndex], ",");
                    for (int i = 0; i < args.Length; i += 2)
                    {
                        string nodeId = args[i].Trim();
                        double distance = ConvertTool.ParseDouble(args[i + 1]);

                        importData.m_EcList.Add(new KeyValuePair<string, double>(nodeId, distance));
                    }
                }
            }

            // One SPLDData is pooled for each record, whatever its flags.
            AddData(importData);
        }

        /// <summary>
        /// 返回当前命令整套数据的行数
        /// </summary>
        /// <param name="arrLine">Command Line</param>
        /// <param name="startIndex">移动中的当前行</param>
        /// <returns>行数</returns>
        protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
        {
            // Counts the starting line plus each following line up to one that, after trimming,
            // starts with NAME= or *. For NAME=A, x, y, NAME=B read from index 0 the result is 3,
            // and a start at the last line gives 1.
            int readLineCount = 1;
            for (int i = startIndex + 1; i < arrLine.Count; i++)
            {
                string strLine = arrLine[i].Trim();

                if (strLine.StartsWith("NAME=") || strLine.StartsWith("*"))
                {
                    break;
                }

                readLineCount++;
            }

            return readLineCount;
        }

        /// <summary>
        /// 数据写出
        /// </summary>
        /// <param name="item">数据缓存</param>
        /// <param name="modelBuilder">文件文本</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // Items of any other type are ignored, and nothing is written for them.
            SPLDData data = item as SPLDData;
            if (data == null)
            {
                return;
            }
            // The assignment also changes the pooled object, so later reads of the flag see NO.
            data.p_strbDamp = "NO";
            // The invariant culture makes the doubles on this line use a dot as the decimal
            // separator whatever the machine's culture.
            string lines = String.Format(System.Globalization.CultureInfo.InvariantCulture, "NAME={0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}\n",
                data.p_strName, data.p_strDir, data.p_dRotAngle, data.p_dScale,
                data.p_dPmft, data.p_strbDamp, data.p_strbEcc, data.p_strInterp,
                data.p_strDes);

            lines += string.Format("{0}, {1}, {2}, {3}\n",
                data.p_strComType, data.p_strbAddSign, data.p_nSignType, data.p_strbMode);

            // With no function names the method returns before appending, so none of this item's
            // lines reach modelBuilder.
            int tcnt = data.p_arrFuncName.Count;
            if (tcnt < 1)
            {
                return;
            }

            for (int i = 0; i < tcnt; i++)
            {
                lines += data.p_arrFuncName[i];
                if (i != tcnt - 1)
                {
                    lines += ",";
                }
                else
                {
                    lines += "\n";
                }
            }

            // When the mode flag contains YES, a fixed line of ten YES, 1 pairs is written, so the
            // record keeps the line that import skips.
            if (data.p_strbMode.Contains("YES"))
            {
                lines += string.Format("YES, 1,YES, 1,YES, 1,YES, 1,YES, 1,YES, 1,YES, 1,YES, 1,YES, 1,YES, 1\n");
            }

            if (data.p_strbEcc.Contains("YES"))
            {
                lines += string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}\n",
                    data.m_nSMETHOD, data.m_strAUTOE, data.m_dECC);

                // Each pair is written as id, value, and the final comma is removed. The pairs
                // (N1, 2.5) and (N2, 3) give N1, 2.5,N2, 3, and an empty list writes no line.
                StringBuilder eccLineBuilder = new StringBuilder();
                foreach (KeyValuePair<string, double> pair in data.m_EcList)
                {
                    eccLineBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1},", pair.Key, pair.Value);
                }
                if (eccLineBuilder.Length > 0)
                {
                    eccLineBuilder.Remove(eccLineBuilder.Length - 1, 1);
                    lines += string.Format("{0}\n", eccLineBuilder.ToString());
                }
            }

            // The assembled text is appended as is.
            modelBuilder.Append(lines);
        }
        /// <summary>
        /// Get Count
        /// </summary>
        /// <returns>int Count</returns>
        public int GetCount()
        {
            return dataPool.Count;
        }
        /// <summary>
        /// 对不同单位系统的数据进行单位转换(只有节点数据需要)
        /// </summary>
        /// <param name="data">转换的数据</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
        }
    }
}
