using System;
using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;

namespace Norbevia.Convert.SAP2000
{
    /// <summary>
    /// SAP2000 컨버터 클래스.
    /// </summary>
    public class AreaLoadConverter : AbsSAP2000Converter
    {
        // 잠시쓰는 것 (S2K->GEN은 PLATE만 나오므로..)
        private int m_nCurCount = 0;

        /// <summary>
        /// Each output table is gathered in its own buffer during export and written out only when
        /// the last item has been processed.
        /// </summary>
        private StringBuilder m_sUniform = new StringBuilder();
        private StringBuilder m_sUniformToFrame = new StringBuilder();
        private StringBuilder m_sPressure = new StringBuilder();

        //        ASSIGN MULTI PATTERN
        //'  Joint     Num  Pattern            Value
        //   1            2  PATTERN-1        1.250 
        //   1            2  PATTERN-2        0.900 
        //   1            3  PATTERN-1        1.500 
        //   1            3  PATTERN-2        1.500 

        // key = 1 (Joint)
        // key = PATTERN-1 (Pattern), Value=1.25
        Dictionary<string, Dictionary<string, double>> m_JointPattenAssin = new Dictionary<string,Dictionary<string,double>>();

        /// <summary>
        /// With no pattern table at all, every joint gets factor 1.0. Once any row is loaded,
        /// joints or patterns that are not listed get 0.0.
        /// </summary>
        public double GetJointAssinVal(string strNode, string strPattern)
        {
            if (m_JointPattenAssin == null || m_JointPattenAssin.Count == 0)
                return 1.0;

            if (m_JointPattenAssin.ContainsKey(strNode) == false)
                return 0.0;

            if (m_JointPattenAssin[strNode].ContainsKey(strPattern) == false)
                return 0.0;

            return m_JointPattenAssin[strNode][strPattern];
        }

        protected override void ImportData(List<string> arrLine)
        {
            // The pattern command fills only the joint-pattern map and creates no load objects.
            if (Command == EConventCmd.JointPattenAssin)
            {
                ReadLoadPattern(arrLine);
                return;
            }

            FloorLoad CurAreaLoad = null;

            for (int i = 0; i < arrLine.Count; i++)
            {
                string strText = arrLine[i];
                if (Command == EConventCmd.AreaGravityLoad)
                    ReadGravityLoadData(ref CurAreaLoad, strText);
                else if (Command == EConventCmd.AreaUniformLoad)
                    ReadUniformLoadData(ref CurAreaLoad, strText);
                else if (Command == EConventCmd.AreaUniformToFrameLoad)
                    ReadUniformToFrameLoadData(ref CurAreaLoad, strText);
                else if (Command == EConventCmd.AreaPressureLoad)
                    ReadPressureLoadData(ref CurAreaLoad, strText);

                // The reader leaves the last load set, so the check is mainly against an
                // unrecognised Command. Units are converted before adding.
                if (CurAreaLoad != null)
                {
                    this.UnitConvert(ref CurAreaLoad);
                    ((IJalnodexObject)CurAreaLoad).ID = Count + 1;
                    // The ID is Count+1, so with the duplicate-ID check in Add each line gets a
                    // fresh sequential ID. This holds only if nothing else has added IDs above
                    // Count.
                    Add(CurAreaLoad);
                }
            }
        }
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // 처음꺼면, 제목을 붙여 준다.
            m_nCurCount++;
            // The header rows are written on the first call only. The counter is never reset, so a
            // second export on the same instance adds no headers and never flushes.
            if (m_nCurCount == 1)
            {
                m_sUniform.AppendFormat(new System.Globalization.CultureInfo("en-US"), "TABLE:  \"AREA LOADS - UNIFORM\"\r\n");
                m_sUniformToFrame.AppendFormat(new System.Globalization.CultureInfo("en-US"), "TABLE:  \"AREA LOADS - UNIFORM TO FRAME\"\r\n");
                m_sPressure.AppendFormat(new System.Globalization.CultureInfo("en-US"), "TABLE:  \"AREA LOADS - SURFACE PRESSURE\"\r\n");
            }
            FloorLoad uLoad = (FloorLoad)item;

