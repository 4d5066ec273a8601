/*
 * Converts wall thickness lines into Thickness objects in the data pool, writes them back, and
 * finds an existing thickness by its inner and outer values. ImportData chooses the field layout
 * from the version that GetVersion returns. Versions below 890 go to ImportData_879, which reads
 * the older layout without the field at index 2, and later versions use the newer layout. Both
 * paths accept only the VALUE type, convert the two thicknesses in place before pooling, and call
 * SetThicknessUnit after each import.
 */
using System;
using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 厚度数据转换
    /// </summary>
    public class ThicknessConverter : AbsNorbeviaConverter
    {
        public ThicknessConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        /// <summary>
        /// 数据入池
        /// </summary>
        /// <param name="lineStrList">命令行数据</param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // For example, version 879 takes the older layout, and 890 or above continues with the
            // newer one.
            if(GetVersion() < 890)
            {
                ImportData_879(lineStrList);
                return;
            }

            // Newer layout: id, type, a field at index 2 that is not read here, same flag, inner,
            // outer, then the optional offset flag, offset type and offset value.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            string strType = args[1].ToString().Trim();

            // Any type other than VALUE stops the import with an exception, so nothing is pooled
            // for that line.
            if(strType != "VALUE")
            {
                throw new Exception("Wall is not VALUE type");
            }

            int nID = int.Parse(args[0].ToString().Trim(), new CultureInfo("en-US"));
            // Only the exact text YES sets the flag; anything else, such as yes, gives false.
            bool bSame = (args[3].ToString().Trim() == "YES" ? true : false);
            double dIn = double.Parse(args[4].ToString(), new CultureInfo("en-US"));
            double dOut = double.Parse(args[5].ToString(), new CultureInfo("en-US"));

            Thickness thickness = new Thickness(nID, strType, bSame, dIn, dOut);

            // The offset is read only when there are at least nine fields. Otherwise bOFFSET,
            // OffsetType and OffsetValue keep what the Thickness constructor gave them.
            if(args.Length > 8)
            {
                thickness.bOFFSET = args[6].ToString().Trim() == "YES" ? true : false;

                if(thickness.bOFFSET == true)
                {
                    thickness.OffsetType = int.Parse(args[7].ToString().Trim(), new CultureInfo("en-US"));
                    thickness.OffsetValue = double.Parse(args[8].ToString(), new CultureInfo("en-US"));
                }
            }

            IJalnodexObject item = thickness;

            // The conversion changes this same object, so the pooled thickness holds the converted
            // values.
            ConvertUnit(ref item);

            IUnitMgr.Instance().GeomUnitMgr.SetThicknessUnit();

            AddData(thickness);
        }

        // 879版及其以下导入
        protected void ImportData_879(StringCollection lineStrList)
        {
            // Older layout: the same fields as the newer one without the field at index 2, so
            // every index after the type is one lower.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            string strType = args[1].ToString().Trim();

            if (strType != "VALUE")
            {
                throw new Exception("Wall is not VALUE type");
            }

            int nID = int.Parse(args[0].ToString().Trim(), new CultureInfo("en-US"));
            bool bSame = (args[2].ToString().Trim() == "YES" ? true : false);
            double dIn = double.Parse(args[3].ToString(), new CultureInfo("en-US"));
            double dOut = double.Parse(args[4].ToString(), new CultureInfo("en-US"));

            Thickness thickness = new Thickness(nID, strType, bSame, dIn, dOut);

            if (args.Length > 6)
            {
                thickness.bOFFSET = args[5].ToString().Trim() == "YES" ? true : false;

                if (thickness.bOFFSET == true)
                {
                    thickness.OffsetType = int.Parse(args[6].ToString().Trim(), new CultureInfo("en-US"));
                    thickness.OffsetValue = double.Parse(args[7].ToString(), new CultureInfo("en-US"));
                }
            }

            IJalnodexObject item = thickness;

            ConvertUnit(ref item);

            IUnitMgr.Instance().GeomUnitMgr.SetThicknessUnit();

            AddData(thickness);
        }

        /// <summary>
        /// 数据写出
        /// </summary>
        /// <param name="item">数据缓存</param>
        /// <param name="modelBuilder">文件文本</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The cast throws InvalidCastException for items of any other type. The line has eight
            // fields: id, type, same flag, inner, outer, offset flag, offset type and offset
            // value, with both flags written as YES/NO. No unit conversion happens on export.
            Thickness thickness = (Thickness)item;
            modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), "   {0},  {1},  {2},  {3}, {4}, {5}, {6}, {7}\n",
                       thickness.ID, thickness.strType, thickness.bSame ? "YES" : "NO", thickness.dThickIn, thickness.dThickOut,
                       thickness.bOFFSET ? "YES" : "NO", thickness.OffsetType, thickness.OffsetValue);
        }

        /// <summary>
        /// 查找是否已存在当前单元厚度
        /// </summary>
        /// <param name="dThickIn">内侧厚度</param>
        /// <param name="dThickOut">外侧厚度</param>
        /// <returns>存在返回其ID,不存在返回-1</returns>
        public int FindThickness(double dThickIn, double dThickOut)
        {
            // The probe has ID 0, type VALUE and same flag true. A match depends on
            // Thickness.CompareTo returning 0; the first match's ID is returned, or -1 if there is
            // none.
            Thickness targetThickness = new Thickness(0, "VALUE", true, dThickIn, dThickOut);

            foreach (Thickness thickness in dataPool.Keys)
            {
                if (thickness.CompareTo(targetThickness) == 0)
                {
                    return thickness.ID;
                }
            }

            return -1;
        }
        /// <summary>
        /// 对不同单位系统的数据进行单位转换
        /// </summary>
        /// <param name="data">转换的数据</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            // Both thicknesses are replaced in place by the results of ConvertLenth, and the cast
            // throws for data that is not a Thickness.
            Thickness thickness = (Thickness)data;

            thickness.dThickIn = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(thickness.dThickIn);
            thickness.dThickOut = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(thickness.dThickOut);
        }

        /// <summary>
        /// 对不同单位系统的写出数据进行单位转换
        /// </summary>
        /// <param name="data">转换的数据</param>
        private void ConvertWriteDataUnit(ref IJalnodexObject data)
        {
            IUnitMgr.Instance().GeomUnitMgr.ReSetBDUnit();
            Thickness thickness = (Thickness)data;

            thickness.dThickIn = IUnitMgr.Instance().GeomUnitMgr.ConvertWriteDataLenth(thickness.dThickIn);
            thickness.dThickOut = IUnitMgr.Instance().GeomUnitMgr.ConvertWriteDataLenth(thickness.dThickOut);
        }
    }
}
