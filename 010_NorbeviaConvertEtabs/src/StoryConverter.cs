using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using System.Globalization;
using BELSAZO.Common;

namespace Norbevia.Convert.Etabs
{

    /// <summary>
    /// Storeys are kept bottom-up: ID 1 is the base, and elevation rises with ID.
    /// </summary>
    public class StoryConverter : AbsEtabsConverter 
    {
            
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
        /// 返回的是稍高一层的地方。
        /// </summary>
        /// <param name="dElev"></param>
        /// <returns></returns>
        public Norbevia.DataBase.Jalnodex.Story GetByElev(double dElev)
        {
            int iCount = m_aSIObjects.Count;

            for (int i = 0; i < iCount; i++)
            {
                Norbevia.DataBase.Jalnodex.Story curNode = m_aSIObjects.GetByIndex(i) as Norbevia.DataBase.Jalnodex.Story;
                // Matches within 1e-5 and returns the storey above it; the top storey, or an
                // elevation that matches nothing, gives null.
                if (Math.Abs(dElev - curNode.elevation) < 0.00001)
                {
                    if (i + 1 < iCount)
                    {
                        Norbevia.DataBase.Jalnodex.Story mStory = m_aSIObjects.GetByIndex(i + 1) as Norbevia.DataBase.Jalnodex.Story;
                        return mStory;
                    }
                    else return null;
                }
            }
            return null;
        }
        bool bHadWriteHeader = false;
        protected override void ImportData(List<string> arrLine)
        {
            double dHigh = 0;//累积标高
            // The file lists storeys from the top, so reversing puts the base first and heights
            // accumulate upward. This reverses the caller's list in place.
            arrLine.Reverse();//反转

            for (int i = 0; i < arrLine.Count; i++)//叠加生成绝对标高
            {

                string curline = arrLine[i];
                string[] curData = SplitToSingle(curline);          
               // 基准高。
                if (i == 0 && curData[2]!="ELEV")return;
                //实例化
                Norbevia.DataBase.Jalnodex.Story curStory=new Norbevia.DataBase.Jalnodex.Story();
                curStory.ForeignID = curData[1];//ForeignID
                curStory.ID=Count+1;//ID
                // Names are generated ("1F", "2F", ...), and the file's label is kept only as
                // ForeignID.
                curStory.name=curStory.ID+"F";//name
                if( curData[2]=="ELEV")
                {
                    dHigh = ConvertTool.ParseDouble(curData[3]);
                }
                else
                {
                    //积累标高
                    dHigh += ConvertTool.ParseDouble(curData[3]);
                }
                curStory.elevation = dHigh;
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
            }    
            double elev = jalnodexData.elevation;
            // m_aSIObjects[ID-1] is the storey one above (index = ID-1). With the elevations
            // above, storey 2 writes 6.5-3.5=3.0. For the top storey, elev stays its own
            // elevation, so its height is written as 0.
            if (jalnodexData.ID > 1 && jalnodexData.ID <= m_aSIObjects.Count)
            {
                Norbevia.DataBase.Jalnodex.Story strNext = (Norbevia.DataBase.Jalnodex.Story)m_aSIObjects[jalnodexData.ID - 1];
                elev = strNext.elevation;
            }
            // Only a storey literally named BASE gets an absolute ELEV; the imported names like
            // "1F" are written with HEIGHT.
            if (jalnodexData.name == "BASE")
                modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  STORY \"{0}\"  ELEV {1}\r\n",
                "BASE", jalnodexData.elevation);
            else
                modelBuilder.AppendFormat(new CultureInfo("en-US"),
                "  STORY \"{0}\"  HEIGHT {1}  MASTERSTORY \"Yes\"\r\n",
                jalnodexData.name, elev - jalnodexData.elevation);

        }
    }
}
