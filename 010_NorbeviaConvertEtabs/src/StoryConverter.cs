/*
 * Builds storeys from ETABS STORY lines and writes them back in top-first order. Import reverses
 * the lines so the base comes first and takes the base elevation from ELEV. It adds each following
 * HEIGHT to a running total to get absolute elevations, converts them to internal length units and
 * names storeys from their IDs. Export inserts each storey at a fixed offset just after the
 * header, so later storeys land above earlier ones. The base gets an ELEV line and every other
 * storey a HEIGHT taken from the previously exported elevation. The four lookups are linear scans
 * that return the first match or null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using System.Globalization;
using BELSAZO.Common;

namespace Norbevia.Convert.Etabs
{

    public class StoryConverter : AbsEtabsConverter 
    {
            
        /// <summary>
        /// Names are built on import as ID plus "F", so the storey is found as, say, "2F" rather
        /// than by its file label; use GetByForeignID for the label.
        /// </summary>
        public Norbevia.DataBase.Jalnodex.Story GetByName(string strStoryName)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Story curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Story;
                string strName = curNode.name;
                if (strName.CompareTo(strStoryName) == 0)
                {
                    return curNode;
                }
            }

            return null;
        }
        public Norbevia.DataBase.Jalnodex.Story GetByID(int iID)
        {
            int iCount = m_aSIObjects.Count;
            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Story curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Story;
                int ID = curNode.ID;
                if (ID==iID)
                {
                    return curNode;
                }
            }

            return null;
        }
        /// <summary>
        /// Compares with ==, an ordinal match, unlike the CompareTo used in GetByName.
        /// </summary>
        public Norbevia.DataBase.Jalnodex.Story GetByForeignID(string sFID)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Story curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Story;
                string foreignid = curNode.ForeignID;
                if (foreignid == sFID)
                {
                    return curNode;
                }
            }

            return null;
        }
        /// <summary>
        /// 通过绝对标高获取层
        /// </summary>
        /// <param name="dElev"></param>
        /// <returns></returns>
        public Norbevia.DataBase.Jalnodex.Story GetByElev(double dElev)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Story curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Story;
                // Matches within 1e-5; an elevation that matches nothing gives null.
                if (Math.Abs(dElev - curNode.elevation) < 0.00001)
                    return curNode;
            }
            return null;
        }
        bool bHadWriteHeader = false;
        /// <summary>
        /// Offset in the builder just after the header; every storey line is inserted here, which
        /// keeps the order right only while nothing is inserted before this offset.
        /// </summary>
        int m_nStoryPos = 0;
        /// <summary>
        /// Elevation of the previously exported storey, used to turn absolute elevations back into
        /// heights; it is never reset, so export expects storeys in ascending order.
        /// </summary>
        double m_dBelowElev = 0;
        protected override void ImportData(List<string> arrLine)
        {
            double dHigh = 0;//累积标高
            // List.Reverse works in place, so the caller's list is reversed too; lines given
            // top-first are then processed from the base up.
            arrLine.Reverse();//反转

            for (int i = 0; i < arrLine.Count; i++)//叠加生成绝对标高
            {

                string curline = arrLine[i];
                string[] curData = SplitToSingle(curline);          
               // 基准高。
                if (i == 0 && curData[2]!="ELEV")return;
                //实例化
                Norbevia.DataBase.Jalnodex.Story curStory=new Norbevia.DataBase.Jalnodex.Story();
                // The file label is kept as ForeignID, and the name is built from the new ID, so
                // the first storey read (the base) is "1F".
                curStory.ForeignID = curData[1];//ForeignID
                curStory.ID=Count+1;//ID
                curStory.name=curStory.ID+"F";//name
                // ELEV sets the running total and any other keyword adds field 3 to it. Example:
                // top-first lines HEIGHT 3, HEIGHT 4, ELEV 0 give 1F at 0, 2F at 4 and 3F at 7.
                if( curData[2]=="ELEV")
                {
                    dHigh = ConvertTool.ParseDouble(curData[3]);
                }
                else
                {
                    //积累标高
                    dHigh += ConvertTool.ParseDouble(curData[3]);
                }
                // The running total is kept in file units and converted only when stored, so each
                // storey's elevation is converted from its full height above the datum.
                curStory.elevation = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(dHigh);
                Add(curStory);
            }
        }

        protected override void ExportData(Norbevia.DataBase.Jalnodex.IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            Norbevia.DataBase.Jalnodex.Story jalnodexData=(Norbevia.DataBase.Jalnodex.Story)item;
            if(!bHadWriteHeader)
            {
              modelBuilder.AppendFormat(new CultureInfo("en-US"),  "$ STORIES - IN SEQUENCE FROM TOP\r\n");
              bHadWriteHeader=true;
              // Taken after the header is appended, so every storey line lands between the header
              // and whatever follows.
              m_nStoryPos = modelBuilder.Length;
              // Storeys come base first; the base gets its absolute ELEV, each one above the
              // HEIGHT over the storey below, and each is put ahead of the one below it.
              modelBuilder.Insert(m_nStoryPos, string.Format(new CultureInfo("en-US"),
                "  STORY \"{0}\"  ELEV {1}\r\n", jalnodexData.name, jalnodexData.elevation));
            }
            else
                modelBuilder.Insert(m_nStoryPos, string.Format(new CultureInfo("en-US"),
                "  STORY \"{0}\"  HEIGHT {1}  MASTERSTORY \"Yes\"\r\n",
                jalnodexData.name, jalnodexData.elevation - m_dBelowElev));
            // Example: exporting elevations 0, 4, 7 in that order writes 1F ELEV 0, then inserts
            // 2F HEIGHT 4 above it, then 3F HEIGHT 3 above that.
            m_dBelowElev = jalnodexData.elevation;

        }
    }
}
