/*
 * Reads point loads from ETABS text lines into ConLoad objects and writes stored ConLoad objects
 * back out as POINTLOAD lines. On import, ImportData keeps only lines that contain POINTLOAD and
 * hands each one to ReadData. ReadData finds the node from the point label and storey, reads the
 * force and moment components, and converts their units before ImportData numbers and adds the
 * load. On export, the node is mapped back to a plane ID and a storey label through two pools. A
 * load is written only when both lookups succeed, and the section header is written once per
 * instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using norbevia.convert;
using System.Globalization;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
namespace Norbevia.Convert.Etabs
{
    /// <summary>
    /// 集中荷载
    /// </summary>
    public class PointLoadConverter : AbsEtabsConverter
    {
        /// <summary>
        /// Set by the first ExportData call so the "$ POINT OBJECT LOADS" header appears only once;
        /// nothing in this class resets it, so an instance writes the header once in its lifetime.
        /// </summary>
        bool bHadWriteHeader = false; 
        /// <summary>
        /// 导入集中荷载。
        /// </summary>
        /// <param name="arrLine"></param>
        protected override  void ImportData(List<string> arrLine)
        {
            // Kept across iterations and passed by ref: a line whose TYPE is unknown sets
            // iferror, so the previous load is not added again.
            ConLoad CurPtLoad = null;
            for (int i=0;i<arrLine.Count;i++)
            {
                string strLine=arrLine[i];
                bool iferror = false;
                // The test is a substring match on the whole line, not on the first field, so any
                // line containing POINTLOAD anywhere is parsed.
                if (!strLine.Contains("POINTLOAD"))
                {
                    continue;
                }
                ReadData(ref CurPtLoad, ref iferror, strLine);
                if (iferror)
                    continue;
                if (CurPtLoad!=null)
                {
                   // The ID is one past Count taken just before Add, so loads are numbered in the
                   // order they are accepted.
                   CurPtLoad.ID=Count+1;
                   Add(CurPtLoad);
                }
            }
        }

        protected override  void ExportData(Norbevia.DataBase.Jalnodex.IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            if(!bHadWriteHeader)
            {
              modelBuilder.AppendFormat(new CultureInfo("en-US"),  "$ POINT OBJECT LOADS\r\n");
              bHadWriteHeader=true;
            } 
            Norbevia.DataBase.Jalnodex.ConLoad jalnodexData=(Norbevia.DataBase.Jalnodex.ConLoad)item;
            int iNodeID=jalnodexData.nNodeK;
            int iPlaneID=0;
            string strStroyForeignID="";
            // A node missing from either pool makes the method return without writing, so that
            // load is dropped from the output.
            if(m_N2NPool.ContainsKey(iNodeID))iPlaneID=m_N2NPool[iNodeID];
            else return;
            if(m_Node2StoryPool.ContainsKey(iNodeID))strStroyForeignID=m_Node2StoryPool[iNodeID];
            else return;
            // TYPE is always written as FORCE, whatever the load held on import, and strGroup is
            // used as the load case; the en-US culture keeps '.' as the decimal separator.
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "  POINTLOAD  \"{0}\"  \"{1}\"  TYPE \"FORCE\"  LC \"{2}\"  FX {3}  FY {4}  FZ {5}  MX {6}  MY {7}  MZ {8}\r\n",
               iPlaneID, strStroyForeignID,
              jalnodexData.strGroup,
               jalnodexData.dFx,
              jalnodexData.dFy,
              jalnodexData.dFz,
              jalnodexData.dMx,
              jalnodexData.dMy,
              jalnodexData.dMz);
        }
        
        /// <summary>
        /// 读取一个荷载
        /// </summary>
        /// <param name="strText"></param>
        void ReadData(ref ConLoad CurPtLoad,ref bool iferror, string strText)
        {
            string[] arrStrText=SplitToSingle(strText);
            NodeInformation NodeInf= new  NodeInformation();
            int iNodeID = 0;
            // Field 1 (point label) and field 2 (storey) together key m_NodeMapPool; with no
            // match, iNodeID stays 0 and the load is still built on node 0.
            NodeInf.PlaneNodeForeignID = arrStrText[1];
            NodeInf.ExistInStory = arrStrText[2];
            if(m_NodeMapPool.ContainsKey(NodeInf))iNodeID=m_NodeMapPool[NodeInf];
            Dictionary<string, string> attMaps = new Dictionary<string, string>();
            attMaps=SplitToMap(strText);
            if(!attMaps.ContainsKey("TYPE"))
            {
                iferror=true;
                return;
            }
           double dFx=0;
           double dFy=0;
           double dFz=0;
           double dMx=0;
           double dMy=0;
           double dMz=0;
           string sLp="";
           // Only FORCE lines read values. Each component absent from the line stays 0, so a line
           // giving just FZ -10 yields dFz = -10 before unit conversion and zero for the other
           // five.
           switch (attMaps["TYPE"])
           {
               case "FORCE":
                    // LC is read without a ContainsKey check, unlike the components below.
                    sLp=attMaps["LC"];
                    if(attMaps.ContainsKey("FX"))dFx = System.Convert.ToDouble(attMaps["FX"], CultureInfo.InvariantCulture);
                   if (attMaps.ContainsKey("FY")) dFy = System.Convert.ToDouble(attMaps["FY"], CultureInfo.InvariantCulture);
                   if (attMaps.ContainsKey("FZ")) dFz = System.Convert.ToDouble(attMaps["FZ"], CultureInfo.InvariantCulture);
                   if (attMaps.ContainsKey("MX")) dMx = System.Convert.ToDouble(attMaps["MX"], CultureInfo.InvariantCulture);
                   if (attMaps.ContainsKey("MY")) dMy = System.Convert.ToDouble(attMaps["MY"], CultureInfo.InvariantCulture);
                   if (attMaps.ContainsKey("MZ")) dMz = System.Convert.ToDouble(attMaps["MZ"], CultureInfo.InvariantCulture);
                   break;
               // GROUNDDISP and TEMP read nothing but still fall through to build a ConLoad with
               // all six components zero and an empty load case.
               case "GROUNDDISP":
                   break;
               case "TEMP":
                   break;
               default:
                   // An unknown TYPE sets iferror without touching CurPtLoad; see the note
                   // at the loop variable.
                   iferror=true;
                   return;
           }
           // CurPtLoad is replaced only on success, after every validation path above has had its
           // chance to return.
           CurPtLoad = new ConLoad(iNodeID, dFx, dFy, dFz, dMx, dMy, dMz, sLp);
           UnitConvert(ref CurPtLoad);
        }
        
        /// <summary>
        /// 进行单位转换
        /// </summary>
        /// <param name="data"></param>
        private void UnitConvert(ref ConLoad data)
        {
            // Forces and moments go through separate converters of the shared unit manager, and
            // each result overwrites its component in place.
            data.dFx = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFx);
            data.dFy = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFy);
            data.dFz = IUnitMgr.Instance().GeomUnitMgr.ConvertForce(data.dFz);
            data.dMx = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMx);
            data.dMy = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMy);
            data.dMz = IUnitMgr.Instance().GeomUnitMgr.ConvertMoment(data.dMz);
        }
   }
}
