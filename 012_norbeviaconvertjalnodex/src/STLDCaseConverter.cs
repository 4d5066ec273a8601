/*
 * Converts load-case lines of name, type and description into STLDCase objects in the data pool,
 * writes them back, and looks up pooled cases by name. Name comparisons are exact, so lookups are
 * case-sensitive.
 */
using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using System.Globalization;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    public class STLDCaseConverter : AbsNorbeviaConverter
    {
        public STLDCaseConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        /// <summary>
        /// 数据入池
        /// </summary>
        /// <param name="lineStrList">命令行数据</param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // Only the first line is read, and it needs at least three fields.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            string strName = args[0];
            // STLDCase.GetTypeByString turns the type text into a LoadCaseType.
            LoadCaseType nType = STLDCase.GetTypeByString(args[1]);
            string strDesc = args[2];

            STLDCase stldCase = new STLDCase(strName, nType, strDesc);
            AddData(stldCase);
        }

        /// <summary>
        /// 数据写出
        /// </summary>
        /// <param name="item">数据缓存</param>
        /// <param name="modelBuilder">文件文本</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The direct cast throws InvalidCastException if an item that is not an STLDCase
            // reaches this converter.
            STLDCase stldCase = (STLDCase)item;
            
            // The type is written as its ToString text, and the en-US culture keeps the formatting
            // fixed.
            modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US"), 
                            " {0},  {1},  {2}\n",
                            stldCase.strName, stldCase.nType.ToString(), stldCase.strDesc);
        }

        /// <summary>
        /// 指定的SLDL名是否存在
        /// </summary>
        /// <param name="StrName">荷载工况名</param>
        /// <returns>true:  存在 false: 不存在</returns>
        public bool Exist( string StrName )
        {
            // Scans the pooled cases in turn and returns true at the first exact name match.
            foreach ( STLDCase resData in dataPool.Keys )
            {
                if (resData.strName == StrName)
                    return true;
            }
            return false;
        }

        public STLDCase FindLoadCase(string caseName)
        {
            // Returns the first pooled case whose name equals caseName exactly, or null if none
            // does. Exist gives true exactly when this returns non-null.
            foreach ( STLDCase ldCase in dataPool.Keys )
            {
                if (ldCase.strName == caseName)
                {
                    return ldCase;
                }
            }
            return null;
        }
    }
}
