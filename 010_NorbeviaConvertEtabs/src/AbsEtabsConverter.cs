/*
 * Provides the shared base for the converters that read ETABS-style text lines into database
 * objects and write them back. Each subclass parses lines in ImportData and writes one object in
 * ExportData. This class stores the objects in a SortedList keyed by ID and exposes that list as
 * an ICollection. ImportModel hands the whole line list to ImportData, and ExportModel walks the
 * stored values calling ExportData for each. The static pools are shared by every converter
 * instance, so one converter can record name-to-ID mappings that another reads; InitData clears
 * them all.
 */
namespace Norbevia.Convert.Etabs
{
    using System;
    using System.Text;
    using System.Diagnostics;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Norbevia;
    using BELSAZO.Common;
    using norbevia.convert;
    using Norbevia.DataBase.Jalnodex;


    public abstract class AbsEtabsConverter : ICollection
    {
        
        public EtabsConvertService EtabsService
        {
            get
            {
                return m_Service;
            }
            set
            {
                m_Service = value;
            }
        }

        protected abstract void ImportData(List<string> arrLine);
        protected abstract void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder);

        /// <summary>
        /// Passes the full line list to ImportData and ignores startIndex; the result is always 1,
        /// however many objects were read.
        /// </summary>
        public int ImportModel(ref List<string> arrLine, int startIndex)
        {
            ImportData(arrLine);
            return 1;
        }

        public void ExportModel(ref StringBuilder modelBuilder)
        {
            // Nothing at all is written for an empty collection; otherwise a single CRLF follows
            // the last item.
            if (0 != Count)
            {
                IEnumerator iObject = GetValuesEnumerator();
                while (iObject.MoveNext())
                {
                    IJalnodexObject iMngObj = (IJalnodexObject)iObject.Current;

                    
                    ExportData(iMngObj, ref modelBuilder);
                }
                modelBuilder.Append("\r\n");
            }
        }
        /// <summary>
        /// Objects are keyed by ID, so an object whose ID is already present is dropped and only
        /// trips a Debug.Assert in debug builds; IDs must be unique before calling this.
        /// </summary>
        public void Add(IJalnodexObject oSIObj)
        {
            if (null != m_aSIObjects)
            {
                if (!m_aSIObjects.ContainsKey(oSIObj.ID))
                    m_aSIObjects.Add(oSIObj.ID, oSIObj);
                else
                    Debug.Assert(false);
            }
        }

        /// <summary>
        /// Yields the stored objects only, which is what ExportModel casts to IJalnodexObject.
        /// </summary>
        public IEnumerator GetValuesEnumerator()
        {
            return m_aSIObjects.Values.GetEnumerator();
        }

