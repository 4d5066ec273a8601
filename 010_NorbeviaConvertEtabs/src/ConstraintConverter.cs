/*
 * Builds Constraint objects from POINTASSIGN RESTRAINT lines and finds each point's database node
 * by its point name and storey in the shared m_NodeMapPool; export writes nothing.
 */
namespace Norbevia.Convert.Etabs
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using Norbevia.DataBase.Jalnodex;

    public class ConstraintConverter:AbsEtabsConverter
    {
      
        #region Build Model
        
        protected override void ImportData(List<string> arrLine)
        {
            #region --限制--
            for (int i = 0; i < arrLine.Count; i++)
            {

                string strLineTemp = arrLine[i];

                // Quotes are removed before splitting so a quoted list such as "UX UY UZ" becomes
                // separate tokens that the Contains checks below can match.
                strLineTemp = strLineTemp.Replace("\"", "");
               
                List<string> result = new List<string>();
                int nCount = Split(ref result, strLineTemp);
                // A line that yields no tokens ends the whole import, so the lines after it are
                // not read.
                if (0>=(nCount)) return;

                if (result[0] != "POINTASSIGN") continue;

                // DIAPH assignments and lines containing MASSU are skipped before the node lookup.
                if(result[3]=="DIAPH") continue;
                if(strLineTemp.Contains("MASSU")) continue;

                NodeInformation info;
                info = default(NodeInformation);
                int nodeId = 0;
                info.PlaneNodeForeignID = result[1];
                info.ExistInStory = result[2];
                // Points whose name and storey pair is not in the pool are skipped.
                if (m_NodeMapPool.ContainsKey(info))
                {
                    nodeId = m_NodeMapPool[info];
                }
                else
                    continue;
                if (result[3] == "RESTRAINT")
                {
                    

                    // Each degree of freedom is 1 when its name is among the tokens, else 0; for
                    // example, RESTRAINT "UX UY UZ" gives 1,1,1,0,0,0.
                    Constraint constraint = new Constraint(nodeId, result.Contains("UX") ? 1 : 0, result.Contains("UY") ? 1 : 0, result.Contains("UZ") ? 1 : 0, result.Contains("RX") ? 1 : 0, result.Contains("RY") ? 1 : 0, result.Contains("RZ") ? 1 : 0, "");

                   
                    Add(constraint);
                }
                else if (result[3].Contains("SP"))
                {
                    //节点弹性边界
                    Dictionary<string, string> SPData = new Dictionary<string, string>();
                    SPData =SplitToMap(strLineTemp);
                }
            }
            #endregion
        }


        #endregion
        #region OutOfUse
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
        }
        #endregion
        private bool bHadWriteHeader = false;
    }
}