            string strCoordSys = "GLOBAL";
            if(uLoad.strDir.Contains("L"))
                strCoordSys = "Local";
            // The last character of the direction is the axis letter, for example "LZ" gives "Z".
            // A direction containing L is written as the Local coordinate system.
            string strDir = uLoad.strDir.Substring(uLoad.strDir.Length - 1);
            // UNIFORM, UNIFORM_TO_FRAME
            if (uLoad.iDist < 5)
            {
                // Load-to-frame items are found by their four-node key list, while the other loads
                // use only the first key as an element ID. An area number of 0 or less skips the
                // row.
                int areaNo = SAP2000Service.GetElementMgr().GetAreaNoBy4NodeK(ref uLoad.lstKey);
                if (areaNo > 0)
                {
                    string strDistType= "\"One way\"";
                    if (uLoad.iDist == 2)
                        strDistType = "\"Two way\"";
                    m_sUniformToFrame.AppendFormat(new System.Globalization.CultureInfo("en-US"),
                        "   Area={0}   LoadPat={1}   CoordSys={2}   Dir={3}   UnifLoad={4}   DistType={5}\r\n",
                        areaNo, uLoad.strGroup, strCoordSys, strDir, uLoad.dAngle, strDistType);
                }
            }
            else
            {
                int areaNo = SAP2000Service.GetElementMgr().GetNoById(uLoad.lstKey[0]);
                if (areaNo > 0)
                {
                    if (uLoad.iDist == 5)
                    {   // Uniform Load
                        m_sUniform.AppendFormat(new System.Globalization.CultureInfo("en-US"),
                            "   Area={0}   LoadPat={1}   CoordSys={2}   Dir={3}   UnifLoad={4}\r\n",
                            areaNo, uLoad.strGroup, strCoordSys, strDir, uLoad.dAngle);
                    }
                    else
                    {   // Pressure
                        m_sPressure.AppendFormat(new System.Globalization.CultureInfo("en-US"),
                            "   Area={0}   LoadPat={1}   Face={2}   Pressure={3}   JtPattern=None\r\n",
                            areaNo, uLoad.strGroup, uLoad.iDist - 5, uLoad.dAngle);
                    }
                }
            }

