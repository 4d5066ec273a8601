/*
 * Reads and writes element beam loads as comma-separated lines. ImportData parses a line, converts
 * its values in place through the load unit manager and pools the load. ExportData converts a
 * fresh copy and writes it in the same field order. ConvertUnit picks the conversion by load type
 * and leaves the four distances unchanged.
 */
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Element loads of one load case, one line each: element, command, load type, direction,
    /// projection, four distance/value pairs, description, group. Distances are ratios of the
    /// element length; values are forces or moments, concentrated or per length, by load type.
    /// </summary>
    public class BeamLoadConverter : AbsNorbeviaConverter
    {
        public BeamLoadConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            // A fixed en-US culture reads "." as the decimal point whatever the machine culture,
            // matching the culture used when writing.
            CultureInfo culture = new CultureInfo("en-US");
            double[] values = new double[8];
            for (int i = 0; i < 8; i++)
            {
                // Fields 5 to 12 alternate distance and value, so values[0] is D1, values[1] is P1
                // and values[7] is P4. A line with fewer than 13 fields fails here.
                values[i] = double.Parse(args[5 + i], culture);
            }

            // The load type must match a LoadType name exactly, because this Enum.Parse overload
            // is case-sensitive. Description and group are optional, so a 13-field line gets ""
            // for both.
            BeamLoad load = new BeamLoad(int.Parse(args[0], culture), args[1],
                (LoadType)Enum.Parse(typeof(LoadType), args[2]), args[3], ConvertTool.ParseBool(args[4]),
                values[0], values[1], values[2], values[3], values[4], values[5], values[6], values[7],
                args.Length > 13 ? args[13] : "", args.Length > 14 ? args[14] : "");

            IJalnodexObject item = load;
            // ConvertUnit takes an interface reference by ref and sets the fields of the object it
            // is given, so the load pooled next carries converted values.
            ConvertUnit(ref item);
            AddData(load);
        }

        /// <summary>
        /// Writes a converted copy, so the pooled load keeps its values.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            BeamLoad src = (BeamLoad)item;
            IJalnodexObject copy = new BeamLoad(src.nElemK, src.strCmd, src.nType, src.strDir, src.bProj,
                src.dDist1, src.dVal1, src.dDist2, src.dVal2, src.dDist3, src.dVal3, src.dDist4, src.dVal4,
                src.strDesc, src.strGroup);
            ConvertUnit(ref copy);
            BeamLoad load = (BeamLoad)copy;
            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "   {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}\n",
                load.nElemK, load.strCmd, load.nType, load.strDir, ConvertTool.BoolString(load.bProj),
                load.dDist1, load.dVal1, load.dDist2, load.dVal2, load.dDist3, load.dVal3, load.dDist4, load.dVal4,
                load.strDesc, load.strGroup);
        }

        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            BeamLoad load = (BeamLoad)data;
            CUnitConvert unitMgr = IUnitMgr.Instance().LoadUnitMgr;
            Func<double, double> convert = unitMgr.ConvertUnitForce;
            // Any type other than the three listed keeps ConvertUnitForce. For example, CONMOMENT
            // sends P1 to P4 through ConvertMoment.
            switch (load.nType)
            {
                case LoadType.CONLOAD: convert = unitMgr.ConvertForce; break;
                case LoadType.CONMOMENT: convert = unitMgr.ConvertMoment; break;
                case LoadType.UNIMOMENT: convert = unitMgr.ConvertUnitMoment; break;
            }
            load.dVal1 = convert(load.dVal1);
            load.dVal2 = convert(load.dVal2);
            load.dVal3 = convert(load.dVal3);
            load.dVal4 = convert(load.dVal4);
        }
    }
}
