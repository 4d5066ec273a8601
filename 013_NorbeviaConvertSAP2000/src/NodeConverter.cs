/*
 * Reads SAP2000 joint rows into Node objects and records each joint name with its node ID in
 * m_NodeMap, which element tables later resolve against. It also writes nodes back as a joint
 * coordinate table. Node IDs are the 1-based position of each line in the import, coordinates are
 * converted to the service's length unit, and export writes each node's ID as its joint name.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using norbevia.convert;

using Norbevia.DataBase.Jalnodex;
using Norbevia.Convert.SAP2000;
using BELSAZO.Common;

namespace Norbevia.Convert.SAP2000
{
    public class NodeConverter : AbsSAP2000Converter
    {
        /// <summary>
        /// Set to the line's position before each row, so a skipped row leaves a gap: if the third
        /// row is spherical, the IDs are 1, 2, 4.
        /// </summary>
        private int m_iNodeKey = 1;//唯一索引
        private bool bHadWriteHeader = false;

        protected override void ImportData(List<string> arrLine)
        {
            // Clearing here drops joint names from any earlier import, so element tables must be
            // imported after this.
            m_NodeMap.Clear();//清空之前保存的节点
            //sap2000采用节点名称保存节点对象
            //但是层和构件采用节点名称保存

            for (int i=0;i<arrLine.Count;i++)
            {
                //顺序排列
                m_iNodeKey = i+1;
                //整行字符串
                string strLront = arrLine[i];
                Node node = ReadData(strLront);
                if (node != null)
                    Add(node);
            }
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            // The header is written once per converter instance, on the first exported node.
            if (!bHadWriteHeader)
            {
                modelBuilder.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "TABLE:  \"JOINT COORDINATES\"\r\n");
                bHadWriteHeader = true;
            }
            Node data = (Node)item;
            // The same X, Y and Z are written as both local and global values, with no conversion
            // back from import units. en-US keeps '.' as the decimal separator.
            modelBuilder.AppendFormat(CultureInfo.CreateSpecificCulture("en-US"), "   Joint={0}   CoordSys=GLOBAL   CoordType=Cartesian   XorR={1}   Y={2}   Z={3}   SpecialJt=No   GlobalX={1}   GlobalY={2}   GlobalZ={3}\r\n",
                data.ID, data.X, data.Y, data.Z);
        }
        ///////////////////////////////////////////////////////////////////////

        private Node ReadData(string strText)
        {
            //数据格式类似
            //$节点名字 [全局坐标系字符串 局部坐标系字符串 S4S坐标字符串 X坐标 Y坐标 Z坐标] 特殊点字符串 全局X 全局Y 全局Z
            //Joint=4  CoordSys=GLOBAL  CoordType=Cartesian X=4 Y=2.67 Z=0 SpecialJt=No GlobalX=4 GlobalY=2.67 GlobalZ=0

            Dictionary<string, string> map = SplitAndTrimByS2KFormat(strText);
            //坐标系统类型 笛卡尔，圆柱，球
            if (map["CoordType"] == "Cartesian")
            {
                Node nd = new Node();
                nd.ID = m_iNodeKey;

                // Ordinary joints take the Global columns when present; special joints use XorR, Y
                // and Z directly.
                if (map["SpecialJt"] == "No")
                {
                    nd.X = ConvertTool.ParseDouble((map.ContainsKey("GlobalX")) ? map["GlobalX"] : map["XorR"]);
                    nd.Y = ConvertTool.ParseDouble((map.ContainsKey("GlobalY")) ? map["GlobalY"] : map["Y"]);
                    nd.Z = ConvertTool.ParseDouble((map.ContainsKey("GlobalZ")) ? map["GlobalZ"] : map["Z"]);
                }
                else
                {
                    nd.X = ConvertTool.ParseDouble(map["XorR"]);
                    nd.Y = ConvertTool.ParseDouble(map["Y"]);
                    nd.Z = ConvertTool.ParseDouble(map["Z"]);
                }

                // Only Cartesian and cylindrical rows register a joint name. Spherical and other
                // types return null and are left out of both the collection and m_NodeMap.
                m_NodeMap.Add(map["Joint"], m_iNodeKey);
                this.UnitConvert(ref nd);//单位转换
                return nd;
            }
            else if (map["CoordType"] == "Cylindrical")
            {
                Node nd = new Node();
                
                nd.ID = m_iNodeKey;
                // Special and other cylindrical joints alike prefer the Global columns. Cylindrical
                // values are stored as X, Y and Z without conversion.
                nd.X = ConvertTool.ParseDouble((map.ContainsKey("GlobalX")) ? map["GlobalX"] : map["XorR"]);
                nd.Y = ConvertTool.ParseDouble((map.ContainsKey("GlobalY")) ? map["GlobalY"] : map["Y"]);
                nd.Z = ConvertTool.ParseDouble((map.ContainsKey("GlobalZ")) ? map["GlobalZ"] : map["Z"]);

                m_NodeMap.Add(map["Joint"], m_iNodeKey);
                this.UnitConvert(ref nd);
                return nd;
            }
            else if(map["CoordType"]=="Spherical")
            {
                return null;
            }
            return null;
        }

        /// <summary>
        /// Each coordinate goes through the same length conversion.
        /// </summary>
        private void UnitConvert(ref Node data)
        {
            data.X = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.X);
            data.Y = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.Y);
            data.Z = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(data.Z);
        }
    }
}
