/*
 * Reads SAP2000 material tables into Material objects and writes them back as four material
 * tables. Import dispatches each line by Command. General rows create and number materials, and
 * mechanical rows find an existing material by name and fill its unit-converted properties, so the
 * general table has to be imported first. Export follows a buffered pattern: headers on the first
 * call, one row per table per material, and the whole set appended to the model only when the call
 * count reaches Count.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using Norbevia.Convert.SAP2000;

namespace Norbevia.Convert.SAP2000
{
    public class MaterialConverter : AbsSAP2000Converter
    {
        private StringBuilder m_sGeneral = new StringBuilder();
        private StringBuilder m_sMechanical = new StringBuilder();
        private StringBuilder m_sSteel = new StringBuilder();
        private StringBuilder m_sConcrete = new StringBuilder();
        /// <summary>
        /// Counts ExportData calls, driving the header write at 1 and the flush at Count; it is
        /// never reset.
        /// </summary>
        int m_nCurCount = 0;

        /// <summary>
        /// Returns the first material whose strName equals the given name, or null. With
        /// bCaseSensitive false, both sides are lowercased.
        /// </summary>
        public Material GetByName(string strMatName, bool bCaseSensitive=true)
        {
            int nCnt = this.m_aSIObjects.Count;
            for (int i = 0; i < nCnt; i++)
            {
                Material mat = this.m_aSIObjects.GetByIndex(i) as Material;
                string strName = mat.strName;
                if (!bCaseSensitive)
                {
                    strName = strName.ToLower();
                    strMatName = strMatName.ToLower();
                }
                if (strName.CompareTo(strMatName) == 0)
                {
                    return mat;
                }
            }
            return null;
        }
        protected override void ImportData(List<string> arrLine)
        {
            Material curMtrl = null;
            int nCnt = arrLine.Count;
            for (int i = 0; i < nCnt; i++)
            {
                //整行字符串
                string strLront = arrLine[i];
                // Lines are not split on ';' here; each line is handled as one row.
                if (Command==EConventCmd.MatlGeneral)
                {
                    ReadGeneralData(ref curMtrl, strLront);
                    if (curMtrl != null)
                    {
                        // IDs follow the order of general rows starting at 1, which is what
                        // elements' matlId refers to.
                        curMtrl.ID = Count + 1;
                        this.Add(curMtrl);
                    }
                }else if(Command==EConventCmd.MatlMechnical)
                    {
                        ReadMechanicalProData(strLront);

                    }else if((Command == EConventCmd.MatlSteel))
                    {
                        ReadSteelData(strLront);
                    }else if(Command == EConventCmd.MatlConc)
                    {
                        ReadConcreteData(strLront);
                    }
            }

        }

        /// <summary>
        /// Must be called once per material, Count times in all; modelBuilder receives the tables
        /// only on the last call.
        /// </summary>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            m_nCurCount++;
            if (m_nCurCount == 1)
            {
                m_sGeneral.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"MATERIAL PROPERTIES 01 - GENERAL\"\r\n");
                m_sMechanical.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"MATERIAL PROPERTIES 02 - BASIC MECHANICAL PROPERTIES\"\r\n");
                m_sSteel.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"MATERIAL PROPERTIES 03A - STEEL DATA\"\r\n");
                m_sConcrete.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"MATERIAL PROPERTIES 03B - CONCRETE DATA\"\r\n");
            }
            
            Material data = (Material)item;
            string sMatType = "";
            switch(data.matType)
            {
                case MaterialType.STEEL:
                    sMatType = "Steel";
                    break;
                case MaterialType.CONCRETE:
                    sMatType = "Concrete";
                    break;
                default:
                    sMatType = "Other";
                    break;
            }

            // Fy starts at 235 for steel and Fc at 30 for concrete. Each stays NaN for other types
            // and is then not written.
            double dFy = double.NaN, dFc = double.NaN;
            if(data.matType == MaterialType.STEEL)
            {

                    dFy = 235;
            }
            if(data.matType == MaterialType.CONCRETE)
            {
                    dFc = 30;
            }
            // When the database name is longer than two characters, everything after its first
            // character is parsed as the strength. "Q345" gives Fy=345 and "C40" gives Fc=40,
            // while "C3" is too short and "Q345B" fails to parse, so both keep the default.
            // double.TryParse uses the current culture.
            string strDBName = data.m_Mat1.strDBName;
            if(strDBName.Length>2)
            {
                double dStrength = 0;
                if (double.TryParse(strDBName.Remove(0, 1), out dStrength))
                {
                    if (data.matType == MaterialType.STEEL)
                    {
                        dFy = dStrength;
                    }
                    if (data.matType == MaterialType.CONCRETE)
                    {
                        dFc =dStrength;
                    }
                }
            }

            m_sGeneral.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Material={0}   Type={1}   SymType=Isotropic   TempDepend=No\r\n", data.strName, sMatType);
            // Mechanical values are written exactly as stored, with no unit conversion back, and
            // G12 is always 0.
            m_sMechanical.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Material={0}   UnitWeight={1}   UnitMass={2}   E1={3}   G12=0   U12={4}   A1={5}\r\n", data.strName, data.m_Mat1.dDen, data.m_Mat1.dMass, data.m_Mat1.dElast, data.m_Mat1.dPoisn, data.m_Mat1.dThermal);
            if(data.matType==MaterialType.STEEL)
            {
                m_sSteel.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Material={0}   Fy={1}   SSCurveOpt=User Defined   SSHysType=Kinematic\r\n", data.strName, dFy);
            }
            if(data.matType == MaterialType.CONCRETE)
            {
                m_sConcrete.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Material={0}   Fc={1}   LtWtConc=No   SSCurveOpt=User Defined   SSHysType=Takeda\r\n", data.strName, dFc);
            }
            // Tables go out in order general, mechanical, steel, concrete. The steel and concrete
            // headers appear even when no material of that type exists.
            if(m_nCurCount == Count)
            {
                modelBuilder.Append(m_sGeneral);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sMechanical);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sSteel);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sConcrete);
            }
        }

        /// <summary>
        /// Each general row makes a new Material named by Material. An unknown Type returns before
        /// matType is set, yet ImportData still numbers and adds the object.
        /// </summary>
        private void ReadGeneralData(ref Material CurMarl, string strText)
        {
            CurMarl = new Material();
            Dictionary<string,  string> map = SplitAndTrimByS2KFormat(strText);

            CurMarl.strName  = map["Material"];

            string sType = map["Type"];
            switch(sType)
            {
                case "Steel":
                    CurMarl.matType = MaterialType.STEEL;break;
                case "Concrete":
                    CurMarl.matType = MaterialType.CONCRETE;break;
                case "Other":
                    CurMarl.matType = MaterialType.OTHER;break;
                default:
                    return;
            }
        }

        private void ReadMechanicalProData(string strText)
        {
             Dictionary<string,  string> map = SplitAndTrimByS2KFormat(strText);
            string strName = GetMapStringValueByStringKey("Material",map);
            // GetByName returns null when the general table did not define this name.
            Material mat = this.GetByName(strName,true);

            // Converted to the service's units; mass per volume has one length more than weight.
            CUnitConvert unit = IUnitMgr.Instance().GeomUnitMgr;
            mat.m_Mat1.dMass = unit.ConvertDesityLoad(GetMapDoubleValueByStringKey("UnitMass",map)) / unit.LegthSrc2Des;
            mat.m_Mat1.dDen = unit.ConvertDesityLoad(GetMapDoubleValueByStringKey("UnitWeight",map));
            // The elastic modulus goes through the pressure conversion, while the thermal
            // coefficient and Poisson's ratio are stored without conversion.
            mat.m_Mat1.dElast = unit.ConvertPressLoad(GetMapDoubleValueByStringKey("E1",map));
            mat.m_Mat1.dThermal = GetMapDoubleValueByStringKey("A1",map);
            mat.m_Mat1.dPoisn = GetMapDoubleValueByStringKey("U12",map);
        }

        private void ReadSteelData(string strText)
        {
            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);
            string strMgrName = map["Material"];
            Material mat = GetByName(strMgrName,true);
        }
        private void ReadConcreteData(string strText)
        {
            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);
            string strMgrName = map["Material"];
            Material mat = GetByName(strMgrName,true);
        }

    }
}
