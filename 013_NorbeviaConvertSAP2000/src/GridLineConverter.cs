/*
 * Turns S2K grid-line rows into one GridLine object and writes such objects back out as S2K
 * tables. ImportData passes every row to ReadData, which converts each XRYZCoord value and sorts
 * it into the x or y list by AxisDir. The GridLine is stored only when either list is non-empty.
 * Before the first item an instance exports, ExportData prints the degree-of-freedom,
 * coordinate-system and grid-line table headers; after that it writes one row per stored
 * coordinate.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia;
using System.Globalization;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using BELSAZO.Common;
using System.Collections;

namespace Norbevia.Convert.SAP2000
{
    public class GridLineConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Set once the headers are written, so later items exported through the same instance add
        /// only grid rows.
        /// </summary>
        private  bool bHadWriteHeader = false;
        protected override void ImportData(List<string> arrLine)
        {
            GridLine aData = new GridLine();
            // The ID is one past the current stored count, so the first import on an empty
            // converter gets ID 1.
            aData.ID = GetCount() + 1;
            for (int i = 0; i < arrLine.Count; i++)
            {
                string strText = arrLine[i];
                ReadData(strText, ref aData.xlist, ref aData.ylist);
            }

            if (aData.xlist.Count > 0)
            {
                aData.bX = true;
            }
            if (aData.ylist.Count > 0)
            {

                aData.bY = true;
            }

            if (aData.bX || aData.bY )
            {
                Add(aData);
            }
        }
        /// <summary>
        /// Rows without an XRYZCoord field are skipped. A row that has one must also carry AxisDir,
        /// because that key is read without a check. A value whose AxisDir is anything other than
        /// exactly "X" or "Y" is dropped.
        /// </summary>
        private void ReadData(string strText, ref ArrayList xlist, ref ArrayList ylist)
        {
            Dictionary<string, string> DctData = SplitAndTrimByS2KFormat(strText);
            if (!DctData.ContainsKey("XRYZCoord"))
            {
                return;
            }

            double data = ConvertTool.ParseDouble(DctData["XRYZCoord"]);
            // Converts with whatever units UnitConvert.ImportData last passed to
            // GeomUnitMgr.Initial.
            data = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data);

            if (DctData["AxisDir"] == "X")
            {
                xlist.Add(data);                
            }
            if (DctData["AxisDir"] == "Y")
            {
                ylist.Add(data);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
           if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"ACTIVE DEGREES OF FREEDOM\"" + "\r\n");
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "   UX=Yes   UY=Yes   UZ=Yes   RX=Yes   RY=Yes   RZ=Yes" + "\r\n\r\n");

                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"COORDINATE SYSTEMS\"" + "\r\n");
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "   Name=GLOBAL   Type=Cartesian   X=0   Y=0   Z=0   AboutZ=0   AboutY=0   AboutX=0" + "\r\n\r\n");
 
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"GRID LINES\"" + "\r\n");
                bHadWriteHeader = true;
            }
           // The bubble size is 1, or 1000 when the target length unit is mm in any letter case.
           int nBubbleSize = 1;
           if (IUnitMgr.Instance().GeomUnitMgr.DesUnit_Length.ToUpper() == "MM")
               nBubbleSize = 1000;

            GridLine aData = (GridLine)item;
            for (int j = 0; j < aData.xlist.Count; j++)
            {
                // Grid IDs come from list position, not from the imported file: the first x value
                // becomes X1 and the second X2, and y values likewise start at Y1.
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "   CoordSys=GLOBAL   AxisDir=X   GridID={0}   XRYZCoord={1}   LineType=Primary   LineColor=Gray8Dark   Visible=Yes   BubbleLoc=Start   AllVisible=Yes   BubbleSize={2}" + "\r\n", "X" + (j+1), aData.xlist[j], nBubbleSize); 
            }
            for (int m = 0; m < aData.ylist.Count; m++)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "   CoordSys=GLOBAL   AxisDir=Y   GridID={0}   XRYZCoord={1}   LineType=Primary   LineColor=Gray8Dark   Visible=Yes   BubbleLoc=Start   AllVisible=Yes   BubbleSize={2}" + "\r\n", "Y" + (m+1), aData.ylist[m], nBubbleSize);
            }
        }
    }
}
