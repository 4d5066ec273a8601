/*
 * Converts story lines of name, elevation and a flag between text and Story objects in the data
 * pool. Elevation goes through the geometry unit manager's length conversion both when a line is
 * imported and when a story is exported.
 */
using System;
using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    public class StoryConverter : AbsNorbeviaConverter
    {
        public StoryConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        /// <summary>
        /// 数据入池
        /// </summary>
        /// <param name="lineStrList">命令行数据</param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // The line needs at least three fields: a name, an elevation parsed with en-US rules,
            // and a flag that ConvertTool.ParseBool reads.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            Story importData = new Story();
            importData.name = args[0].ToString().Trim();
            importData.elevation = Double.Parse(args[1].ToString().Trim(), new CultureInfo("en-US"));
            importData.bFLDIAP = ConvertTool.ParseBool(args[2].ToString().Trim());

            IJalnodexObject item = importData;

            // Elevation is converted on import. After the import the service makes the source
            // units the destination units, so the export conversion changes nothing.
            ConvertUnit(ref item);
            AddData(importData);
        }
        /// <summary>
        /// 数据写出
        /// </summary>
        /// <param name="item">数据缓存</param>
        /// <param name="modelBuilder">文件文本</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The conversion runs on a new Story built from the pooled one, so ConvertUnit does
            // not reassign the pool's elevation.
            item = new Story((Story)item);
            ConvertUnit(ref item);

            Story story = (Story)item;

            string name = story.name;
            // Names are cut to their first 20 characters, so a 25-character name keeps only
            // characters 0 to 19.
            if ( name.Length > 20)  // 限制长度20 
            {
                name = name.Substring(0, 20);
            }
            // After the name, the elevation and the YES/NO flag, the line ends with fixed values:
            // eight zeros, then 1, 1.
            modelBuilder.AppendFormat(new System.Globalization.CultureInfo("en-US", false), "   {0},  {1},  {2},   0, 0, 0, 0, 0, 0, 0, 0, 1, 1\n",
                name, story.elevation, story.bFLDIAP ? "YES" : "NO" );
        }
        
        /// <summary>
        /// 对不同单位系统的数据进行单位转换
        /// </summary>
        /// <param name="data">转换的数据</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            Story story = (Story)data;

            // The converted value replaces the elevation on whichever object was passed in.
            story.elevation = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(story.elevation);
        }
    }
}
