/*
 * Writes each pooled Spring as one line: node, type, six spring values and group. ImportData adds
 * nothing to the pool.
 */
using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    public class SpringConverter : AbsNorbeviaConverter
    {
        public SpringConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }
        /// <summary>
        /// 数据入池
        /// </summary>
        /// <param name="lineStrList">命令行数据</param>
        protected override void ImportData(StringCollection lineStrList) { }
        /// <summary>
        /// 数据写出
        /// </summary>
        /// <param name="item">数据缓存</param>
        /// <param name="modelBuilder">文件文本</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            ConvertUnit(ref item);
            // The direct cast throws InvalidCastException for any item that is not a Spring.
            Spring value = (Spring)item;
            // The en-US culture with user overrides turned off keeps the number format the same
            // whatever the machine's settings.
            modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US", false), "   {0},  {1},  {2}, {3}, {4}, {5}, {6}, {7}, {8}\n",
                value.nNodeK, value.strType, value.dSDx, value.dSDy, value.dSDz, value.dSRx, value.dSRy, value.dSRz, value.strGroup);
        }

        /// <summary>
        /// 对不同单位系统的数据进行单位转换
        /// </summary>
        /// <param name="data">转换的数据</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
        }
    }
}
