using System;
using System.Globalization;
using System.IO;
using System.Xml;

namespace DataBaseXml
{
    /// <summary>
    /// 截面数据库: the section catalogue, an ArrayOfSectionDB XML file with one SectionData
    /// element per section (Type, Shape, Code, Name and ten sizes in mm, comma separated).
    /// </summary>
    public class SectionDBMgr
    {
        /// <summary>
        /// 单例
        /// </summary>
        private static SectionDBMgr _instance;

        /// <summary>
        /// DataBase截面XML路径
        /// </summary>
        private string m_sXmlFilePath = "DataBaseXml/SectionDB.xml";

        private SectionDBMgr()
        {
        }

        public static SectionDBMgr INST
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new SectionDBMgr();
                }
                return _instance;
            }
        }

        /// <summary>
        /// 设置外部截面XML路径: only the extension is checked, as for materials.
        /// </summary>
        public bool SetXmlFilePath(string sPath)
        {
            sPath = sPath.Trim();
            if (!MaterialDBMgr.CheckPath(sPath))
            {
                return false;
            }
            m_sXmlFilePath = sPath;
            return true;
        }

        /// <summary>
        /// 通过截面名获得截面数据. Data is reset first, so a name not in the catalogue (or no
        /// catalogue file) gives false and ten zero sizes.
        /// </summary>
        public bool GetData(string sSectName, ref SectionData Data)
        {
            Data.Initial();
            XmlElement DataElement = FindInFile(sSectName, out _);
            if (DataElement == null)
            {
                return false;
            }
            string[] sSizes = DataElement.GetAttribute("Size").Split(',');
            double[] dSizes = new double[10];
            for (int i = 0; i < 10 && i < sSizes.Length; i++)
            {
                dSizes[i] = Convert.ToDouble(sSizes[i].Trim(), CultureInfo.InvariantCulture);
            }
            Data.SetData(DataElement.GetAttribute("Type"), DataElement.GetAttribute("Shape"),
                DataElement.GetAttribute("Code"), sSectName, dSizes);
            return true;
        }

        /// <summary>
        /// 设置截面: a section of the same name is rewritten, else one is added. A missing file is
        /// created.
        /// </summary>
        public bool SetData(SectionData Data)
        {
            XmlDocument XmlDoc = File.Exists(m_sXmlFilePath) ? LoadDoc() : NewDoc();
            XmlElement DataElement = FindElement(XmlDoc, Data.sSectName);
            if (DataElement == null)
            {
                DataElement = XmlDoc.CreateElement("SectionData");
                XmlDoc.SelectSingleNode("ArrayOfSectionDB").AppendChild(DataElement);
            }
            string[] sSizes = new string[10];
            for (int i = 0; i < 10; i++)
            {
                sSizes[i] = Data.dSizeList[i].ToString(CultureInfo.InvariantCulture);
            }
            DataElement.SetAttribute("Type", Data.sSectType);
            DataElement.SetAttribute("Shape", Data.sShape);
            DataElement.SetAttribute("Code", Data.sCodeName);
            DataElement.SetAttribute("Name", Data.sSectName);
            DataElement.SetAttribute("Size", string.Join(",", sSizes));
            XmlDoc.Save(m_sXmlFilePath);
            return true;
        }

        /// <summary>
        /// 通过截面名删除截面数据; false when the name is not there.
        /// </summary>
        public bool DeleteData(string sSectName)
        {
            XmlDocument XmlDoc;
            XmlElement DataElement = FindInFile(sSectName, out XmlDoc);
            if (DataElement == null)
            {
                return false;
            }
            DataElement.ParentNode.RemoveChild(DataElement);
            XmlDoc.Save(m_sXmlFilePath);
            return true;
        }

        /// <summary>
        /// The section's element in the catalogue file, or null (also when there is no file).
        /// </summary>
        private XmlElement FindInFile(string sSectName, out XmlDocument XmlDoc)
        {
            XmlDoc = null;
            if (!File.Exists(m_sXmlFilePath))
            {
                return null;
            }
            XmlDoc = LoadDoc();
            return FindElement(XmlDoc, sSectName);
        }

        private XmlDocument LoadDoc()
        {
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            return XmlDoc;
        }

        private static XmlDocument NewDoc()
        {
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.AppendChild(XmlDoc.CreateXmlDeclaration("1.0", "utf-8", ""));
            XmlDoc.AppendChild(XmlDoc.CreateElement("ArrayOfSectionDB"));
            return XmlDoc;
        }

        private static XmlElement FindElement(XmlDocument XmlDoc, string sSectName)
        {
            foreach (XmlNode node in XmlDoc.SelectSingleNode("ArrayOfSectionDB").ChildNodes)
            {
                XmlElement DataElement = node as XmlElement;
                if (DataElement != null && DataElement.GetAttribute("Name") == sSectName)
                {
                    return DataElement;
                }
            }
            return null;
        }
    }
}
