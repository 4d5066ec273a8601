/*
 * Reads SAP2000 frame point-load and distributed-load table rows into BeamLoad objects and writes
 * them back out as the two frame-load tables. On import, Command picks the reader for every row.
 * The reader hands back a load through a ref argument and sets m_bCanAdd, and ImportData assigns
 * the ID, converts units and adds the load only when both allow it. Point rows for the same frame,
 * pattern and direction merge into one BeamLoad found through GetByKey, so several rows can end in
 * one object. On export each call appends rows to two shared builders, which reach the model only
 * on the call whose counter equals Count.
 */
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.SAP2000
{ 
	/// <summary>
	/// The fields carry parsing state between ImportData and the two readers, and output buffers
	/// across ExportData calls.
	/// </summary>
	public class LineLoadConverter : AbsSAP2000Converter
	{
        /// <summary>
        /// Point-load rows gather here across ExportData calls, under the point table header
        /// written on the first call.
        /// </summary>
        private StringBuilder m_sBeamPoint = new StringBuilder();
        /// <summary>
        /// Distributed rows gather here the same way; both buffers go into the model together on
        /// the last call.
        /// </summary>
        private StringBuilder m_sBeamLine = new StringBuilder();
        /// <summary>
        /// Counts ExportData calls: a value of 1 writes the table headers and reaching Count
        /// flushes both buffers.
        /// </summary>
        private int m_nCurCount = 0;
        /// <summary>
        /// Set by the readers. It is false when a point row merged into a load already in the list,
        /// so ImportData must not add that load a second time.
        /// </summary>
        private Boolean m_bCanAdd = true;

        /// <summary>
        /// A type of "U" skips point loads and point moments, and "F" skips line loads and line
        /// moments. Returns the first remaining load whose nElemK, load pattern (strDesc) and
        /// direction equal nKey, strDesc and strDir, or null when none matches.
        /// </summary>
        public BeamLoad GetByKey(Int32 nKey,String sType,String strDesc,String strDir)
        {
            Int32 nCount = m_aSIObjects.Count;

            for (int i = 0; i < nCount; i++)
            {               
                BeamLoad element = (BeamLoad)m_aSIObjects.GetByIndex(i);
                if (element.nType == LoadType.POINT_LOAD || element.nType == LoadType.POINT_MOMENT)
                {
                    if (sType == "U")
                    {
                        continue;
                    }
                }

                if (element.nType == LoadType.LINE_LOAD || element.nType == LoadType.LINE_MOMENT)
                {
                    if (sType == "F")
                    {
                        continue;
                    }
                }


                // Only the three key fields are compared after the type filter. With "F", as
                // ReadBeamPointLoadData passes it, a line load sharing frame, pattern and
                // direction is skipped, so point rows never merge into a line load.
                if (element.nElemK == nKey && element.strDesc == strDesc && element.strDir == strDir)
                {
                    return element;
                }
            }

            return null;
        }

        protected override void ImportData(List<String> arrLine)
        {
            // Holds the reader's result for the current row only; each reader resets it before
            // parsing, so no load carries over from one row to the next.
            BeamLoad zCurLoad = null;

            for (int i = 0; i < arrLine.Count; i++)
            {
                String strText = arrLine[i];

                // Command stays the same for the whole call, so every row of one batch goes
                // through the same reader.
                if (this.Command == EConventCmd.BeamPointLoad)
                {
                    ReadBeamPointLoadData(ref zCurLoad, strText);
                }
                else if (this.Command == EConventCmd.BeamLineLoad)
                {
                    ReadBeamLineLoadData(ref zCurLoad, strText);
                }

                // Null means the reader produced nothing, for example a distributed row whose two
                // values are both near zero. A merged point row keeps its object, but m_bCanAdd is
                // false.
                if (zCurLoad != null && m_bCanAdd == true)
                {                   
                    // IDs follow add order: with three loads already in the list, the next one
                    // gets ID 4.
                    zCurLoad.ID = this.Count + 1;
                    // The conversion runs once, before the add. Point loads, which later rows
                    // merge into, are converted row by row as they are read.
                    this.UnitConvert(ref zCurLoad);
                    this.Add(zCurLoad);
                }

            }

        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            m_nCurCount++;

            // The first call opens both tables, so both headers are written even when only one
            // kind of load exists.
            if (m_nCurCount == 1)
            {
                m_sBeamPoint.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"FRAME LOADS - POINT\"\r\n");
                m_sBeamLine.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"FRAME LOADS - DISTRIBUTED\"\r\n");
            }

            BeamLoad jalnodexData = (BeamLoad)item;

            // Import builds strDir as G or L plus an axis letter, and any L gives Local. For
            // example, "LY" gives Local and Y, and "GZ" gives GLOBAL and Z.
            string sCoor = "GLOBAL";
            if (jalnodexData.strDir.Contains("L") == true)
            {
                sCoor = "Local";
            }

            // The last character is the axis. A Gravity row imported with value 10 is stored as
            // -10 under "GZ", so it goes out as Dir=Z with Force=-10.
            String sAxis = jalnodexData.strDir.Substring(jalnodexData.strDir.Length - 1, 1);

            string sUF = "Force";
            if (jalnodexData.nType == LoadType.POINT_MOMENT || jalnodexData.nType == LoadType.LINE_MOMENT)
            {
                sUF = "Moment";
            }

            // Turns the stored element ID back into the frame number for the table, the reverse of
            // GetIDByGroupName on import.
            Int32 nK = SAP2000Service.GetElementMgr().GetNoById(jalnodexData.nElemK);
            // Import keeps the load pattern in strDesc, the model side hands it over in strGroup.
            string sPattern = string.IsNullOrEmpty(jalnodexData.strGroup) ? jalnodexData.strDesc : jalnodexData.strGroup;

            if (jalnodexData.nType == LoadType.POINT_LOAD || jalnodexData.nType == LoadType.POINT_MOMENT)//BeamLoad의 종류가 집중하중, 집중모멘트일때
            {

                // Each of the four slots becomes its own row unless both its distance and value
                // are zero. Slots filled from separate import rows come out as separate rows
                // again: slots (0.25, 5) and (0.75, 5) give two rows, at RelDist 0.25 and 0.75.
                if (jalnodexData.dDist1 != 0 || jalnodexData.dVal1 != 0)
                {
                    m_sBeamPoint.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3}   Dir={4}   DistType=RelDist   " +
                                                                      "RelDist={5}   Force={6}\r\n", nK,
                                                                      sPattern, sCoor, sUF, sAxis, jalnodexData.dDist1, jalnodexData.dVal1);
                }

                if (jalnodexData.dDist2 != 0 || jalnodexData.dVal2 != 0)
                {
                    m_sBeamPoint.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3}   Dir={4}   DistType=RelDist   " +
                                                                      "RelDist={5}   Force={6}\r\n", nK,
                                                                      sPattern, sCoor, sUF, sAxis, jalnodexData.dDist2, jalnodexData.dVal2);
                }

                if (jalnodexData.dDist3 != 0 || jalnodexData.dVal3 != 0)
                {
                    m_sBeamPoint.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3}   Dir={4}   DistType=RelDist   " +
                                                                      "RelDist={5}   Force={6}\r\n", nK,
                                                                      sPattern, sCoor, sUF, sAxis, jalnodexData.dDist3, jalnodexData.dVal3);
                }

                if (jalnodexData.dDist4 != 0 || jalnodexData.dVal4 != 0)
                {
                    m_sBeamPoint.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3}   Dir={4}   DistType=RelDist   " +
                                                                      "RelDist={5}   Force={6}\r\n", nK,
                                                                      sPattern, sCoor, sUF, sAxis, jalnodexData.dDist4, jalnodexData.dVal4);
                }
            }
            else if (jalnodexData.nType == LoadType.LINE_LOAD || jalnodexData.nType == LoadType.LINE_MOMENT)//BeamLoad의 종류가 선하중, 선모멘트 일때
            {
                // Each neighbouring pair of slots (1-2, 2-3, 3-4) forms one distributed row from
                // the first slot's distance to the second's. The row is written only when the
                // first slot has a distance or value and the second slot's distance is non-zero.
                if (jalnodexData.dDist1 != 0 || jalnodexData.dVal1 != 0)
                {
                    if (jalnodexData.dDist2 != 0)
                    {
                        m_sBeamLine.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3} " +
                                                                         "  Dir={4}   DistType=RelDist   RelDistA={5}   RelDistB={6}   FOverLA={7} " +
                                                                         "  FOverLB={8}\r\n", nK, sPattern, sCoor, sUF, sAxis,
                                                                         jalnodexData.dDist1, jalnodexData.dDist2, jalnodexData.dVal1, jalnodexData.dVal2);
                    }
                }
                
                // Distributed import fills only slots 1 and 2. A row read as RelDistA=0,
                // FOverLA=5, RelDistB=1, FOverLB=5 therefore finds dDist3 = 0 here and writes
                // nothing; only the 1-2 row comes out.
                if (jalnodexData.dDist2 != 0 || jalnodexData.dVal2 != 0)
                {
                    if (jalnodexData.dDist3 != 0)
                    {
                        m_sBeamLine.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3} " +
                                                                         "  Dir={4}   DistType=RelDist   RelDistA={5}   RelDistB={6}   FOverLA={7} " +
                                                                         "  FOverLB={8}\r\n", nK, sPattern, sCoor, sUF, sAxis,
                                                                         jalnodexData.dDist2, jalnodexData.dDist3, jalnodexData.dVal2, jalnodexData.dVal3);
                    }
                }

                if (jalnodexData.dDist3 != 0 || jalnodexData.dVal3 != 0)
                {
                    if (jalnodexData.dDist4 != 0)
                    {
                        m_sBeamLine.AppendFormat(new CultureInfo("en-US"), "   Frame={0}   LoadPat={1}   CoordSys={2}   Type={3} " +
                                                                         "  Dir={4}   DistType=RelDist   RelDistA={5}   RelDistB={6}   FOverLA={7} " +
                                                                         "  FOverLB={8}\r\n", nK, sPattern, sCoor, sUF, sAxis,
                                                                         jalnodexData.dDist3, jalnodexData.dDist4, jalnodexData.dVal3, jalnodexData.dVal4);
                    }
                }
            }

            // Only the call whose counter equals Count copies the buffers into modelBuilder, point
            // table first. If this method runs fewer than Count times, nothing from this converter
            // reaches the model.
            if (m_nCurCount == this.Count)
            {
                modelBuilder.Append(m_sBeamPoint);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sBeamLine);
            }
        }

        /// <summary>
        /// Rows for the same frame, load pattern and direction are merged into one BeamLoad with
        /// up to four distance/value slots. CurLnLoad is replaced on every call.
        /// </summary>
        private void ReadBeamPointLoadData(ref BeamLoad CurLnLoad, String strText)
        {
            Dictionary<String, String> mapData;
            // Type, Dir, CoordSys and DistType are read below with the dictionary indexer, so a
            // row missing any of them throws KeyNotFoundException.
            mapData = SplitAndTrimByS2KFormat(strText);

            CurLnLoad = null;

            if (CurLnLoad == null)
            {
                CurLnLoad = new BeamLoad();
                // The frame label becomes the stored element ID, which is what GetByKey and export
                // work with.
                CurLnLoad.nElemK = SAP2000Service.GetElementMgr().GetIDByGroupName("Frame",
                                                            GetMapStringValueByStringKey("Frame", mapData));
                CurLnLoad.strDesc = GetMapStringValueByStringKey("LoadPat", mapData);
                // Any Type other than Force, such as Moment, makes a point moment.
                if (mapData["Type"] == "Force")
                    CurLnLoad.nType = LoadType.POINT_LOAD;
                else
                    CurLnLoad.nType = LoadType.POINT_MOMENT;

                String sAxis = "Z";


                // Dir values 1, X or x map to X, and 2, Y or y map to Y. Everything else,
                // including 3, Z and Gravity, falls to Z.
                switch (mapData["Dir"])
                {
                    case "1":
                    case "X":
                    case "x":
                        sAxis = "X";
                        break;
                    case "2":
                    case "Y":
                    case "y":
                        sAxis = "Y";
                        break;
                    default:
                        sAxis = "Z";
                        break;
                }

                // Only the exact text GLOBAL gives the G prefix; any other coordinate system name
                // is stored as local.
                if (mapData["CoordSys"] == "GLOBAL")
                {
                    CurLnLoad.strDir = "G" + sAxis;
                }
                else
                {
                    CurLnLoad.strDir = "L" + sAxis;
                }


            }

            // A row of a frame, load pattern and direction already read fills the next free slot
            // of that load.
            BeamLoad zSameLoad = GetByKey(CurLnLoad.nElemK, "F", CurLnLoad.strDesc, CurLnLoad.strDir);
            // When a match exists, the freshly built object is dropped and this row's data goes
            // into the found load, which is already in the list.
            m_bCanAdd = zSameLoad == null;
            if (zSameLoad != null)
            {
                CurLnLoad = zSameLoad;
            }

            // Gravity points down, -Z. The value is converted to the service's units here.
            double dForce = GetMapDoubleValueByStringKey("Force", mapData) * (mapData["Dir"] == "Gravity" ? -1 : 1);
            // For a merged row, the existing load's type, not this row's Type, decides between
            // force and moment conversion.
            dForce = CurLnLoad.nType == LoadType.POINT_LOAD ? IUnitMgr.Instance().GeomUnitMgr.ConvertForce(dForce)
                                                            : IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(dForce);

            // The distance comes from the column that DistType names: RelDist when it says
            // RelDist, AbsDist for any other value.
            String sKey = "AbsDist";

            if (mapData["DistType"] == "RelDist")
            {
                sKey = "RelDist";
            }

            // Slot 1 counts as free only when its distance and value are both zero; later slots
            // are tested by distance alone. For example, a first row at RelDist 0.5 fills slot 1,
            // and a second row with the same key, found through GetByKey, fills slot 2.
            if (CurLnLoad.dDist1 == 0 && CurLnLoad.dVal1 == 0)
            {
                CurLnLoad.dDist1 = GetMapDoubleValueByStringKey(sKey, mapData);
                CurLnLoad.dVal1 = dForce;
                return;
            }

            if (CurLnLoad.dDist2 == 0)
            {
                CurLnLoad.dDist2 = GetMapDoubleValueByStringKey(sKey, mapData);
                CurLnLoad.dVal2 = dForce;
                return;
            }

            if (CurLnLoad.dDist3 == 0)
            {
                CurLnLoad.dDist3 = GetMapDoubleValueByStringKey(sKey, mapData);
                CurLnLoad.dVal3 = dForce;

                return;
            }

            // When all four slots already hold a distance, the row matches no test and its value
            // is not stored.
            if (CurLnLoad.dDist4 == 0)
            {
                CurLnLoad.dDist4 = GetMapDoubleValueByStringKey(sKey, mapData);
                CurLnLoad.dVal4 = dForce;
                return;
            }            
        }

        private void ReadBeamLineLoadData(ref BeamLoad CurLnLoad, String strText)
        {
            Dictionary<String, String> mapData;
            mapData = SplitAndTrimByS2KFormat(strText);

            CurLnLoad = null;

            
            if (CurLnLoad == null)
            {
                // Every distributed row starts a new load, so distributed rows are never merged
                // the way point rows are.
                m_bCanAdd = true;
                CurLnLoad = new BeamLoad();
                CurLnLoad.nElemK = SAP2000Service.GetElementMgr().
                                   GetIDByGroupName("Frame", GetMapStringValueByStringKey("Frame", mapData));
                CurLnLoad.strDesc = GetMapStringValueByStringKey("LoadPat", mapData);
                if (mapData["Type"] == "Force")
                    CurLnLoad.nType = LoadType.LINE_LOAD;
                else
                    CurLnLoad.nType = LoadType.LINE_MOMENT;

                String sAxis = "Z";


                switch (mapData["Dir"])
                {
                    case "1":
                    case "X":
                    case "x":
                        sAxis = "X";
                        break;
                    case "2":
                    case "Y":
                    case "y":
                        sAxis = "Y";
                        break;
                    default:
                        sAxis = "Z";
                        break;
                }

                if (mapData["CoordSys"] == "GLOBAL")
                {
                    CurLnLoad.strDir = "G" + sAxis;
                }
                else
                {
                    CurLnLoad.strDir = "L" + sAxis;
                }

            }
            else
            {
                m_bCanAdd = false;
            }

           
            // Only slots 1 and 2 are set, from RelDistA/FOverLA and RelDistB/FOverLB; DistType is
            // not consulted here.
            CurLnLoad.dDist1 = GetMapDoubleValueByStringKey("RelDistA", mapData);
            CurLnLoad.dVal1 = GetMapDoubleValueByStringKey("FOverLA", mapData);
           

            CurLnLoad.dDist2 = GetMapDoubleValueByStringKey("RelDistB", mapData);
            CurLnLoad.dVal2 = GetMapDoubleValueByStringKey("FOverLB", mapData);
            // Gravity points down, -Z.
            if (mapData["Dir"] == "Gravity")
            {
                CurLnLoad.dVal1 = -CurLnLoad.dVal1;
                CurLnLoad.dVal2 = -CurLnLoad.dVal2;
            }

           
            
            // Values are still in input units at this point. A row whose two end values are both
            // under 0.00001 in size, such as FOverLA=0 and FOverLB=0, yields null, so ImportData
            // adds nothing.
            if (System.Math.Abs(CurLnLoad.dVal1) < 0.00001 && System.Math.Abs(CurLnLoad.dVal2) < 0.00001)
            {

                CurLnLoad = null;

            }

        }

        /// <summary>
        /// Only line loads and line moments are converted here. Point loads are converted as each
        /// row is read.
        /// </summary>
        private void UnitConvert(ref BeamLoad data)
        {
            // Point types match neither branch and pass through as they are. For line types, all
            // four value slots are converted and distances are left as read.
            if (data.nType == LoadType.LINE_MOMENT)
            {

                data.dVal1 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitMoment(data.dVal1);
                data.dVal2 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitMoment(data.dVal2);
                data.dVal3 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitMoment(data.dVal3);
                data.dVal4 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitMoment(data.dVal4);

             
            }
            else if (data.nType == LoadType.LINE_LOAD)//단위 하중의 경우.
            {
               
                data.dVal1 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitForce(data.dVal1);
                data.dVal2 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitForce(data.dVal2);
                data.dVal3 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitForce(data.dVal3);
                data.dVal4 = IUnitMgr.Instance().GeomUnitMgr.ConvertUnitForce(data.dVal4);
               
            }
        }

    }
}
