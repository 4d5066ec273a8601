/*
 * Imports each joint force row as a ConLoad on the node that the joint maps to, converting forces
 * and moments through the geometry unit manager. It writes the stored loads back as rows in the
 * global coordinate system.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// Converts the "JOINT LOADS - FORCE" table to nodal loads (ConLoad), one per row; the load
    /// pattern name is kept in strGroup.
    /// </summary>
    public class PointLoadConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Set on the first exported row and never cleared, so the header is written once per
        /// instance.
        /// </summary>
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

                ConLoad load = new ConLoad(m_NodeMap[strJoint],
                    GetMapDoubleValueByStringKey("F1", map), GetMapDoubleValueByStringKey("F2", map), GetMapDoubleValueByStringKey("F3", map),
                    GetMapDoubleValueByStringKey("M1", map), GetMapDoubleValueByStringKey("M2", map), GetMapDoubleValueByStringKey("M3", map),
                    GetMapStringValueByStringKey("LoadPat", map));
                // Conversion runs before the load is stored, so the pool holds converted values,
                // and ExportData writes them as stored.
                UnitConvert(ref load);
                // IDs follow the count of loads already added, so skipped joints leave no gaps.
                load.ID = Count + 1;
                Add(load);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"JOINT LOADS - FORCE\"\r\n");
                bHadWriteHeader = true;
            }
            ConLoad data = (ConLoad)item;
            // CoordSys is always written as GLOBAL, and the import reads no coordinate system
            // field.
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   Joint={0}   LoadPat=\"{1}\"   CoordSys=GLOBAL   F1={2}   F2={3}   F3={4}   M1={5}   M2={6}   M3={7}\r\n",
                data.nNodeK, data.strGroup, data.dFx, data.dFy, data.dFz, data.dMx, data.dMy, data.dMz);
        }

        /// <summary>
        /// Forces go through ConvertForce and moments through ConvertMoment, one component at a
        /// time.
        /// </summary>
        private void UnitConvert(ref ConLoad data)
        {
            data.dFx = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFx);
            data.dFy = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFy);
            data.dFz = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFz);
            data.dMx = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMx);
            data.dMy = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMy);
            data.dMz = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMz);
        }
    }
}
