/*
 * Converts frame end-release records between a two-line text form and FrameRLS objects. The first
 * line holds the element key, a YES/NO flag, the i-end flag string and six i-end values. The
 * second line holds the j-end flag string, six j-end values and the group name. When the flag is
 * set, the values are converted through the shared load unit manager on import and again, on a
 * copy, on export. Otherwise they pass through as read.
 */
using norbevia.convert.jalnodex.Service;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    public class FrameRLSConverter : AbsNorbeviaConverter
    {
        public FrameRLSConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }

        /// <summary>
        /// Every record is exactly two lines, so the arguments are not consulted.
        /// </summary>
        protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
        {
            return 2;
        }

        protected override void ImportData(StringCollection lineStrList)
        {
            string[] arrStr = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            int iElemK = int.Parse(arrStr[0], new CultureInfo("en-US"));
            bool bValue = ConvertTool.ParseBool(arrStr[1]);
            string strFlagi = arrStr[2];
            double dFxi = double.Parse(arrStr[3], new CultureInfo("en-US"));
            double dFyi = double.Parse(arrStr[4], new CultureInfo("en-US"));
            double dFzi = double.Parse(arrStr[5], new CultureInfo("en-US"));
            double dMxi = double.Parse(arrStr[6], new CultureInfo("en-US"));
            double dMyi = double.Parse(arrStr[7], new CultureInfo("en-US"));
            double dMzi = double.Parse(arrStr[8], new CultureInfo("en-US"));

            arrStr = ConvertTool.SplitAndTrim(lineStrList[1], ",");

            string strFlagj = arrStr[0];
            double dFxj = double.Parse(arrStr[1], new CultureInfo("en-US"));
            double dFyj = double.Parse(arrStr[2], new CultureInfo("en-US"));
            double dFzj = double.Parse(arrStr[3], new CultureInfo("en-US"));
            double dMxj = double.Parse(arrStr[4], new CultureInfo("en-US"));
            double dMyj = double.Parse(arrStr[5], new CultureInfo("en-US"));
            double dMzj = double.Parse(arrStr[6], new CultureInfo("en-US"));
            string strGroup = arrStr[7];
            
            FrameRLS frameRls = new FrameRLS(iElemK, bValue, strFlagi, dFxi, dFyi, dFzi,
                dMxi, dMyi, dMzi, strFlagj, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);

            IJalnodexObject unit = frameRls;

            // The values are converted in place on the new object before AddData stores it.
            ConvertUnit(ref unit);

            AddData(frameRls); 
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // ConvertUnit changes a copy, so the stored object keeps its values.
            FrameRLS src = (FrameRLS)item;
            item = new FrameRLS(src.iElemK, src.bValue, src.strFlagi, src.dFxi, src.dFyi, src.dFzi, src.dMxi, src.dMyi, src.dMzi,
                src.strFlagj, src.dFxj, src.dFyj, src.dFzj, src.dMxj, src.dMyj, src.dMzj, src.strGroup);
            ConvertUnit(ref item);
            FrameRLS frameRls = item as FrameRLS;

            // The flag is written back as YES or NO. The second line starts with twelve spaces in
            // place of the key and flag columns.
            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "   {0},  {1},  {2},  {3},  {4},  {5},  {6},  {7},  {8}\n",
                frameRls.iElemK, frameRls.bValue ? "YES" : "NO", frameRls.strFlagi,
                frameRls.dFxi, frameRls.dFyi, frameRls.dFzi,
                frameRls.dMxi, frameRls.dMyi, frameRls.dMzi);

            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "            {0},  {1},  {2},  {3},  {4},  {5},  {6},  {7}\n",
                frameRls.strFlagj, frameRls.dFxj, frameRls.dFyj, frameRls.dFzj,
                frameRls.dMxj, frameRls.dMyj, frameRls.dMzj, frameRls.strGroup);
        }

        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            FrameRLS frameRls = data as FrameRLS;
            // Only flagged records are converted; when bValue is false, all twelve values are left
            // exactly as given.
            if (frameRls.bValue)
            {
                // Moments take the length factor that forces don't.
                frameRls.dFxi = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFxi);
                frameRls.dFyi = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFyi);
                frameRls.dFzi = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFzi);
                frameRls.dFxj = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFxj);
                frameRls.dFyj = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFyj);
                frameRls.dFzj = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(frameRls.dFzj);

                frameRls.dMxi = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMxi);
                frameRls.dMyi = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMyi);
                frameRls.dMzi = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMzi);
                frameRls.dMxj = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMxj);
                frameRls.dMyj = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMyj);
                frameRls.dMzj = IUnitMgr.Instance().LoadUnitMgr.ConvertMoment(frameRls.dMzj);
            } 
        }

    }

}
