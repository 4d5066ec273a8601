/*
 * Converts named grid-line records between a multi-line text block and GridLine objects. A block
 * starts with a NAME= line and continues with lines of comma-separated X or Y coordinates.
 * ReadLineCount decides where a block ends, and ImportData parses it and converts every coordinate
 * through the shared geometry unit manager. ExportModel writes a header followed by each pooled
 * grid line. ExportData converts the lengths again at write time, one value at a time, without
 * changing the stored lists.
 */
using norbevia.convert.Util;
using norbevia.convert.jalnodex.Service;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;


namespace norbevia.convert.jalnodex
{
    public class GridLineConverter : AbsNorbeviaConverter
    {
        /// <summary>
        /// Converter-level coordinate lists that AddX and AddY append to. They are separate from
        /// the xlist and ylist of each GridLine that ImportData fills.
        /// </summary>
        protected ArrayList xlist;
        protected ArrayList ylist;

        public GridLineConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {
            xlist = new ArrayList();
            ylist = new ArrayList();
        }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] arrStr = ConvertTool.SplitAndTrim(lineStrList[0], "=");

            GridLine gridLine = new GridLine();
            // A block whose first line does not start with NAME is skipped without adding
            // anything. The name is the second piece when that line is split on "=".
            if (!arrStr[0].StartsWith("NAME"))
            {
                return;
            }
            gridLine.strName = arrStr[1];

            CultureInfo provider = new CultureInfo("en-US");
            provider.NumberFormat.CurrencyDecimalDigits = 2;

            bool bXorY = false;

            // Every following line adds its values to one axis. A line starting with X or Y strips
            // the text up to "=" from its first field and switches the axis. A line with neither
            // keeps the axis of the line before it, and since bXorY starts false, a first value
            // line with neither goes to Y. For example, "X=0,6,12" followed by "18,24" gives x
            // values 0, 6, 12, 18 and 24.
            for (int index = 1; index < lineStrList.Count; index++)
            {
                arrStr = ConvertTool.SplitAndTrim(lineStrList[index], ",");
                if (lineStrList[index].Trim().StartsWith("X"))
                {                   
                    arrStr[0] = arrStr[0].Substring(
                        arrStr[0].IndexOf("=") + 1, arrStr[0].Length - arrStr[0].IndexOf("=") - 1);
                    bXorY = true;
                }
                else if (lineStrList[index].Trim().StartsWith("Y"))
                {
                    arrStr[0] = arrStr[0].Substring(
                        arrStr[0].IndexOf("=") + 1, arrStr[0].Length - arrStr[0].IndexOf("=") - 1);
                    bXorY = false;
                }

                for (int i = 0; i < arrStr.Length; i++)
                {                    
                    double dXorY = double.Parse(arrStr[i].ToString().Trim(), provider);
                    if (bXorY)
                    {
                        gridLine.xlist.Add(dXorY); 
                    }
                    else
                    {
                        gridLine.ylist.Add(dXorY);
                    }
                    
                } 
            }

            IJalnodexObject unit = gridLine;
            // Coordinates are converted in place before the grid line is stored.
            UnitConvert(ref unit);
            AddData(gridLine);
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            GridLine line = item as GridLine;
            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "   NAME={0}\n", line.strName);

            modelBuilder.Append("  X=");
            // The flag starts true and is cleared at the first value, so a comma goes before every
            // value after the first: three values print as a,b,c with no trailing comma.
            bool bNotFirst = true;
            foreach (double num in line.xlist)
            {
                if (bNotFirst)
                {
                    bNotFirst = false;
                }
                else
                {
                    modelBuilder.Append(",");
                }

                // Converted from the source units the model was filled in; after an import
                // the service has made them the destination units, so nothing changes.
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "{0}",
                    IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(num));
            }
            modelBuilder.Append("\n");

            modelBuilder.Append("  Y=");
            bNotFirst = true;

            foreach (double num in line.ylist)
            {
                if (bNotFirst)
                {
                    bNotFirst = false;
                }
                else
                {
                    modelBuilder.Append(",");
                }

                modelBuilder.AppendFormat(new CultureInfo("en-US"), "{0}",
                    IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(num));
            }

            modelBuilder.Append("\n");
        }

        /// <summary>
        /// 向 网格线坐标中增加X坐标
        /// </summary>
        public void AddX(double x)
        {
            xlist.Add(x);
        }

        /// <summary>
        /// 向 网格线坐标中增加Y坐标
        /// </summary>
        public void AddY(double y)
        {
            ylist.Add(y);
        }

        /// <summary>
        /// Writes nothing when the pool is empty. Otherwise it writes a "command  ; description"
        /// line, the expression line, every grid line in the enumeration order of the pool's keys,
        /// and a closing blank line.
        /// </summary>
        public override void ExportModel(ref StringBuilder modelBuilder)
        {
            if (dataPool.Count > 0)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "{0}  ; {1}\n", 
                    command, desciption);
                modelBuilder.Append(expression + "\n");

                IEnumerator enu = dataPool.Keys.GetEnumerator();
                while (enu.MoveNext())
                {
                    IJalnodexObject item = (IJalnodexObject)enu.Current;
                    ExportData(item, ref modelBuilder);
                }
                modelBuilder.Append("\n");
            }
        }

        /// <summary>
        /// Replaces each coordinate in both lists with its converted length. The lists are untyped,
        /// so each element is unboxed as a double before conversion and boxed again on assignment.
        /// </summary>
        private void UnitConvert(ref IJalnodexObject line)
        {
            GridLine gridLine = (IJalnodexObject)line as GridLine;
            for (int i = 0; i < gridLine.xlist.Count; i++)
            {
                gridLine.xlist[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth((double)gridLine.xlist[i]);
            }

            for (int j = 0; j < gridLine.ylist.Count; j++)
            {
                gridLine.ylist[j] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth((double)gridLine.ylist[j]);
            }
        }

        private void UnitConvert(ref double dXorY)
        {
            dXorY = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(dXorY);
        }

        /// <summary>
        /// A block counts its NAME line plus every following line up to the next line that starts
        /// with NAME, is blank or starts with "*", or up to the end of the list. That ending line
        /// is not counted. For a NAME line, an X line, a Y line and then a blank line, the count is
        /// 3.
        /// </summary>
        protected override int ReadLineCount(ref List<String> arrLine, int startIndex)
        {
            int nLineCount = 1;
            for (int i = startIndex + 1; i < arrLine.Count; i++)
            {
                if (arrLine[i].Trim().StartsWith("NAME")
                    || arrLine[i].Trim() == string.Empty
                    || arrLine[i].Trim().StartsWith("*"))
                {
                    return nLineCount;
                }
                else
                {
                    nLineCount++;
                }
            }

            return nLineCount;
        }
    }
}
