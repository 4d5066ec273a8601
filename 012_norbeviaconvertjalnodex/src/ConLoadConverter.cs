/*
 * Parses nodal load lines into ConLoad objects, converts forces and moments with the load unit
 * manager before pooling them, and writes each pooled load back from a converted copy in the same
 * field order.
 */
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Nodal loads of one load case, one line each: node, three forces, three moments, group.
    /// </summary>
    public class ConLoadConverter : AbsNorbeviaConverter
    {
        public ConLoadConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList)
        {
            // Fields 0 to 6 are required (node, Fx, Fy, Fz, Mx, My, Mz), and a shorter line
            // throws. A missing eighth field gives an empty group.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            // A fixed en-US culture reads "." as the decimal point on any machine.
            CultureInfo culture = new CultureInfo("en-US");

            ConLoad load = new ConLoad(int.Parse(args[0], culture),
                double.Parse(args[1], culture), double.Parse(args[2], culture), double.Parse(args[3], culture),
                double.Parse(args[4], culture), double.Parse(args[5], culture), double.Parse(args[6], culture),
                args.Length > 7 ? args[7] : "");

            IJalnodexObject item = load;
            // The load is converted in place before AddData, so the pool holds converted values.
            ConvertUnit(ref item);
            AddData(load);
        }

        /// <summary>
        /// Writes a converted copy, so the pooled load keeps its values.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            ConLoad src = (ConLoad)item;
            IJalnodexObject copy = new ConLoad(src.nNodeK, src.dFx, src.dFy, src.dFz, src.dMx, src.dMy, src.dMz, src.strGroup);
            ConvertUnit(ref copy);
            ConLoad load = (ConLoad)copy;
            // The load is written with the same culture used to parse it, so decimals round-trip
            // with ".".
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}\n",
                load.nNodeK, load.dFx, load.dFy, load.dFz, load.dMx, load.dMy, load.dMz, load.strGroup);
        }

        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            ConLoad load = (ConLoad)data;
            CUnitConvert unitMgr = IUnitMgr.Instance().LoadUnitMgr;
            // The three translational components use the force conversion, and the three
            // rotational ones use the moment conversion.
            load.dFx = unitMgr.ConvertForce(load.dFx);
            load.dFy = unitMgr.ConvertForce(load.dFy);
            load.dFz = unitMgr.ConvertForce(load.dFz);
            load.dMx = unitMgr.ConvertMoment(load.dMx);
            load.dMy = unitMgr.ConvertMoment(load.dMy);
            load.dMz = unitMgr.ConvertMoment(load.dMz);
        }
    }
}
