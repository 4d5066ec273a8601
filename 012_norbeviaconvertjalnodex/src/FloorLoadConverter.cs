/*
 * Converts floor-load assignment records between one comma-separated line and FloorLoad objects in
 * the base converter's pool. The distribution value in field 1 decides the layout. Values 1 and 2
 * carry angle and secondary-beam fields before the direction; other values go straight to
 * direction, projection, description and group. Both layouts end with a list of integer keys that
 * runs to the end of the line.
 */
using norbevia.convert.jalnodex.Service;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using norbevia.convert.Util;

namespace norbevia.convert.jalnodex
{
    public class FloorLoadConverter : AbsNorbeviaConverter
    {
        public FloorLoadConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] arrStr = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            FloorLoad floor = new FloorLoad();

            floor.strName = arrStr[0];
            floor.iDist = int.Parse(arrStr[1], new CultureInfo("en-US"));

            // Layout for distribution 1 or 2: fields 2 to 8 and field 11 are read, fields 9 and 10
            // are skipped, and keys start at field 12.
            if (floor.iDist == 1 || floor.iDist == 2)
            {
                floor.dAngle = double.Parse(arrStr[2], new CultureInfo("en-US"));
                floor.iSBeam = int.Parse(arrStr[3], new CultureInfo("en-US"));
                floor.dSbang = double.Parse(arrStr[4], new CultureInfo("en-US"));
                floor.dSbuw = double.Parse(arrStr[5], new CultureInfo("en-US"));
                floor.strDir = arrStr[6];
                floor.bProj = ConvertTool.ParseBool(arrStr[7]);
                floor.strDesc = arrStr[8];
                floor.strGroup = arrStr[11];

                // The key count is whatever follows field 11, so a 15-field line gives 3 keys from
                // fields 12, 13 and 14.
                floor.lstKey = new int[arrStr.Length - 12];
                for (int i = 0; i < floor.lstKey.Length; i++)
                {
                    floor.lstKey[i] = int.Parse(arrStr[i + 12], new CultureInfo("en-US"));
                }
            }
            else
            {
                // Any other distribution value uses the short layout, with keys from field 6
                // onward; a 9-field line gives keys from fields 6, 7 and 8.
                floor.strDir = arrStr[2];
                floor.bProj = ConvertTool.ParseBool(arrStr[3]);
                floor.strDesc = arrStr[4];
                floor.strGroup = arrStr[5];

                floor.lstKey = new int[arrStr.Length - 6];
                for (int i = 0; i < floor.lstKey.Length; i++)
                {
                    floor.lstKey[i] = int.Parse(arrStr[i + 6], new CultureInfo("en-US"));
                }
            }

            // A record without any keys is dropped rather than stored.
            if (floor.lstKey.Length != 0)
            {
                AddData(floor);
            } 
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            FloorLoad floor = item as FloorLoad;
            string strContext = string.Format("{0}, {1}, ",
                floor.strName, floor.iDist);

            if (floor.iDist == 1 || floor.iDist == 2)
            {
                // Fields 9 and 10 are always written as NO, since import skipped them and kept no
                // value.
                strContext += string.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9},",
                    floor.dAngle, floor.iSBeam, floor.dSbang, floor.dSbuw, floor.strDir,
                    ConvertTool.BoolString(floor.bProj), floor.strDesc, "NO", "NO", floor.strGroup);
            }
            else if (floor.iDist == 3 || floor.iDist == 4)
            {
                strContext += string.Format("{0}, {1}, {2}, {3}, ",
                    floor.strDir, ConvertTool.BoolString(floor.bProj), floor.strDesc, floor.strGroup);
            }
            else
            {
                // Distribution values other than 1 to 4 write no line at all.
                return;
            }

            // The key list follows the trailing separator already written by either branch, and
            // the newline closes the record.
            strContext += ConvertTool.MakeIntsString(floor.lstKey);
            strContext += "\n";

            modelBuilder.Append(strContext);
        }
    }

}
