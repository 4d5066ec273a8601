/*
 * Parses beam end offset lines into Offset objects, converts the six lengths with the geometry
 * unit manager rather than the load one, and writes each offset back from a converted copy.
 */
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Beam end offsets, one line each: element, type (ELEMENT or GLOBAL), x, y, z at the start,
    /// x, y, z at the end. Offsets are lengths.
    /// </summary>
    public class OffsetConverter : AbsNorbeviaConverter
    {
        public OffsetConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            CultureInfo culture = new CultureInfo("en-US");
            // Field 1 is skipped here, because the constructor takes the element and six lengths
            // from fields 0 and 2 to 7; the type text is set next. A line with fewer than eight
            // fields throws.
            Offset offset = new Offset(int.Parse(args[0], culture),
                double.Parse(args[2], culture), double.Parse(args[3], culture), double.Parse(args[4], culture),
                double.Parse(args[5], culture), double.Parse(args[6], culture), double.Parse(args[7], culture));
            // The type text is stored as read, with no check against ELEMENT or GLOBAL.
            offset.Type = args[1];

            IJalnodexObject item = offset;
            ConvertUnit(ref item);
            AddData(offset);
        }

        /// <summary>
        /// Writes a converted copy, so the pooled offset keeps its values.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            IJalnodexObject copy = new Offset((Offset)item);
            ConvertUnit(ref copy);
            Offset offset = (Offset)copy;
            // The en-US culture writes "." decimals, the form ImportData parses.
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}\n",
                offset.ID, offset.Type, offset.LxR, offset.LyR, offset.LzR, offset.RxR, offset.RyR, offset.RzR);
        }

        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            Offset offset = (Offset)data;
            CUnitConvert unitMgr = IUnitMgr.Instance().GeomUnitMgr;
            // The start values LxR to LzR and the end values RxR to RzR all go through
            // ConvertLenth, and the type text is left as is.
            offset.LxR = unitMgr.ConvertLenth(offset.LxR);
            offset.LyR = unitMgr.ConvertLenth(offset.LyR);
            offset.LzR = unitMgr.ConvertLenth(offset.LzR);
            offset.RxR = unitMgr.ConvertLenth(offset.RxR);
            offset.RyR = unitMgr.ConvertLenth(offset.RyR);
            offset.RzR = unitMgr.ConvertLenth(offset.RzR);
        }
    }
}
