/*
 * Builds Node objects from POINT and point-assignment lines and writes them back as plan points
 * plus per-storey assignments. ImportData records each POINT's plan coordinates by label, then for
 * every other line creates a node at those X and Y, with Z taken from the storey found through the
 * STORY converter. Restraints and springs go into m_ConstraintList and m_SpringList keyed by node
 * ID. ExportData fills two buffers, merges nodes sharing X and Y into one plan point, and appends
 * both buffers to the model only on the call whose running count reaches Count. POINT lines must
 * precede the lines that use them, and the STORY converter must already be filled.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert;
using BELSAZO.Common;

namespace Norbevia.Convert.Etabs
{
	public class NodeConverter : AbsEtabsConverter
	{
		private StringBuilder nodeGeneral = new StringBuilder();
		private StringBuilder nodeAssign = new StringBuilder();

		/// <summary>
		/// Counts ExportData calls on this instance: the first call writes both headers and the
		/// call that reaches Count flushes the buffers.
		/// </summary>
		private int m_nCurCount = 0;

		public NorbeviaDataPool m_ConstraintList = new NorbeviaDataPool();
		/// <summary>
		/// Spring 列表
		/// </summary>
		public NorbeviaDataPool m_SpringList = new NorbeviaDataPool();

		protected override void ImportData(List<string> arrLine)
		{
			for (int i = 0; i < arrLine.Count; i++)
			{
				string sTmp = arrLine[i];
				sTmp = sTmp.Replace("\"", "");
				List<string> vals = new List<string>();
				int RetValue = Split(ref vals, sTmp);

				// A line that splits to nothing ends the whole import, not just this line.
				if(RetValue <= 0)
					return;
				
				if (vals[0] == "POINT")
				{
					//得到平面总体坐标
					NodeXYZ m_PlaneNode = new NodeXYZ();
					m_PlaneNode.dx = ConvertTool.ParseDouble(vals[2]);
					m_PlaneNode.dy = ConvertTool.ParseDouble(vals[3]);

					//计算是否存在地下室 如果有从节点坐标中减去地下室的真实高度
					if (vals[1].Contains("-"))
						m_PlaneNode.dz = (-1.0)*ConvertTool.ParseDouble(vals[4]);
					else
						m_PlaneNode.dz = 0;

					// On a repeated label the first POINT line is kept.
					if(!m_PlaneNodePool.ContainsKey(vals[1]))
						m_PlaneNodePool.Add(vals[1], m_PlaneNode);
				}
				else
				{
					//真实节点信息
					NodeInformation nodeInfo = new NodeInformation();
					NodeXYZ pNode = new NodeXYZ();
					// A label with no POINT line leaves the node at a freshly constructed
					// NodeXYZ's coordinates.
					if (m_PlaneNodePool.ContainsKey(vals[1]))
						pNode = m_PlaneNodePool[vals[1]];

					Node thisNode = new Node();
					thisNode.X = pNode.dx;
					thisNode.Y = pNode.dy;
					thisNode.Z = 0;
					thisNode.ID = this.Count + 1;
					
					nodeInfo.PlaneNodeForeignID = vals[1];
					// Token 1 is the plan point label and token 2 the storey label; a storey the
					// STORY converter does not know leaves Z at 0 and ExistInStory unset.
					string strTempStoryForeignID = vals[2];

					StoryConverter CurStory = (StoryConverter)EtabsService.FindConvert("STORY");
					Story thisStory = CurStory.GetByForeignID(strTempStoryForeignID);

					if (thisStory != null)
					{
						nodeInfo.ExistInStory = strTempStoryForeignID;
						thisNode.Z = thisStory.elevation;
					}

					if(thisNode != null && thisNode.ID != 0)
					{
						// Maps a plan point and storey pair to the node ID; if the pair repeats,
						// the first node keeps the mapping while the later node is still added.
						if (!m_NodeMapPool.ContainsKey(nodeInfo))
							m_NodeMapPool.Add(nodeInfo, thisNode.ID);

						// X and Y are converted here; Z is the storey elevation, already converted.
						UnitConvert(ref thisNode);
						Add(thisNode);

						// RESTRAINT takes precedence over spring keywords; each of UX to RZ sets
						// its flag to 1 when that token appears anywhere on the line.
						if (vals.Contains("RESTRAINT"))
						{
							Constraint constItem = new Constraint(thisNode.ID, vals.Contains("UX") ? 1 : 0, vals.Contains("UY") ? 1 : 0, vals.Contains("UZ") ? 1 : 0, vals.Contains("RX") ? 1 : 0, vals.Contains("RY") ? 1 : 0, vals.Contains("RZ") ? 1 : 0, "");
							((SortedList<IJalnodexObject, int>)m_ConstraintList).Add(constItem, thisNode.ID);
						}
						else if (vals.Contains("SPUX") || vals.Contains("SPUY") || vals.Contains("SPUZ") || vals.Contains("SPRX") || vals.Contains("SPRY") || vals.Contains("SPRZ"))
						{
							double dSDx = 0, dSDy = 0, dSDz = 0, dSRx = 0, dSRy = 0, dSRz = 0;
							// Each spring value is the token after its keyword; IndexOf gives -1
							// when the keyword is absent, leaving 0, and the > 0 test also ignores
							// a keyword at position 0.
							int id = vals.IndexOf("SPUX");
							if (id > 0)
								dSDx = ConvertTool.ParseDouble(vals[id+1]);

							id = vals.IndexOf("SPUY");
							if (id > 0)
								dSDy = ConvertTool.ParseDouble(vals[id+1]);

							id = vals.IndexOf("SPUZ");
							if (id > 0)
								dSDz = ConvertTool.ParseDouble(vals[id+1]);

							id = vals.IndexOf("SPRX");
							if (id > 0)
								dSRx = ConvertTool.ParseDouble(vals[id+1]);

							id = vals.IndexOf("SPRY");
							if (id > 0)
								dSRy = ConvertTool.ParseDouble(vals[id+1]);

							id = vals.IndexOf("SPRZ");
							if (id > 0)
								dSRz = ConvertTool.ParseDouble(vals[id + 1]);

							Spring sprItem = new Spring(thisNode.ID, dSDx, dSDy, dSDz, dSRx, dSRy, dSRz, "");
							((SortedList<IJalnodexObject, int>)m_SpringList).Add(sprItem, thisNode.ID);
						}
					}
				}
			}
		}

		protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
		{
			m_nCurCount++;

			if (m_nCurCount == 1)
			{
				nodeGeneral.AppendFormat(new CultureInfo("en-US"), "$ POINT COORDINATES\r\n");
				nodeAssign.AppendFormat(new CultureInfo("en-US"), "$ POINT ASSIGNS\r\n");
			}

			Node thisNode = (Node)item;
			NodeXY norbeviaNode = new NodeXY();
			norbeviaNode.dx = thisNode.X;
			norbeviaNode.dy = thisNode.Y;

			// Nodes at the same X and Y share one plan point labelled with the ID of the first
			// such node; e.g. nodes 3 and 9 at one plan position both refer to POINT 3.
			if (!m_NodePlaneNoPool.ContainsKey(norbeviaNode))
			{
				nodeGeneral.AppendFormat(new CultureInfo("en-US"), "  POINT \"{0}\"  {1} {2}\r\n", thisNode.ID, thisNode.X, thisNode.Y);
				m_NodePlaneNoPool.Add(norbeviaNode, thisNode.ID);
			}

			//节点号匹配
			m_N2NPool.Add(thisNode.ID, m_NodePlaneNoPool[norbeviaNode]);

			string strStoryName = "";
			StoryConverter CurStory = (StoryConverter)EtabsService.FindConvert("STORY");
			// The storey is found by the node's elevation; when none matches, an empty storey name
			// is written.
			Story thisStory = CurStory.GetByElev(thisNode.Z);

			if (thisStory != null)
				strStoryName = thisStory.name;

			if(!m_Node2StoryPool.ContainsKey(thisNode.ID))
				m_Node2StoryPool.Add(thisNode.ID, strStoryName);

			// A restraint is written in preference to a spring, and a node with neither gets
			// diaphragm D1.
			Constraint constItem = (Constraint)m_ConstraintList.GetObjectByValue(thisNode.ID);
			Spring sprItem = (Spring)m_SpringList.GetObjectByValue(thisNode.ID);
			if (constItem != null)
			{
				// strConst is read as six 0/1 characters for UX, UY, UZ, RX, RY and RZ; e.g.
				// 111000 gives RESTRAINT "UX UY UZ   " with blanks for the free directions.
				nodeAssign.AppendFormat(new CultureInfo("en-US"),
											"  POINTASSIGN  \"{0}\"  \"{1}\"  RESTRAINT \"{2} {3} {4} {5} {6} {7}\"\r\n",
											m_NodePlaneNoPool[norbeviaNode],
											strStoryName,
											constItem.strConst.Substring(0, 1) == "1" ? "UX" : "",
											constItem.strConst.Substring(1, 1) == "1" ? "UY" : "",
											constItem.strConst.Substring(2, 1) == "1" ? "UZ" : "",
											constItem.strConst.Substring(3, 1) == "1" ? "RX" : "",
											constItem.strConst.Substring(4, 1) == "1" ? "RY" : "",
											constItem.strConst.Substring(5, 1) == "1" ? "RZ" : ""
											);
			}
			else if (sprItem != null)
			{
				nodeAssign.AppendFormat(new CultureInfo("en-US"),
											"  POINTASSIGN  \"{0}\"  \"{1}\" SPUX {2} SPUY {3} SPUZ {4} SPRX {5} SPRY {6} SPRZ {7}\r\n",
											m_NodePlaneNoPool[norbeviaNode],
											strStoryName,
											sprItem.dSDx,
											sprItem.dSDy,
											sprItem.dSDz,
											sprItem.dSRx,
											sprItem.dSRy,
											sprItem.dSRz
											);
			}
			else
			{
				nodeAssign.AppendFormat(new CultureInfo("en-US"),
											"  POINTASSIGN  \"{0}\"  \"{1}\"  DIAPH \"D1\"\r\n",
											(m_NodePlaneNoPool)[norbeviaNode],
											strStoryName
											);
			}

			// Both buffers reach modelBuilder only here, so ExportData must be called once per
			// node; with fewer calls nothing is written.
			if (m_nCurCount == Count)
			{
				modelBuilder.Append(nodeGeneral);
				modelBuilder.Append("\r\n");
				modelBuilder.Append(nodeAssign);
				modelBuilder.Append("\r\n");
			}
		}

		private void UnitConvert(ref Node data)
		{
			data.X = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.X);
			data.Y = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.Y);
		}
		/// <summary>
		/// 根据id得到节点
		/// </summary>
		/// <param name="strNodeID"></param>
		/// <returns></returns>
		public Node GetByID(int strNodeID)
		{
			// Linear scan in storage order; null when no node has this ID.
			int nCount = m_aSIObjects.Count;

			for (int i = 0; i < nCount; i++)
			{
				Node tempNodeItem = m_aSIObjects.GetByIndex(i) as Node;
				if (tempNodeItem.ID.CompareTo(strNodeID) == 0)
				{
					return tempNodeItem;
				}
			}

			return null;
		}
	}
}