            // The buffers are written only when the running counter reaches Count, so every item
            // must pass through ExportData exactly once per export.
            if (m_nCurCount == this.Count)
            {
                modelBuilder.Append(m_sUniform);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sUniformToFrame);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sPressure);
            }
        }

        private void ReadGravityLoadData(ref FloorLoad CurAreaLoad, string strText)
        {
            //  'Sec fore grav load data
            //  TABLE:  "AREA LOADS - UNIFORM"
            //     Area=5   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=1
            //  TABLE:  "AREA LOADS - UNIFORM"

            Dictionary<string, string> mapData = SplitAndTrimByS2KFormat(strText);

            CurAreaLoad = new FloorLoad();

            //--------------------------------------------------
            CurAreaLoad.iDist = 5;
            

            // Only the first key slot is filled, so lstKey must already exist and hold at least
            // one element.
            CurAreaLoad.lstKey[0] = SAP2000Service.GetElementMgr().GetIDByGroupName("Area", GetMapStringValueByStringKey("Area", mapData));
            // Indexing throws KeyNotFoundException when LoadPat is missing; the Get helpers
            // tolerate missing keys but direct indexing does not.
            CurAreaLoad.strGroup = mapData["LoadPat"];
            // Axes are checked in order X, Y, Z and each overwrites the last, so when several
            // multipliers are non-zero the Z value wins.
            if (GetMapDoubleValueByStringKey("MultiplierX", mapData) != 0.0)
            {
                CurAreaLoad.strDir = "GX";
                if (mapData["CoordSys"] != "GLOBAL")
                    CurAreaLoad.strDir = "LX";

                CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("MultiplierX", mapData);
            }
            if (GetMapDoubleValueByStringKey("MultiplierY", mapData) != 0.0)
            {
                CurAreaLoad.strDir = "GY";
                if (mapData["CoordSys"] != "GLOBAL")
                    CurAreaLoad.strDir = "LY";

                CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("MultiplierY", mapData);

            }
            if (GetMapDoubleValueByStringKey("MultiplierZ", mapData) != 0.0)
            {
                CurAreaLoad.strDir = "GZ";
                if (mapData["CoordSys"] != "GLOBAL")
                    CurAreaLoad.strDir = "LZ";

                CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("MultiplierZ", mapData);

            }
        }
        
        private void ReadUniformLoadData(ref FloorLoad CurAreaLoad, string strText)
        {
            //      TABLE:  "AREA LOADS - UNIFORM"
            //   Area=3   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2
            //   Area=4   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=40   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=41   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=13   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=10   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=11   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=9   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=7   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=6   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=42   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=43   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5
            //   Area=44   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5

            Dictionary<string, string> mapData = SplitAndTrimByS2KFormat(strText);

            CurAreaLoad = new FloorLoad();

            CurAreaLoad.iDist = 5;


            CurAreaLoad.lstKey[0] = SAP2000Service.GetElementMgr().GetIDByGroupName("Area", GetMapStringValueByStringKey("Area", mapData));
            CurAreaLoad.strGroup = mapData["LoadPat"];

            CurAreaLoad.strDir = "G";
            if (mapData["CoordSys"] != "GLOBAL")
                CurAreaLoad.strDir = "L";
            // "X" or "1" gives X and "Y" or "2" gives Y, as for line loads; Gravity and every other
            // value give Z. Gravity points down, -Z.
            if (mapData["Dir"] == "X" || mapData["Dir"] == "1")
                CurAreaLoad.strDir += "X";
            else if (mapData["Dir"] == "Y" || mapData["Dir"] == "2")
                CurAreaLoad.strDir += "Y";
            else
                CurAreaLoad.strDir += "Z";

            CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("UnifLoad", mapData) * (mapData["Dir"] == "Gravity" ? -1 : 1);
        }

        private void ReadUniformToFrameLoadData(ref FloorLoad CurAreaLoad, string strText)
        {
            //    TABLE:  "AREA LOADS - UNIFORM TO FRAME"
            //   Area=3   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2   DistType="One way"
            //   Area=3   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2   DistType="Two way"
            //   Area=4   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5   DistType="One way"
            //   Area=4   LoadPat=DEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=2.5   DistType="Two way"
            //   Area=43   LoadPat=ZDEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=ZDEAD   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=Zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=Zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=zzdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=zzdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=zdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            //   Area=43   LoadPat=Zzdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="One way"
            //   Area=43   LoadPat=Zzdead   CoordSys=GLOBAL   Dir=Gravity   UnifLoad=0   DistType="Two way"
            Dictionary<string, string> mapData = SplitAndTrimByS2KFormat(strText);

            CurAreaLoad = new FloorLoad();
            //--------------------------------------------------
            CurAreaLoad.lstKey[0] = SAP2000Service.GetElementMgr().GetIDByGroupName("Area", GetMapStringValueByStringKey("Area", mapData));


            CurAreaLoad.strGroup = mapData["LoadPat"];
            
            // Any text other than "One way" is taken as two way, iDist 2.
            CurAreaLoad.iDist = mapData["DistType"].Contains("One way") ? 1 : 2;
            

            CurAreaLoad.strDir = "G";
            if (mapData["CoordSys"] != "GLOBAL")
                CurAreaLoad.strDir = "L";
            if (mapData["Dir"] == "X" || mapData["Dir"] == "1")
                CurAreaLoad.strDir += "X";
            else if (mapData["Dir"] == "Y" || mapData["Dir"] == "2")
                CurAreaLoad.strDir += "Y";
            else
                CurAreaLoad.strDir += "Z";
            
            CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("UnifLoad", mapData) * (mapData["Dir"] == "Gravity" ? -1 : 1);
        }

        private void ReadPressureLoadData(ref FloorLoad CurAreaLoad, string strText)
        {
            //  'Sec for surface pressure
            //  TABLE:  "AREA LOADS - SURFACE PRESSURE"
            //     Area=3   LoadPat=DEAD   Face=1   Pressure=1   JtPattern=None
            //     Area=184   LoadPat=DEAD   Face=1   Pressure=1   JtPattern=None
            //     Area=184   LoadPat=DEAD   Face=1   Pressure=1   JtPattern=PATTERN-1
            //     Area=325   LoadPat=DEAD   Face=1   Pressure=1.25   JtPattern=PATTERN-1
            //     Area=325   LoadPat=DEAD   Face=1   Pressure=1.125   JtPattern=PATTERN-2
            //  TABLE:  "AREA LOADS - SURFACE PRESSURE"

            Dictionary<string, string> mapData = SplitAndTrimByS2KFormat(strText);

            CurAreaLoad = new FloorLoad();
            //--------------------------------------------------
            CurAreaLoad.lstKey[0]= SAP2000Service.GetElementMgr().GetIDByGroupName("Area", GetMapStringValueByStringKey("Area", mapData));

            CurAreaLoad.strGroup = mapData["LoadPat"];
            CurAreaLoad.strDesc = mapData["JtPattern"];

            CurAreaLoad.dAngle = GetMapDoubleValueByStringKey("Pressure", mapData);
            // Named faces become uniform loads (iDist 5) along local Z. Numbered faces become
            // iDist = Face + 5, for example Face=1 gives 6.
            if (mapData["Face"] == "Top" || mapData["Face"] == "Bottom")
            {
                CurAreaLoad.iDist = 5;
                CurAreaLoad.strDir = "LZ";
                if (mapData["Face"] == "Top") // GEN의 경우 아래방향이 바닥판 Upper Surface... 방향이 반대임..
                    CurAreaLoad.dAngle *= -1;
            }
            else
            {
                // A non-numeric face other than Top or Bottom parses to 0 and gives iDist 5, so it
                // is treated as uniform.
                CurAreaLoad.iDist = GetMapIntValueByStringKey("Face", mapData) + 5;
                CurAreaLoad.strDir = "G";
                // Pressure rows as shown carry no CoordSys or Dir; a row without CoordSys is taken
                // as local, normal to the face.
                if (GetMapStringValueByStringKey("CoordSys", mapData) != "GLOBAL")
                    CurAreaLoad.strDir = "L";
                if (GetMapStringValueByStringKey("Dir", mapData) != "Gravity")
                    CurAreaLoad.strDir += "Z";
                else
                    CurAreaLoad.strDir += "Z";
            }
        }

        private void UnitConvert(ref FloorLoad data)
        {
            data.dSbang = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dSbang);
            data.dSbuw = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dSbuw);
            // iDist 5 or less is a uniform load, and values above 5 are a surface pressure on a
            // numbered face. Both are force per area, so both are converted as a pressure.
            if (data.iDist <= 5)
            {   // Press
                data.dAngle = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dAngle);
            }
            else
            {   // Surface Pressure
                data.dAngle = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(data.dAngle);
            }
        }

        private void ReadLoadPattern(List<string> arrLine)
        {
            //TABLE:  "JOINT PATTERN ASSIGNS"
            //'  Joint     Num  Pattern            Value
            //   1            2  PATTERN-1        1.250 
            //   1            2  PATTERN-2        0.900 
            //   1            3  PATTERN-1        1.500 
            //   1            3  PATTERN-2        1.500 
            //   1            4  PATTERN-1        1.500 
            //   1            4  PATTERN-2        1.500 
            //   1            5  PATTERN-1        1.250 
            //   1            5  PATTERN-2        0.900 
            //'  Joint     Num  Pattern            Value


            for (int i = 0; i < arrLine.Count; i++)
            {
                string strText = arrLine[i];

                Dictionary<string, string> mapData = SplitAndTrimByS2KFormat(strText);

                // Rows without a Joint, Pattern or Value key throw here; the empty checks only
                // handle keys that are present but blank.
                string strNode = mapData["Joint"];
                if (string.IsNullOrEmpty(strNode))
                    continue;

                string strPattern = mapData["Pattern"];
                if (string.IsNullOrEmpty(strPattern))
                    continue;

                double dVal = 0.0;
                // Rows whose value is not numeric are skipped instead of being stored as 0. The file
                // writes a dot for the decimal point, whatever the machine's culture.
                if (double.TryParse(mapData["Value"], System.Globalization.NumberStyles.Float, new System.Globalization.CultureInfo("en-US"), out dVal) == false)
                {
                    continue;
                }

                // Pattern factors go through the same pressure-unit conversion as load values.
                dVal = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(dVal);

                if (m_JointPattenAssin.ContainsKey(strNode) == false)
                {
                    m_JointPattenAssin.Add(strNode, new Dictionary<string,double>());
                }

                // For the same joint and pattern, the first row wins and later rows, such as other
                // Num entries, are ignored.
                if (m_JointPattenAssin[strNode].ContainsKey(strPattern) == false)
                {
                    // dVal= (Factor of Weight Pattern) * (Load Pattern-2 Value)
                    m_JointPattenAssin[strNode].Add(strPattern, dVal);
                }
            }
        }
    }
}
