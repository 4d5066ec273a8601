/*
 * Builds rigid links from four SAP2000 link tables, each read in its own ImportData call, and
 * writes them back as the same four tables. The general table registers each link property with
 * six '0' DOF characters, and the linear table sets one character per DOF row. The connectivity
 * table creates a Rigidlink per link and records its label in m_mapLinkID, and the assignment
 * table copies the named property's DOF string onto that link. Export fills four builders across
 * calls and writes them to the model on the call whose counter equals Count.
 */
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.SAP2000
{
	public class RigidLinkConverter : AbsSAP2000Converter
	{
        private StringBuilder m_sGeneral = new StringBuilder();
        private StringBuilder m_sProp = new StringBuilder();
        private StringBuilder m_sConnect = new StringBuilder();
        private StringBuilder m_sAssign = new StringBuilder();

        /// <summary>
        /// Maps a link property label to a six-character DOF string, one character each for U1, U2,
        /// U3, R1, R2 and R3: '1' fixed, '0' free, and a space for an unrecognised Fixed value.
        /// </summary>
        private Dictionary<String, String> m_mapLinkProp = new Dictionary<string, string>();
        /// <summary>
        /// Maps a link label from the connectivity table to the ID given to its Rigidlink;
        /// assignment rows look links up through it.
        /// </summary>
        private Dictionary<String, Int32> m_mapLinkID = new Dictionary<string, int>();

        /// <summary>
        /// Counts ExportData calls. It names each item's property LinkProp1, LinkProp2 and so on,
        /// and triggers the flush at Count.
        /// </summary>
        private Int32 m_nCurDataCount = 0;
        /// <summary>
        /// Counts link rows written across all items, since one item with several sub nodes yields
        /// one link per sub node.
        /// </summary>
        private Int32 m_nCurRealCount = 0;


        /// <summary>
        /// Linear scan in index order; returns null when no link has that ID.
        /// </summary>
        public Rigidlink GetByID (Int32 nID)
        {
            Int32 nCount = m_aSIObjects.Count;

            for (int i = 0; i < nCount; i++)
            {
                Rigidlink element = (Rigidlink)m_aSIObjects.GetByIndex(i);

                if (element.ID == nID)
                {
                    return element;
                }
            }

            return null;
        }

        /// <summary>
        /// General must come before Prop, and Connect before Assign, because each later table reads
        /// dictionaries filled by earlier ones. Prop must also run before Assign, since Assign
        /// copies the DOF string as it stands at that moment.
        /// </summary>
        protected override void ImportData(List<String> arrLine)
        {
            if (this.Command == EConventCmd.RigidLinkGeneral)
            {
                ReadGeneralData(arrLine);
            }
            else if (this.Command == EConventCmd.RigidLinkProp)
            {
                ReadPropData(arrLine);
            }
            else if (this.Command == EConventCmd.RigidConnect)
            {
                Rigidlink CurRigidlink = null;

                for (int i = 0; i < arrLine.Count; i++)
                {
                    String strText = arrLine[i];
                    ReadConnectData(ref CurRigidlink, strText);

                    if (CurRigidlink != null)
                    {
                        // Links get IDs 1, 2, ... in row order. Assign finds a link by its Link
                        // label through m_mapLinkID, whatever the labels are.
                        CurRigidlink.ID = this.Count + 1;
                        m_mapLinkID[GetMapStringValueByStringKey("Link", SplitAndTrimByS2KFormat(strText))] = CurRigidlink.ID;
                        this.Add(CurRigidlink);
                    }
                }

            }
            else if (this.Command == EConventCmd.RigidAssign)
            {
                ReadAssignData(arrLine);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            m_nCurDataCount++;

            if (m_nCurDataCount == 1)
            {
                m_sGeneral.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"LINK PROPERTY DEFINITIONS 01 - GENERAL\"\r\n");
                m_sProp.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"LINK PROPERTY DEFINITIONS 02 - LINEAR\"\r\n");
                m_sConnect.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"CONNECTIVITY - LINK\"\r\n");
                m_sAssign.AppendFormat(new CultureInfo("en-US"), "TABLE:  \"LINK PROPERTY ASSIGNMENTS\"\r\n");
            }

            Rigidlink jalnodexData = (Rigidlink)item;

            // Each exported item gets its own property whatever it was imported with; the third
            // item, for example, writes LinkProp3.
            String strLinkProp = "LinkProp" + m_nCurDataCount.ToString();

            m_sGeneral.AppendFormat(new CultureInfo("en-US"), "   Link={0}   LinkType=Linear\r\n", strLinkProp);

            // Indices 0-2 give U1-U3 and 3-5 give R1-R3 through i - 2, the same order GetDofIndex
            // reads.
            for (int i = 0; i < 6; i++)
            {
                string sUF = "U" + (i + 1);

                if (i > 2)
                {
                    sUF = "R" + (i - 2);
                }

                m_sProp.AppendFormat(new CultureInfo("en-US"), "   Link={0}   DOF={1}   Fixed={2}\r\n", strLinkProp,
                                                               sUF, GetYesNoInDofByIndex(jalnodexData.strDof, i));
            }

            // One link per sub node, each joined to the main node. Two items with 2 and 3 sub
            // nodes produce links 1-2 and then 3-5, each assigned its own item's property.
            for (int i = 0; i < jalnodexData.lstSubNodeK.Count; i++)
            {
                m_nCurRealCount++;
                m_sConnect.AppendFormat(new CultureInfo("en-US"), "   Link={0}   JointI={1}   JointJ={2}\r\n",
                                                                m_nCurRealCount, jalnodexData.nMainNodeK, jalnodexData.lstSubNodeK[i]);

                m_sAssign.AppendFormat(new CultureInfo("en-US"),
                                       "   Link={0}   LinkType=Linear   LinkJoints=TwoJoint   LinkProp={1}   LinkFDProp=None\r\n",
                                                                   m_nCurRealCount, strLinkProp);
            }

            // All four tables are appended, in a fixed order, only on the last call.
            if (m_nCurDataCount == this.Count)
            {
                modelBuilder.Append(m_sGeneral);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sProp);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sConnect);
                modelBuilder.Append("\r\n");
                modelBuilder.Append(m_sAssign);
            }
        }

        private void ReadGeneralData(List<String> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                Dictionary<String, String> mapTable = SplitAndTrimByS2KFormat(arrLine[i]);

                if (GetMapStringValueByStringKey("Link", mapTable) != "")
                {
                    // Dictionary.Add throws on a repeated Link label. Each property starts with
                    // six '0' characters, so a DOF with no linear row stays free.
                    m_mapLinkProp.Add(mapTable["Link"], "000000");
                }
            }
        }

        private void ReadPropData(List<String> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                Dictionary<String, String> mapTable = SplitAndTrimByS2KFormat(arrLine[i]);

                String sLinkGroup = GetMapStringValueByStringKey("Link", mapTable);

                if (sLinkGroup == "")
                {
                    continue;
                }

                if (mapTable.ContainsKey("DOF") == false)
                {
                    continue;
                }

                int nDof = GetDofIndex(mapTable["DOF"]);

                if (nDof < 0)
                {
                    continue;
                }

                // Rows for a property not registered by the general table are ignored.
                if (m_mapLinkProp.ContainsKey(sLinkGroup) == false)
                {
                    continue;
                }

                char[] chRigidDOF = m_mapLinkProp[sLinkGroup].ToCharArray();

                // Fixed is read with the indexer, so a row without it throws. For example, rows
                // for U1 Yes and R3 Yes turn "000000" into "100001".
                chRigidDOF[nDof] = GetString_1_0(mapTable["Fixed"]);

                m_mapLinkProp[sLinkGroup] = new string(chRigidDOF);
            }
        }

        /// <summary>
        /// Returns -1 for anything other than U1-U3 and R1-R3, and ReadPropData then skips the row.
        /// </summary>
        private int GetDofIndex(String str)
        {
            if (str == "U1")
            {
                return 0;
            }
            else if (str == "U2")
            {
                return 1;
            }
            else if (str == "U3")
            {
                return 2;
            }
            else if (str == "R1")
            {
                return 3;
            }
            else if (str == "R2")
            {
                return 4;
            }
            else if (str == "R3")
            {
                return 5;
            }
            return -1;
        }

        private void ReadConnectData(ref Rigidlink CurLink, String strText)
        {
            Dictionary<String, String> mapData = SplitAndTrimByS2KFormat(strText);

            // A row lacking any of the three columns yields null and is not added.
            if (mapData.ContainsKey("Link") == false || mapData.ContainsKey("JointI") == false
                || mapData.ContainsKey("JointJ") == false)
            {
                CurLink = null;
                
                return;
            }

            CurLink = new Rigidlink(m_NodeMap[mapData["JointI"]], m_NodeMap[mapData["JointJ"]]);
        }

        private void ReadAssignData(List<String> arrLine)
        {
            for (int i = 0; i < arrLine.Count; i++)
            {
                Dictionary<String, String> mapTable = SplitAndTrimByS2KFormat(arrLine[i]);
                Int32 nID;
                // A Link label not seen in the connectivity table gives null, and the row is
                // skipped. A LinkProp missing from m_mapLinkProp makes the indexer below throw.
                Rigidlink CurRigid = m_mapLinkID.TryGetValue(GetMapStringValueByStringKey("Link", mapTable), out nID) ? GetByID(nID) : null;

                if (CurRigid != null)
                {
                    CurRigid.strDof = m_mapLinkProp[mapTable["LinkProp"]];
                }
            }
        }


        private String GetYesNoInDofByIndex(String sDof, Int32 nIndex)
        {
            String YesOrNo = "Yes";

            // Only '0' gives No; '1' and the space from an unknown Fixed value both give Yes. For
            // example, "110000" gives Yes, Yes, No, No, No, No.
            if (sDof.Substring(nIndex, 1) == "0")
            {
                YesOrNo = "No";
            }

            return YesOrNo;
        }

        private Char GetString_1_0(String sYesOrNo)
        {
            if (sYesOrNo == "Yes")
            {
                return '1';
            }

            if (sYesOrNo == "No")
            {
                return '0';
            }

            // Any value other than Yes or No becomes a space.
            return ' ';
        }


    }
}
