/*
 * Converts floor-load type records to and from FloorLoadType objects. Each record spans a header
 * line with name and description and a second line with up to four triples of load case, pressure
 * and flag. On import, pressures pass through ConvertJalnodexUnit and then ConvertUnit, both
 * working through the shared IUnitMgr singleton. The first of these also rewrites that singleton's
 * source units, which changes every later conversion made through it, including those in the other
 * converters. Export converts a copy of each stored object and writes only the slots that have a
 * case name and a non-zero load.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    public class FloorLoadTypeConverter : AbsNorbeviaConverter
    {
        public FloorLoadTypeConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }

        /// <summary>
        /// Every record is exactly two lines whatever its content, so startIndex and arrLine are
        /// not consulted.
        /// </summary>
        protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
        {
            return 2;
        }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] arrStr = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            string strName = arrStr[0];
            string strDesc = arrStr[1];

            arrStr = ConvertTool.SplitAndTrim(lineStrList[1], ",");

            // Unfilled slots keep an empty case name, a load of 0 and false, which ExportData
            // later skips.
            string[] strLoadCase = new string[] { "", "", "", "" };
            double[] dLoad = new double[4];
            bool[] bSub = new bool[4];

            for (int i = 0; i < 4; i++)
            {
                // Triples are read in order, and reading stops at the first incomplete one. For
                // example, a 7-field line fills slots 0 and 1 from fields 0 to 5, then stops
                // because slot 2 needs 9 fields.
                if (arrStr.Length < (i + 1) * 3)
                {
                    break;
                }

                strLoadCase[i] = arrStr[i * 3];
                dLoad[i] = double.Parse(arrStr[1 + i * 3], new CultureInfo("en-US"));
                bSub[i] = ConvertTool.ParseBool(arrStr[2 + i * 3]);
            }

            FloorLoadType floor = new FloorLoadType(strName, strDesc,
                strLoadCase[0], dLoad[0], bSub[0],
                strLoadCase[1], dLoad[1], bSub[1],
                strLoadCase[2], dLoad[2], bSub[2],
                strLoadCase[3], dLoad[3], bSub[3]);

            IJalnodexObject unit = floor;

            // ConvertJalnodexUnit must run before ConvertUnit. It converts the loads and then resets
            // the shared unit manager's source units to m and kn, which ConvertUnit relies on.
            ConvertJalnodexUnit(ref unit);
            ConvertUnit(ref unit);

            AddData(floor);
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // ConvertUnit changes a copy, so the stored object keeps its values.
            FloorLoadType src = (FloorLoadType)item;
            item = new FloorLoadType(src.strName, src.strDesc, src.strCase1, src.dLoad1, src.bSub1, src.strCase2, src.dLoad2, src.bSub2,
                src.strCase3, src.dLoad3, src.bSub3, src.strCase4, src.dLoad4, src.bSub4);
            ConvertUnit(ref item);

            FloorLoadType floor = item as FloorLoadType;

            string strContext = string.Format("{0}, {1}\n",
                floor.strName, floor.strDesc);

            string strValue = string.Empty;

            // A slot is written only if it has a case name and a load above 1e-12 in magnitude. A
            // comma separator goes only before a slot that follows one already written.
            if (floor.strCase1.Length > 0 && Math.Abs(floor.dLoad1) > 1e-12)
            {
                strValue += string.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}",
                    floor.strCase1, floor.dLoad1, ConvertTool.BoolString(floor.bSub1));
            }

            if (floor.strCase2.Length > 0 && Math.Abs(floor.dLoad2) > 1e-12)
            {
                if (strValue.Length > 0)
                {
                    strValue += ", ";
                }

                strValue += string.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}",
                    floor.strCase2, floor.dLoad2, ConvertTool.BoolString(floor.bSub2));
            }

            if (floor.strCase3.Length > 0 && Math.Abs(floor.dLoad3) > 1e-12)
            {
                if (strValue.Length > 0)
                {
                    strValue += ", ";
                }

                strValue += string.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}",
                    floor.strCase3, floor.dLoad3, ConvertTool.BoolString(floor.bSub3));
            }

            if (floor.strCase4.Length > 0 && Math.Abs(floor.dLoad4) > 1e-12)
            {
                if (strValue.Length > 0)
                {
                    strValue += ", ";
                }

                strValue += string.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}",
                    floor.strCase4, floor.dLoad4, ConvertTool.BoolString(floor.bSub4));
            }

            // strValue is empty unless at least one slot was written, and any written slot is
            // longer than three characters. This test therefore drops the whole record, header
            // included, when no slot qualifies.
            if (strValue.Length >= 3)
            {
                strValue += "\n";
                modelBuilder.Append(strContext + strValue);
            }
        }

        /// <summary>
        /// Converts all four loads in place with ConvertPressLoad of the singleton's load unit
        /// manager, using whatever source and destination units it holds at the time of the call.
        /// </summary>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
             FloorLoadType floorLoadType = data as FloorLoadType;

             floorLoadType.dLoad1 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(floorLoadType.dLoad1);
             floorLoadType.dLoad2 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(floorLoadType.dLoad2);
             floorLoadType.dLoad3 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(floorLoadType.dLoad3);
             floorLoadType.dLoad4 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(floorLoadType.dLoad4);
        }

        /// <summary>
        /// First pass of import conversion. It converts each load with ConvertJalnodexPressLoad,
        /// then sets the source length to m and the source force to kn on both the geometry and
        /// load managers, and calls ReSetSrc2Des on each. These settings stay on the singleton
        /// after the call.
        /// </summary>
        protected void ConvertJalnodexUnit(ref IJalnodexObject data)
        {
            FloorLoadType floorLoadType = data as FloorLoadType;

            floorLoadType.dLoad1 = IUnitMgr.Instance().LoadUnitMgr.ConvertJalnodexPressLoad(floorLoadType.dLoad1);
            floorLoadType.dLoad2 = IUnitMgr.Instance().LoadUnitMgr.ConvertJalnodexPressLoad(floorLoadType.dLoad2);
            floorLoadType.dLoad3 = IUnitMgr.Instance().LoadUnitMgr.ConvertJalnodexPressLoad(floorLoadType.dLoad3);
            floorLoadType.dLoad4 = IUnitMgr.Instance().LoadUnitMgr.ConvertJalnodexPressLoad(floorLoadType.dLoad4);
            
            IUnitMgr.Instance().GeomUnitMgr.SrcUnit_Length = "m";
            IUnitMgr.Instance().LoadUnitMgr.SrcUnit_Length = "m";
            IUnitMgr.Instance().LoadUnitMgr.SrcUnit_Force = "kn";
            IUnitMgr.Instance().GeomUnitMgr.SrcUnit_Force = "kn";

            IUnitMgr.Instance().GeomUnitMgr.ReSetSrc2Des();
            IUnitMgr.Instance().LoadUnitMgr.ReSetSrc2Des();
        }
    }

}
