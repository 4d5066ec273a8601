/*
 * Keeps one process-wide map from a branch reference number to the link entries stored under it,
 * and writes that map to one XML file or reads it back. The file path is taken from the
 * application path service when the single instance is created. SaveData rebuilds the whole file
 * from the map: each key becomes a Branch element, holding an Href element for each head entry and
 * a Tref element for each other entry. LoadData empties the map and refills it from the file.
 * elemLinkMap starts as null, so a caller assigns ElemLinkMap before calling SaveData or LoadData.
 */
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace DataBaseXml
{
    

    /// <summary>
    /// 分支元件关联数据库
    /// </summary>
    public class BranchLinkMgr
    {
        /// <summary>
        /// 单例
        /// </summary>
        private static BranchLinkMgr _instance;

        /// <summary>
        /// 数据
        /// 结点RefNo，从属RefNO，是否为Head
        /// </summary>
        Dictionary<string, List<LinkData>> elemLinkMap;

        /// <summary>
        /// 路径
        /// </summary>
        private string linkPath = norbevia.util.AppPathService.INST.PdmsBranchLinkFile;

        /// <summary>
        /// 构造
        /// </summary>
        private BranchLinkMgr()
        {
        }

        /// <summary>
        /// 单例
        /// </summary>
        public static BranchLinkMgr INST
        {
            get
            {
                // The instance is created on first access and later reads return that same object,
                // so every caller shares one map and one file path.
                if (_instance == null)
                {
                    // The field initializer reads the path from the path service here, once; the
                    // string kept in linkPath does not follow later changes in that service.
                    _instance = new BranchLinkMgr();
                }
                return _instance;
            }
        }

        /// <summary>
        /// 关联结点的信息（refno，从属分支号，是否为头）
        /// </summary>
        public Dictionary<string,List<LinkData>> ElemLinkMap
        {
            get { return elemLinkMap; }
            // The setter replaces the dictionary itself; SaveData and LoadData work on whichever
            // dictionary is assigned when they run.
            set { elemLinkMap = value; }
        }

        /// <summary>
        /// 保存文件
        /// </summary>
        public void SaveData()
        {
            // A fresh document is built on each save, so the file holds exactly the current map,
            // and keys removed from the map disappear from the file.
            XmlDocument doc = new XmlDocument();
            XmlNode node = doc.CreateXmlDeclaration("1.0", "utf-8", "");
            doc.AppendChild(node);

            XmlElement root = doc.CreateElement("BranchLink");
            doc.AppendChild(root);

            // Keys are written in the dictionary's enumeration order, and a key whose list is
            // empty still gets a Branch element with no children.
            foreach(var branRefNo in ElemLinkMap.Keys)
            {
                XmlElement branNode = doc.CreateElement("Branch");
                XmlAttribute branAttr = doc.CreateAttribute("branRefNo");
                branAttr.Value = branRefNo;
                branNode.Attributes.Append(branAttr);
                root.AppendChild(branNode);

                foreach(var data in ElemLinkMap[branRefNo])
                {
                    XmlElement nodeNode = CreateXmlElement(doc, data);
                    branNode.AppendChild(nodeNode);
                }
            }
            // Save replaces any existing file at linkPath.
            doc.Save(linkPath);
        }

        /// <summary>
        /// 加载文件
        /// </summary>
        public void LoadData()
        {
            // The map is emptied before the existence check, so a missing file leaves an empty map
            // rather than the old entries.
            ElemLinkMap.Clear();

            XmlDocument doc = new XmlDocument();
            // With no resolver, external resources such as DTDs are not fetched while loading.
            doc.XmlResolver = null;
            if (!File.Exists(linkPath))
            {
                return;
            }
            doc.Load(linkPath);

            // The root must be named BranchLink, and each of its children is cast to XmlElement,
            // so every child is expected to be an element.
            XmlNodeList branNodes = doc.SelectSingleNode("BranchLink").ChildNodes;
            foreach(XmlNode branNode in branNodes)
            {
                XmlElement branElem = (XmlElement)branNode;
                // GetAttribute returns an empty string when branRefNo is absent, so such a branch
                // is stored under the empty key.
                string branRefno = branElem.GetAttribute("branRefNo");

                List<LinkData> linkData = new List<LinkData>();

                XmlNodeList nodeNodes = branNode.ChildNodes;
                foreach(XmlNode nodeNode in nodeNodes)
                {
                    // Href and Tref children are read the same way; the element name is ignored
                    // and head status comes only from the IsHead attribute.
                    linkData.Add(GetLinkData(nodeNode));
                }

                // Two Branch elements with the same branRefNo are merged, with the second one's
                // entries appended after the first one's in file order.
                if (ElemLinkMap.ContainsKey(branRefno))
                {
                    ElemLinkMap[branRefno].AddRange(linkData);
                }
                else
                {
                    ElemLinkMap.Add(branRefno, linkData);
                }
            }
        }

        /// <summary>
        /// 建立XmlElement
        /// </summary>
        /// <param name="XmlDoc"></param>
        /// <param name="Data"></param>
        /// <returns></returns>
        private XmlElement CreateXmlElement(XmlDocument XmlDoc, LinkData Data)
        {
            XmlElement node;
            // The element name follows IsHead, giving Href for a head entry and Tref for the rest,
            // but reading back uses only the IsHead attribute.
            if (Data.IsHead)
            {
                node = XmlDoc.CreateElement("Href");
            }
            else
            {
                node = XmlDoc.CreateElement("Tref");
            }
            XmlAttribute refNoAttr = XmlDoc.CreateAttribute("RefNo");
            refNoAttr.Value = Data.nodeRefNo;
            XmlAttribute belongAttr = XmlDoc.CreateAttribute("Belong");
            belongAttr.Value = Data.belongBranch;

            XmlAttribute isHeadAttr = XmlDoc.CreateAttribute("IsHead");
            // The value is written as lowercase true or false, the exact text that GetLinkData
            // compares against.
            isHeadAttr.Value = Data.IsHead ? "true" : "false";

            // Attributes appear in the saved element in this order: IsHead, Belong, RefNo.
            node.Attributes.Append(isHeadAttr);
            node.Attributes.Append(belongAttr);
            node.Attributes.Append(refNoAttr);

            return node;
        }

        /// <summary>
        /// 获取数据
        /// </summary>
        /// <param name="elem"></param>
        /// <returns></returns>
        private LinkData GetLinkData(XmlNode elem)
        {
            LinkData data = new LinkData();
            XmlElement element = (XmlElement)elem;
            data.nodeRefNo = element.GetAttribute("RefNo");
            data.belongBranch = element.GetAttribute("Belong");
            // Only the exact string true counts as a head, so True, 1 or a missing attribute all
            // give false; missing RefNo or Belong attributes become empty strings.
            data.IsHead = element.GetAttribute("IsHead") == "true" ? true : false;
            return data;
        }
    }
}
