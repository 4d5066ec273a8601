/*
 * Turns pressure rows into one Pressure object per listed element and writes stored pressures back
 * out as text rows. ImportData splits the first line on commas and expands the element list in
 * field 0. It reads the remaining fields at positions that depend on the element type (PLATE with
 * FACE or EDGE, PLANE or SOLID), then stores a unit-converted copy for each element. ExportData
 * converts a copy of each stored pressure and writes the fields in the same order ImportData reads
 * them. ConvertUnit picks the conversion by element type and load type and changes only the load
 * magnitudes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using System.Collections.Specialized;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 압력의 임포트 익스포트
    /// </summary>
    public class PressureConverter : AbsNorbeviaConverter
    {
        /// <summary>
        /// Element ID lists keyed by int, supplied through SetContainElemKeys. It starts empty and
        /// is emptied by Clear.
        /// </summary>
        private Dictionary<int, List<int>> containElemKeys;

        /// <summary>
        /// 생성자
        /// </summary>
        /// <param name="commmand">커맨드</param>
        /// <param name="desciption">설명용</param>
        /// <param name="expression">표현식</param>
        public PressureConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {
            // Starts with an empty dictionary so that Clear works even if SetContainElemKeys was
            // never called.
            this.containElemKeys = new Dictionary<int, List<int>>();
        }

        /// <summary>
        /// 데이터 초기화
        /// </summary>
        public override void Clear()
        {
            // Empties whichever dictionary is currently held. After SetContainElemKeys, that is
            // the caller's own object, so the caller sees it emptied too.
            this.containElemKeys.Clear();
            base.Clear();
        }

        /// <summary>
        /// 텍스트변환전에 압력의 정보를 수정하기 위해서 선행조건으로 재료, 단면 스트링과 그것을 사용하는 요소 아이디의 리스트를 받아야한다.
        /// </summary>
        /// <param name="containElemKeys"></param>
        public void SetContainElemKeys(Dictionary<int, List<int>> containElemKeys)
        {
            // Keeps the caller's reference rather than a copy. A null argument would make a later
            // Clear throw.
            this.containElemKeys = containElemKeys;
        }
        /// <summary>
        /// 입력된 구절을 레퍼런스로 전달된 타입에 맞는 오브젝트로 바꾸는 역할
        /// </summary>
        /// <param name="lineStrList">임포트할 데이터 구절,  </param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // Only the first line of lineStrList is read. Each branch indexes up to its full field
            // count, so a shorter row throws IndexOutOfRangeException.
            string[] values = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            //ELEM WITH 00001 TO 00524 or ELEM WITH MAT=1 and PRO=1
            List<int> lstElemK = MathTool.GetListByString(values[0]);


            // One template object is filled here and then copied for each element below, so every
            // element receives the same values.
            Pressure pressure = new Pressure();
            pressure.strCmd = values[1];
            pressure.strEtyp = values[2];
            if (pressure.strEtyp == "PLATE")
            {
                pressure.strLType = values[3]; //TYPE에 들어갈 내용
                // FACE layout: 3 load type, 4 direction, 5–7 Vx/Vy/Vz, 8 projection flag, 9 PU,
                // 10–13 P1–P4, 14 group.
                if (pressure.strLType == "FACE")    //압력
                {
                    pressure.strDir = values[4];
                    pressure.dVx = double.Parse(values[5].ToString(), new CultureInfo("en-US"));
                    pressure.dVy = double.Parse(values[6].ToString(), new CultureInfo("en-US"));
                    pressure.dVz = double.Parse(values[7].ToString(), new CultureInfo("en-US"));
                    pressure.bProj = ConvertTool.ParseBool(values[8]);
                    pressure.dPU = double.Parse(values[9].ToString(), new CultureInfo("en-US"));
                    pressure.dP1 = double.Parse(values[10].ToString(), new CultureInfo("en-US"));
                    pressure.dP2 = double.Parse(values[11].ToString(), new CultureInfo("en-US"));
                    pressure.dP3 = double.Parse(values[12].ToString(), new CultureInfo("en-US"));
                    pressure.dP4 = double.Parse(values[13].ToString(), new CultureInfo("en-US"));
                    pressure.strGroup = values[14];
                }
                else if (pressure.strLType == "EDGE")
                {
                    // EDGE layout: 4 edge number, 5 direction, 6–8 Vx/Vy/Vz, 9 PU, 10–11 P1–P2, 12
                    // group. No projection flag and no P3/P4 are read.
                    pressure.nEdge = int.Parse(values[4].ToString(), new CultureInfo("en-US"));
                    pressure.strDir = values[5];
                    pressure.dVx = double.Parse(values[6].ToString(), new CultureInfo("en-US"));
                    pressure.dVy = double.Parse(values[7].ToString(), new CultureInfo("en-US"));
                    pressure.dVz = double.Parse(values[8].ToString(), new CultureInfo("en-US"));

                    pressure.dPU = double.Parse(values[9].ToString(), new CultureInfo("en-US"));
                    pressure.dP1 = double.Parse(values[10].ToString(), new CultureInfo("en-US"));
                    pressure.dP2 = double.Parse(values[11].ToString(), new CultureInfo("en-US"));

                    pressure.strGroup = values[12];
                }
                else
                {
                    // A PLATE row with any other load type is dropped, because the method returns
                    // before anything is added.
                    return;
                }
            }
            else if (pressure.strEtyp == "PLANE")
            {
                // PLANE rows have no load-type field, so the edge number sits at index 3: 4
                // direction, 5–7 Vx/Vy/Vz, 8 PU, 9–10 P1–P2, 11 group.
                pressure.nEdge = int.Parse(values[3].ToString(), new CultureInfo("en-US"));
                pressure.strDir = values[4];
                pressure.dVx = double.Parse(values[5].ToString(), new CultureInfo("en-US"));
                pressure.dVy = double.Parse(values[6].ToString(), new CultureInfo("en-US"));
                pressure.dVz = double.Parse(values[7].ToString(), new CultureInfo("en-US"));

                pressure.dPU = double.Parse(values[8].ToString(), new CultureInfo("en-US"));
                pressure.dP1 = double.Parse(values[9].ToString(), new CultureInfo("en-US"));
                pressure.dP2 = double.Parse(values[10].ToString(), new CultureInfo("en-US"));

                pressure.strGroup = values[11];
            }
            else if (pressure.strEtyp == "SOLID")
            {
                // SOLID uses the same 15-field layout as PLATE FACE, with the edge number where
                // FACE has its load type.
                pressure.nEdge = int.Parse(values[3].ToString(), new CultureInfo("en-US"));
                pressure.strDir = values[4];
                pressure.dVx = double.Parse(values[5].ToString(), new CultureInfo("en-US"));
                pressure.dVy = double.Parse(values[6].ToString(), new CultureInfo("en-US"));
                pressure.dVz = double.Parse(values[7].ToString(), new CultureInfo("en-US"));
                pressure.bProj = ConvertTool.ParseBool(values[8]);
                pressure.dPU = double.Parse(values[9].ToString(), new CultureInfo("en-US"));
                pressure.dP1 = double.Parse(values[10].ToString(), new CultureInfo("en-US"));
                pressure.dP2 = double.Parse(values[11].ToString(), new CultureInfo("en-US"));
                pressure.dP3 = double.Parse(values[12].ToString(), new CultureInfo("en-US"));
                pressure.dP4 = double.Parse(values[13].ToString(), new CultureInfo("en-US"));

                pressure.strGroup = values[14];
            }

            // An element type other than PLATE, PLANE or SOLID matches no branch, so pressures are
            // still added here carrying only strCmd and strEtyp. Example: an element list that
            // expands to 5, 6, 7 yields three Pressures that differ only in nElemK. An empty list
            // adds nothing.
            foreach (int i in lstElemK)
            {
                // Each element gets its own object, which ConvertUnit changes and AddData stores
                // independently of the template.
                Pressure elemPressure = new Pressure(pressure);
                elemPressure.nElemK = i;
                IJalnodexObject tmpPressure = elemPressure;
                ConvertUnit(ref tmpPressure);

                this.AddData(elemPressure);
            }
        }
        /// <summary>
        /// 액티브 모델에 들어있는 내용을 지정된 스트링빌더의 내용으로 저장
        /// </summary>
        /// <param name="modelBuilder">현재 모델의 저장된 내용</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // Converts a copy before it is formatted, in the same way as NodeConverter.ExportData.
            item = new Pressure((Pressure)item);
            // Runs the same routine ImportData uses, so the result depends on IUnitMgr's settings
            // at export time.
            ConvertUnit(ref item);

            Pressure pressure = (Pressure)item;
            // Every row starts with the element ID, command and element type, matching fields 0–2
            // read by ImportData.
            string pressureStr = pressure.nElemK + ",";
            pressureStr += (pressure.strCmd + ", " + pressure.strEtyp + ",");
            if (pressure.strEtyp == "PLATE")
            {
                if (pressure.strLType == "FACE")
                {
                    // Writes the load type, then the remaining FACE fields in ImportData's order,
                    // with en-US formatting so decimals use a point.
                    pressureStr += String.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}\n",
                        pressure.strLType, pressure.strDir, pressure.dVx, pressure.dVy, pressure.dVz,
                        ConvertTool.BoolString(pressure.bProj),
                        pressure.dPU, pressure.dP1, pressure.dP2, pressure.dP3, pressure.dP4, pressure.strGroup);
                }
                else if (pressure.strLType == "EDGE")
                {
                    // The same order as ImportData's EDGE branch, with no projection flag and no
                    // P3/P4.
                    pressureStr += String.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}\n",
                        pressure.strLType, pressure.nEdge, pressure.strDir, pressure.dVx, pressure.dVy, pressure.dVz,
                        pressure.dPU, pressure.dP1, pressure.dP2, pressure.strGroup);
                }
                else
                {
                    // Other PLATE load types return before Append, leaving modelBuilder unchanged.
                    return;
                }
            }
            else if (pressure.strEtyp == "PLANE")
            {
                // PLANE and SOLID rows carry no load-type text, so the edge number follows the
                // element type directly, where ImportData expects it at index 3.
                pressureStr += String.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}\n",
                        pressure.nEdge, pressure.strDir, pressure.dVx, pressure.dVy, pressure.dVz,
                        pressure.dPU, pressure.dP1, pressure.dP2, pressure.strGroup);
            }
            else if (pressure.strEtyp == "SOLID")
            {
                pressureStr += String.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}\n",
                        pressure.nEdge, pressure.strDir, pressure.dVx, pressure.dVy, pressure.dVz,
                        ConvertTool.BoolString(pressure.bProj),
                        pressure.dPU, pressure.dP1, pressure.dP2, pressure.dP3, pressure.dP4, pressure.strGroup);
            }
            else
            {
                // Unknown element types, such as those ImportData stores with only command and
                // type, produce no row.
                return;
            }
            // The row is appended only after it is fully built, so an early return never leaves a
            // partial row.
            modelBuilder.Append(pressureStr);
        }

        /// <summary>
        /// 명력어에 따라 들어오는 데이터의 단위가 다를수 있기 때문에 단위변환을 적용시킨다.
        /// </summary>
        /// <param name="data">단위를 변경을 요구하는 압력 인스턴스</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            // Changes the Pressure in place. Vx/Vy/Vz, the edge number and all text fields stay as
            // they are.
            Pressure tmp = data as Pressure;
            if (tmp.strEtyp == "PLATE")
            {
                // PLATE FACE, PLANE and SOLID use ConvertPressLoad, while PLATE EDGE uses
                // ConvertUnitForce. All five values, PU and P1–P4, are converted even where the
                // row format carries only PU, P1 and P2.
                if (tmp.strLType == "FACE")
                {
                    tmp.dPU = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dPU);
                    tmp.dP1 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP1);
                    tmp.dP2 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP2);
                    tmp.dP3 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP3);
                    tmp.dP4 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP4);
                    return;
                }
                else if (tmp.strLType == "EDGE")
                {
                    tmp.dPU = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(tmp.dPU);
                    tmp.dP1 = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(tmp.dP1);
                    tmp.dP2 = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(tmp.dP2);
                    tmp.dP3 = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(tmp.dP3);
                    tmp.dP4 = IUnitMgr.Instance().LoadUnitMgr.ConvertUnitForce(tmp.dP4);
                    return;
                }
                else
                {
                    // Other PLATE load types, like element types outside the three handled ones,
                    // are left unconverted.
                    return;
                }
            }
            else if (tmp.strEtyp == "PLANE")
            {
                tmp.dPU = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dPU);
                tmp.dP1 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP1);
                tmp.dP2 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP2);
                tmp.dP3 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP3);
                tmp.dP4 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP4);

            }
            else if (tmp.strEtyp == "SOLID")
            {
                tmp.dPU = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dPU);
                tmp.dP1 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP1);
                tmp.dP2 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP2);
                tmp.dP3 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP3);
                tmp.dP4 = IUnitMgr.Instance().LoadUnitMgr.ConvertPressLoad(tmp.dP4);

            }
        }
    }
}
