/*
 * Reads and writes support lines; the six-flag text is kept as a string, and no unit conversion
 * takes place.
 */
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Supports, one line each: node, six 0/1 flags (Dx, Dy, Dz, Rx, Ry, Rz), group.
    /// </summary>
    public class ConstraintConverter : AbsNorbeviaConverter
    {
        public ConstraintConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            // Only the node number is parsed. Field 1 is stored verbatim, and a missing field 2
            // gives an empty group, so at least two fields are required.
            AddData(new Constraint(int.Parse(args[0], new CultureInfo("en-US")), args[1], args.Length > 2 ? args[2] : ""));
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            Constraint constraint = (Constraint)item;
            modelBuilder.AppendFormat("   {0}, {1}, {2}\n", constraint.nNodeK, constraint.strConst, constraint.strGroup);
        }
    }
}
