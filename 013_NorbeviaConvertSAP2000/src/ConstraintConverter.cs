using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// Converts the "JOINT RESTRAINT ASSIGNMENTS" table to supports (Constraint). strConst holds
    /// six '1'/'0' characters in the order U1 U2 U3 R1 R2 R3; the Constraint ID is its node ID.
    /// </summary>
    public class ConstraintConverter : AbsSAP2000Converter
    {
        private static readonly string[] s_Dofs = { "U1", "U2", "U3", "R1", "R2", "R3" };
        private bool bHadWriteHeader = false;

        protected override void ImportData(List<string> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                Dictionary<string, string> map = SplitAndTrimByS2KFormat(arrLine[i]);
                // Joints not read by the node converter are skipped.
                string strJoint = GetMapStringValueByStringKey("Joint", map);
                if (!m_NodeMap.ContainsKey(strJoint))
                    continue;

                int[] fix = new int[6];
                for (int k = 0; k < 6; k++)
                    fix[k] = GetMapStringValueByStringKey(s_Dofs[k], map) == "Yes" ? 1 : 0;
                Add(new Constraint(m_NodeMap[strJoint], fix[0], fix[1], fix[2], fix[3], fix[4], fix[5], ""));
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"JOINT RESTRAINT ASSIGNMENTS\"\r\n");
                bHadWriteHeader = true;
            }
            Constraint data = (Constraint)item;
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   Joint={0}", data.nNodeK);
            // Only '1' fixes a degree of freedom.
            for (int k = 0; k < 6; k++)
                modelBuilder.AppendFormat("   {0}={1}", s_Dofs[k], k < data.strConst.Length && data.strConst[k] == '1' ? "Yes" : "No");
            modelBuilder.Append("\r\n");
        }
    }
}
