using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using BELSAZO.Common.Types;
using System.Collections.Specialized;
using System;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 절점의 임포트 익스포트
    /// </summary>
    public class NodeConverter : AbsNorbeviaConverter
    {
        /// <summary>
        /// 생성자
        /// </summary>
        /// <param name="commmand">커맨드</param>
        /// <param name="desciption">설명용</param>
        /// <param name="expression">표현식</param>
        public NodeConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }
        /// <summary>
        /// 입력된 구절을 레퍼런스로 전달된 타입에 맞는 오브젝트로 바꾸는 역할
        /// </summary>
        /// <param name="lineStrList">임포트할 데이터 구절,  </param>
        protected override void ImportData(StringCollection lineStrList)
        {
            // Expected fields are ID, X, Y and Z. A line with fewer than four fields throws
            // IndexOutOfRangeException.
            string[] tmp = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            Node node = new Node();
            // The en-US culture makes '.' the decimal separator whatever the machine locale, so
            // "1.5" never parses as 15.
            node.ID = int.Parse(tmp[0].ToString().Trim(), new CultureInfo("en-US"));
            node.X = double.Parse(tmp[1].ToString().Trim(), new CultureInfo("en-US"));
            node.Y = double.Parse(tmp[2].ToString().Trim(), new CultureInfo("en-US"));
            node.Z = double.Parse(tmp[3].ToString().Trim(), new CultureInfo("en-US"));

            IJalnodexObject tmpNode = node;
            // Converts the node in place, because tmpNode and node are the same object.
            ConvertUnit(ref tmpNode);

            this.AddData(node);
        }
        /// <summary>
        /// 액티브 모델에 들어있는 내용을 지정된 스트링빌더의 내용으로 저장
        /// </summary>
        /// <param name="modelBuilder">현재 모델의 저장된 내용</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // Converts a copy, so the stored node keeps its coordinates.
            item = new Node((Node)item);
            this.ConvertUnit(ref item);
            Node node = (Node)item;
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   {0},  {1},  {2},  {3}\n", node.ID, node.X, node.Y, node.Z);
        }
        /// <summary>
        /// 명력어에 따라 들어오는 데이터의 단위가 다를수 있기 때문에 단위변환을 적용시킨다.
        /// </summary>
        /// <param name="data">단위를 변경을 요구하는 절점 인스턴스</param>
        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            Node tmp = (Node)data;
            tmp.X = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(tmp.X);
            tmp.Y = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(tmp.Y);
            tmp.Z = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(tmp.Z);
        }

        /// <summary>
        /// Groups nodes into storeys by Z. Heights are first rounded to one decimal. Each sorted
        /// height is then merged into the last kept height while it lies within the tolerance of
        /// that kept height. Example with tolerance 0.5: heights 3.0, 3.2 and 3.6 give 3.0 holding
        /// both 3.0 and 3.2, plus 3.6, because 3.6 is not less than 3.5.
        /// </summary>
        public Dictionary<double, List<Node>> GetStoryNodeMap(double tolerance)
        {
            Dictionary<double, List<Node>> nodeMap = new Dictionary<double, List<Node>>();
            IEnumerator<IJalnodexObject> iter = this.dataPool.Keys.GetEnumerator();
            DoubleList zList = new DoubleList();
            double zValue;
            while (iter.MoveNext())
            {
                Node node = (Node)iter.Current;
                zValue = Math.Round(node.Z, 1);
                if (!nodeMap.ContainsKey(zValue))
                {
                    List<Node> lst = new List<Node>();
                    nodeMap.Add(zValue, lst);

                    zList.Add(zValue);
                }

                nodeMap[zValue].Add(node);
            }

            // With no nodes, an empty map is returned before zList[0] would be read.
            if (zList.Count == 0)
            {
                return nodeMap;
            }

            zList.Sort();
            double prevZ = zList[0];
            for (int i = 1; i < zList.Count; ++i)
            {
                double currZ = zList[i]; //자신
                // prevZ changes only when a new storey starts. The span of a storey is therefore
                // measured from its lowest height, not from the neighbouring height.
                if (currZ < (prevZ + tolerance))
                {
                    List<Node> moveNodes = nodeMap[currZ];
                    nodeMap.Remove(currZ);

                    nodeMap[prevZ].AddRange(moveNodes);
                }
                else
                {
                    prevZ = currZ;
                }
            }

            return nodeMap;
        }

        /// <summary>
        /// 노드의 좌표를 입력하면 노드 풀에 이미 존재하는지 여부를 위치 검사한다
        /// </summary>
        /// <param name="x">노드의 x좌표</param>
        /// <param name="y">노드의 y좌표</param>
        /// <param name="z">노드의 z좌표</param>
        /// <returns>0보다 클경우 풀에 존재하고 있는 노드의숫자, -1일 경우 검색실패</returns>
        public int FindNode(double x, double y, double z)
        {
            Node findNode = new Node(0, x, y, z);
            // Linear scan over every node, so one lookup costs time proportional to the node
            // count. The match is decided by Node.IsSame.
            foreach (Node node in this.dataPool.Keys)
            {
                if (node.IsSame(findNode))
                {
                    return node.ID;
                }
            }

            return -1;
        }
    }
}