        /// <summary>
        /// Unlike GetValuesEnumerator, this yields the SortedList's DictionaryEntry pairs of ID and
        /// object.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_aSIObjects.GetEnumerator();
        }
        public Object SyncRoot
        {
            get { return this; }
        }

        public bool IsSynchronized
        {
            get { return false; }
        }

        public int Count
        {
            get { return m_aSIObjects.Count; }
        }

        /// <summary>
        /// Copies DictionaryEntry pairs, not bare objects, because it delegates to the SortedList.
        /// </summary>
        public void CopyTo(Array aArray, int nIndex)
        {
            m_aSIObjects.CopyTo(aArray, nIndex);
        }

        /// <summary>
        /// Splits on single spaces and then drops the empty entries that runs of spaces leave, so
        /// "POINTASSIGN  1" gives two tokens; the previous contents of result are replaced and the
        /// token count is returned.
        /// </summary>
        public int Split(ref List<string> result, string str)
        {
            result = new List<string>();
            string[] temp = str.Split(' ');

            result = temp.ToList();
            result.RemoveAll(RemoveWith);
          
            return result.Count;
            
        }

        /// <summary>
        /// Strips quotes, turns runs of two to four spaces into '&amp;', then splits on both
        /// '&amp;' and single spaces, so each word becomes its own entry. The four-space run is
        /// replaced first because doing two spaces first would turn it into "&amp;&amp;" and an
        /// extra empty entry. Leading spaces or runs longer than four still leave empty entries,
        /// which are kept, so positional indexes depend on the line's spacing.
        /// </summary>
        public string[] SplitToSingle(string str)
        {
            str = str.Replace("\"", "");
            str = str.Replace("    ", "&");
            str = str.Replace("   ", "&");
            str = str.Replace("  ", "&");
            string[] result = str.Split('&',' ');
            
            return result;
        }

        /// <summary>
        /// Uses the same separator rules as SplitToSingle but splits only on '&amp;', so each
        /// keyword stays joined to its value by one space. For example, TYPE "UNIFF"  DIR "GRAV"
        /// becomes the tokens TYPE UNIFF and DIR GRAV, which mySplitEtabs maps as TYPE to UNIFF and
        /// DIR to GRAV.
        /// </summary>
        public Dictionary<string, string> SplitToMap(string str)
        {
            str = str.Replace("\"", "");
            str = str.Replace("    ", "&");
            str = str.Replace("   ", "&");
            str = str.Replace("  ", "&");

            string[] arr = str.Split('&');
     
            Dictionary<string, string> dataMap = new Dictionary<string, string>();

            dataMap = mySplitEtabs(arr, ref dataMap);


            return dataMap;
        }

        /// <summary>
        /// Matches the empty strings that splitting on single spaces leaves between consecutive
        /// spaces.
        /// </summary>
        static bool RemoveWith(string s)
        {
            return s.Equals("") || s.Equals(" ");
        }
     
        /// <summary>
        /// Only tokens containing a space are used; each is split at spaces, and its first two
        /// parts become key and value, so extra words are ignored. A repeated key makes
        /// Dictionary.Add throw ArgumentException. The passed dictionary is filled and also
        /// returned.
        /// </summary>
        public Dictionary<string, string> mySplitEtabs(string[] arr ,ref Dictionary<string, string> dataMap)
        {
            
            foreach (string s in arr)
          {
              if (s.Contains(" "))
              {
                  string[] temp = s.Split(' ');
                  dataMap.Add(temp[0].Trim(), temp[1].Trim());
              }
          }
          return dataMap;
        }



        /// <summary>
        /// Concatenates every digit in the string regardless of position, so "C12B3" gives "123"
        /// and then 123, and separate digit groups merge. The digit string, even when empty, goes
        /// to ConvertTool.ParseInt.
        /// </summary>
        public int PickNumFromString(string strData)
        {

            int nrtn = 0;
            string strTempWork = string.Empty;
            string strTemp = string.Empty;
            for (int nLoopA = 0; nLoopA < strData.Length; nLoopA++)
            {
                int cTmp = strData[nLoopA];

                if ('0' <= cTmp && cTmp <= '9')
                {
                    strTemp += (char)cTmp;
                }
            }

            nrtn = ConvertTool.ParseInt(strTemp);
          
            return nrtn;
        }

        /// <summary>
        /// The pools are static, so they outlive a conversion and are shared across converter
        /// instances; clearing them keeps one model's mappings out of the next. The per-instance
        /// object list is not cleared here.
        /// </summary>
        public void InitData()
        {
            m_N2NPool.Clear();
            m_Node2StoryPool.Clear();
            m_E2EPool.Clear();
            m_PlaneNodeElementPool.Clear();
            m_NodePlaneNoPool.Clear();
            m_A2APool.Clear();
            m_AreaElementPool.Clear();
            m_FrameSectionPool.Clear();
            m_L2LPool.Clear();
            m_LineElementPool.Clear();
            m_NodeMapPool.Clear();
            m_PlaneNodePool.Clear();
            m_StoryPool.Clear();
            m_ThicknessPool.Clear();
            m_ZtoStoryPool.Clear();
        }

        /// <summary>
        /// SortedList keeps objects in ascending ID order, which fixes the order in which
        /// ExportModel writes them.
        /// </summary>
        protected SortedList m_aSIObjects = new SortedList();

        protected EtabsConvertService m_Service = null;

        public EConventCmd Command = EConventCmd.None;


        #region -- 轴网的关系
        /// <summary>
        /// Used as a dictionary key: struct equality compares both doubles exactly, so coordinates
        /// must match exactly to find a node.
        /// </summary>
        public struct NodeXY
        {
            public double dx, dy;
        }
        public struct NodeXYZ
        {
            public double dx, dy, dz;
        }
        /// <summary>
        /// 每一个轴线（X,Y）坐标与节点ID的关系
        /// </summary>
        public static Dictionary<NodeXY, int> m_NodePlaneNoPool = new Dictionary<NodeXY, int>();

        /// <summary>
        /// 空间标高轴网中空间编号与轴线（XY）坐标的关系
        /// </summary>
        public static Dictionary<string, NodeXYZ> m_PlaneNodePool = new Dictionary<string, NodeXYZ>();

        /// <summary>
        /// 每个标高对应的名字
        /// </summary>
        public static Dictionary<double, string> m_StoryPool = new Dictionary<double, string>();

        public static Dictionary<double, string> m_ZtoStoryPool = new Dictionary<double, string>();
        #endregion

        #region <!--节点-->
        /// <summary>
        /// Key of m_NodeMapPool: a node is found only when both the plane point name and the storey
        /// name match, as ConstraintConverter does with a POINTASSIGN line's point and storey
        /// fields.
        /// </summary>
        public struct NodeInformation
        {
            public string PlaneNodeForeignID;//节点的轴线ID
            public string ExistInStory;//节点所处于的标线名
        }

        public static Dictionary<NodeInformation, int> m_NodeMapPool = new Dictionary<NodeInformation, int>();
        #endregion

        #region <!--线单元-->
        public struct LineElementInfo
        {
            public string sType;
            public string snode1;
            public string snode2;
            public string ifLower;
        }

        public static Dictionary<string, LineElementInfo> m_LineElementPool = new Dictionary<string, LineElementInfo>();

        /// <summary>
        /// Key of m_L2LPool; a lookup matches only when both the line name and the storey are
        /// equal.
        /// </summary>
        public struct e2kLine
        {
            public string lineName;
            public string sStory;
        }
        public static Dictionary<e2kLine, int> m_L2LPool = new Dictionary<e2kLine, int>();
        #endregion

        #region <!--面单元-->
        public struct AreaElementInfo
        {
            public string sType;
            public string snPoint;
            public string snode1;
            public string snode2;
            public string snode3;
            public string snode4;
            public string ifLower1;
            public string ifLower2;
        }
        public static Dictionary<string, AreaElementInfo> m_AreaElementPool = new Dictionary<string, AreaElementInfo>();

        /// <summary>
        /// AreaLoadConverter builds this from an AREALOAD line's area name and storey to find the
        /// element ID in m_A2APool.
        /// </summary>
        public struct e2kArea
        {
            public string planeAreaElementName;
            public string existInStory;
        }
        public static Dictionary<e2kArea, int> m_A2APool = new Dictionary<e2kArea, int>();
        #endregion

        #region <!--厚度-->
        public struct ThicknessInfo
        {
            public string sMaterial;
            public string sProptype;
            public string sType;
        }
        public static Dictionary<string, ThicknessInfo> m_ThicknessPool = new Dictionary<string, ThicknessInfo>();


        public struct FrameSection
        {
            public string sMaterial;
            public string sShap;
        }

        public static Dictionary<string, FrameSection> m_FrameSectionPool = new Dictionary<string, FrameSection>();
        #endregion

        #region <!--寻找相应的关系-->
        /// <summary>
        /// 节点和真实节点之间的关系（ID）
        /// </summary>
        public static Dictionary<int, int> m_N2NPool = new Dictionary<int, int>();

        /// <summary>
        /// 节点和楼层名之间的关系（ID）
        /// </summary>
        public static Dictionary<int, string> m_Node2StoryPool = new Dictionary<int, string>();


        /// <summary>
        /// 单元与真实单元之间的关系（ID）
        /// </summary>
        public static Dictionary<int, int> m_E2EPool = new Dictionary<int, int>();
        #endregion

        #region <!--平面节点-->
        /// <summary>
        /// Key of m_PlaneNodeElementPool; all five fields take part in equality, so unused slots
        /// must hold the same value each time for lookups to match.
        /// </summary>
        public struct PlaneNode
        {
            // nStoryDiff is a line's storey offset, 0 for areas.
            public int n1, n2, n3, n4, nStoryDiff;
        }
        public static Dictionary<PlaneNode, int> m_PlaneNodeElementPool = new Dictionary<PlaneNode, int>();
        #endregion


    }
}
