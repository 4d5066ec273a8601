/*
 * Holds material property records and stores them in one XML file, which is loaded with
 * XmlDocument on every call; no copy is kept in memory between calls. The file's root is
 * ArrayOfMaterialDB, and its children carry a Type attribute. For any type other than USER, a type
 * element holds code elements keyed by a Code attribute, and each code element holds data elements
 * keyed by Grade. USER data elements sit directly under their type element and are keyed by Name.
 * The GetData overloads read lists or single records from this tree, SetData updates a matching
 * record or appends a new one, and DeleteData removes the first match, with every change saved at
 * once. Numbers are written and parsed with the invariant culture, so the decimal separator in the
 * file is a dot whatever the machine locale.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace DataBaseXml
{
	/// <summary>
	/// 材质数据
	/// </summary>
    public struct MaterialData
    {
		/// <summary>
		/// 材质类型名(RC/STL/USER)
		/// </summary>
		public string sType;
		/// <summary>
		/// 材质编码名
		/// </summary>
		public string sCodeName;
		/// <summary>
		/// 材质数据库名
		/// </summary>
		public string sDBName;
		/// <summary>
		/// 比热(D)
		/// </summary>
		public double dSpheat;
		/// <summary>
		/// 导热系数(D)
		/// </summary>
		public double dHeatco;
		/// <summary>
		/// 弹性系数(D)
		/// </summary>
		public double dElast;
		/// <summary>
		/// 泊松比(D)
		/// </summary>
		public double dPoisn;
		/// <summary>
		/// 密度(D)
		/// </summary>
		public double dDen;
		/// <summary>
		/// 热膨胀系数(D)
		/// </summary>
		public double dThermal;
		/// <summary>
		/// 阻尼比(D)
		/// </summary>
		public double dDamp;
		/// <summary>
		/// 抗剪强度(D)
		/// </summary>
		public double dShear;
        /// <summary>
        /// 复制构造
        /// </summary>
        /// <param name="data"></param>
        public MaterialData(MaterialData data)
        {
            // Each field is copied in turn; the string fields refer to the same string objects as
            // the source, and .NET strings cannot be modified.
            sType = data.sType;
            sCodeName = data.sCodeName;
            sDBName = data.sDBName;
            dSpheat = data.dSpheat;
            dHeatco = data.dHeatco;
            dElast = data.dElast;
            dPoisn = data.dPoisn;
            dDen = data.dDen;
            dThermal = data.dThermal;
            dDamp = data.dDamp;
            dShear = data.dShear;
        }
		/// <summary>
		/// 初始化
		/// </summary>
        public void Initial()
        {
            // A MaterialData made with new or default has null strings; Initial replaces them with
            // empty strings and sets every number to zero.
            sType = string.Empty;
            sCodeName = string.Empty;
            sDBName = string.Empty;
            dSpheat = 0.0;
            dHeatco = 0.0;
            dElast = 0.0;
            dPoisn = 0.0;
            dDen = 0.0;
            dThermal = 0.0;
            dDamp = 0.0;
            dShear = 0.0;
        }
		/// <summary>
		/// 数据设置
		/// </summary>
		/// <param name="sType"></param>
		/// <param name="sCodeName"></param>
		/// <param name="sDBName"></param>
		/// <param name="dSpheat"></param>
		/// <param name="dHeatco"></param>
		/// <param name="dElast"></param>
		/// <param name="dPoisn"></param>
		/// <param name="dDen"></param>
		/// <param name="dThermal"></param>
		/// <param name="dDamp"></param>
		/// <param name="dShear"></param>
        public void SetData(string sType, string sCodeName, string sDBName,
            double dSpheat, double dHeatco, double dElast, double dPoisn, double dDen,
            double dThermal, double dDamp, double dShear)
        {
            // Initial runs first and then every field is overwritten from the arguments, so the
            // struct ends up holding exactly the given values, including any null strings passed
            // in.
            Initial();
            this.sType = sType;
            this.sCodeName = sCodeName;
            this.sDBName = sDBName;
            this.dSpheat = dSpheat;
            this.dHeatco = dHeatco;
            this.dElast = dElast;
            this.dPoisn = dPoisn;
            this.dDen = dDen;
            this.dThermal = dThermal;
            this.dDamp = dDamp;
            this.dShear = dShear;
        }
    }

    /// <summary>
	/// 材质数据库
	/// </summary>
    public class MaterialDBMgr
    {
		/// <summary>
		/// DataBase材质XML路径
		/// </summary>
        private string m_sXmlFilePath;

        public MaterialDBMgr()
        {
            // Each new MaterialDBMgr starts with its own path, this default. The default is
            // relative, so it resolves against the process's current directory.
            m_sXmlFilePath = "DataBaseXml/MaterialDB.xml";
        }
		/// <summary>
		/// 设置外部材质XML路径
		/// </summary>
		/// <param name="sPath"></param>
		/// <returns></returns>
        public bool SetXmlFilePath(string sPath)
        {
            //路径验证
            sPath = sPath.Trim();
            // Only the text of the path is examined here and the file is not opened, so a missing
            // file shows up later, when a load throws. On rejection the previous path stays in
            // effect and false is returned.
            if (!CheckPath(sPath))
            {
                return false;
            }
            // The trimmed path is stored, and every later read or write in this class loads this
            // file anew.
            m_sXmlFilePath = sPath;
            return true;
        }
		/// <summary>
		/// 设置材质
		/// </summary>
		/// <param name="Data"></param>
		/// <returns></returns>
        public bool SetData(MaterialData Data)
        {
            // Only the exact text USER goes to the user branch; RC, STL or any other text goes to
            // the code-based branch, which returns false when no type element has that Type.
            if (Data.sType == "USER")
            {
                return MaterialUser_Add(Data);
            }
            else
            {
                return MaterialRC_STL_Add(Data);
            }
        }
		/// <summary>
		/// 通过材质类型，编码名称，数据库名称获得材质数据
		/// </summary>
		/// <param name="MaterialDataList"></param>
		/// <returns></returns>
        public bool GetData(ref List<MaterialData> MaterialDataList)
        {
            // The caller's list is emptied first, so on return it holds only what this call read.
            MaterialDataList.Clear();

            List<string> sTypeList = new List<string>();
            // Types are gathered in the fixed order RC, STL, USER, so the combined list is grouped
            // by type in that order; a type element with any other Type value is not read here.
            sTypeList.Add("RC");
            sTypeList.Add("STL");
            sTypeList.Add("USER");

            for (int i = 0; i < sTypeList.Count; i++)
            {
                List<MaterialData> MaterialList = new List<MaterialData>();
                // A fresh list is used for each type, so a type with nothing stored adds nothing
                // and does not stop the remaining types from being read.
                if (GetData(sTypeList[i], ref MaterialList))
                {
                    MaterialDataList.AddRange(MaterialList);
                }
            }

            // false means no material of any of the three types was found.
            if (MaterialDataList.Count <= 0)
            {
                return false;
            }

            return true;
        }
		/// <summary>
		/// 通过类型获取材质列表
		/// </summary>
		/// <param name="sType">类型</param>
		/// <param name="MaterialDataList">材质列表</param>
		/// <returns></returns>
        public bool GetData(string sType, ref List<MaterialData> MaterialDataList)
        {
            // Unlike the overload above, this one appends to the caller's list without clearing
            // it. Load reads the whole file and throws if the file is missing or not well-formed
            // XML.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            // SelectSingleNode returns null when the root is not named ArrayOfMaterialDB, so every
            // operation in this class depends on that root name.
            XmlNodeList NodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode node in NodeList)
            {
                // Each child is cast to XmlElement, so the type level of the file must contain
                // only elements; a comment node there would make the cast throw.
                XmlElement domElement = (XmlElement)node;
                string sTempType = domElement.GetAttribute("Type");
                // Every type element whose Type matches is processed, so two elements with the
                // same Type both contribute records.
                if (sTempType == sType)
                {
                    if (sType != "USER")
                    {
                        // For coded types, each code element's Code is read and passed to the
                        // three-argument overload, which loads the file again and appends that
                        // code's grades.
                        XmlNodeList CodeList = domElement.ChildNodes;
                        foreach (XmlNode CodeNode in CodeList)
                        {
                            XmlElement CodeElement = (XmlElement)CodeNode;
                            string sCodeName = CodeElement.GetAttribute("Code");
                            List<MaterialData> TempMaterialList = new List<MaterialData>();
                            if (GetData(sType, sCodeName, ref TempMaterialList))
                            {
                                MaterialDataList.AddRange(TempMaterialList);
                            }
                        }
                    }
                    else
                    {
                        // USER records have no code level, so an empty code name is passed and the
                        // caller's list is filled directly.
                        string sCodeName = string.Empty;
                        GetData(sType, sCodeName, ref MaterialDataList);
                    }
                }
            }

            // This tests the whole list, so items already in it before the call also make the
            // result true.
            if (MaterialDataList.Count > 0)
            {
                return true;
            }

            return false;
        }
		/// <summary>
		/// 通过类型,编码名称获取材质列表
		/// </summary>
		/// <param name="sType"></param>
		/// <param name="sCodeName"></param>
		/// <param name="MaterialDataList"></param>
		/// <returns></returns>
        public bool GetData(string sType, string sCodeName, ref List<MaterialData> MaterialDataList)
        {
            // Like the two-argument form, this overload appends and does not clear the list.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            XmlNodeList NodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode node in NodeList)
            {
                XmlElement domElement = (XmlElement)node;
                string sTempType = domElement.GetAttribute("Type");
                if (sTempType == sType)
                {
                    if (sType != "USER")
                    {
                        XmlNodeList CodeList = domElement.ChildNodes;
                        foreach (XmlNode CodeNode in CodeList)
                        {
                            XmlElement CodeElement = (XmlElement)CodeNode;
                            string sTempCodeName = CodeElement.GetAttribute("Code");
                            // Comparison is exact and case-sensitive, so codes A and a differ, and
                            // every code element whose Code matches is read, so a duplicated code
                            // gives duplicated grades.
                            if (sTempCodeName == sCodeName)
                            {
                                XmlNodeList DataList = CodeElement.ChildNodes;
                                foreach (XmlNode DataNode in DataList)
                                {
                                    MaterialData DataTemp;
                                    DataTemp = new MaterialData();
                                    XmlElement DataElement = (XmlElement)DataNode;
                                    DataTemp.sType = sType;
                                    DataTemp.sCodeName = sCodeName;
                                    // For coded types the record's name comes from the Grade
                                    // attribute.
                                    DataTemp.sDBName = DataElement.GetAttribute("Grade");
                                    DataTemp.dSpheat = Convert.ToDouble(DataElement.GetAttribute("Spheat"), CultureInfo.InvariantCulture);
                                    DataTemp.dHeatco = Convert.ToDouble(DataElement.GetAttribute("Heatco"), CultureInfo.InvariantCulture);
                                    DataTemp.dElast = Convert.ToDouble(DataElement.GetAttribute("Elast"), CultureInfo.InvariantCulture);
                                    DataTemp.dPoisn = Convert.ToDouble(DataElement.GetAttribute("Poisn"), CultureInfo.InvariantCulture);
                                    DataTemp.dDen = Convert.ToDouble(DataElement.GetAttribute("Den"), CultureInfo.InvariantCulture);
                                    DataTemp.dThermal = Convert.ToDouble(DataElement.GetAttribute("Thermal"), CultureInfo.InvariantCulture);
                                    DataTemp.dDamp = Convert.ToDouble(DataElement.GetAttribute("Damp"), CultureInfo.InvariantCulture);
                                    DataTemp.dShear = Convert.ToDouble(DataElement.GetAttribute("Shear"), CultureInfo.InvariantCulture);
                                    MaterialDataList.Add(DataTemp);
                                }
                            }
                        }
                    }
                    else
                    {
                        XmlNodeList DataList = domElement.ChildNodes;
                        foreach (XmlNode DataNode in DataList)
                        {
                            MaterialData DataTemp;
                            DataTemp = new MaterialData();
                            XmlElement DataElement = (XmlElement)DataNode;
                            DataTemp.sType = sType;
                            // USER records carry whatever code name the caller passed, which is
                            // empty when reached from the type-only overload.
                            DataTemp.sCodeName = sCodeName;
                            // USER records take their name from the Name attribute rather than
                            // Grade.
                            DataTemp.sDBName = DataElement.GetAttribute("Name");
                            DataTemp.dSpheat = Convert.ToDouble(DataElement.GetAttribute("Spheat"), CultureInfo.InvariantCulture);
                            DataTemp.dHeatco = Convert.ToDouble(DataElement.GetAttribute("Heatco"), CultureInfo.InvariantCulture);
                            DataTemp.dElast = Convert.ToDouble(DataElement.GetAttribute("Elast"), CultureInfo.InvariantCulture);
                            DataTemp.dPoisn = Convert.ToDouble(DataElement.GetAttribute("Poisn"), CultureInfo.InvariantCulture);
                            DataTemp.dDen = Convert.ToDouble(DataElement.GetAttribute("Den"), CultureInfo.InvariantCulture);
                            DataTemp.dThermal = Convert.ToDouble(DataElement.GetAttribute("Thermal"), CultureInfo.InvariantCulture);
                            DataTemp.dDamp = Convert.ToDouble(DataElement.GetAttribute("Damp"), CultureInfo.InvariantCulture);
                            DataTemp.dShear = Convert.ToDouble(DataElement.GetAttribute("Shear"), CultureInfo.InvariantCulture);
                            MaterialDataList.Add(DataTemp);
                        }
                    }
                }
            }

            if (MaterialDataList.Count > 0)
            {
                return true;
            }

            return false;
        }
		/// <summary>
		/// 通过类型，数据库名称获得材质数据
		/// </summary>
		/// <param name="sType"></param>
		/// <param name="sUserName"></param>
		/// <param name="Data"></param>
		/// <returns></returns>
        public bool GetData(string sType, string sUserName, ref MaterialData Data)
        {
            // An empty code name is passed on. The USER branch ignores it, while for any other
            // type only a code element with an empty or missing Code attribute can match.
            return GetData(sType, "", sUserName, ref Data);
        }

        /// <summary>
        /// 通过类型，编码名称，数据库名称获得材质数据
        /// </summary>
        /// <param name="sType"></param>
        /// <param name="sCodeName"></param>
        /// <param name="sDBName"></param>
        /// <param name="Data"></param>
        /// <returns></returns>
        public bool GetData(string sType, string sCodeName, string sDBName, ref MaterialData Data)
        {
            // Records are searched in file order, and the search stops at the first one whose
            // type, code and name all match.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            XmlNodeList NodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode node in NodeList)
            {
                XmlElement domElement = (XmlElement)node;
                string sTempType = domElement.GetAttribute("Type");
                if (sTempType == sType)
                {
                    if (sType != "USER")
                    {
                        XmlNodeList CodeList = domElement.ChildNodes;
                        foreach (XmlNode CodeNode in CodeList)
                        {
                            XmlElement CodeElement = (XmlElement)CodeNode;
                            string sTempCodeName = CodeElement.GetAttribute("Code");
                            if (sTempCodeName == sCodeName)
                            {
                                XmlNodeList DataList = CodeElement.ChildNodes;
                                foreach (XmlNode DataNode in DataList)
                                {
                                    XmlElement DataElement = (XmlElement)DataNode;
                                    string sTempDBName = DataElement.GetAttribute("Grade");
                                    if (sTempDBName == sDBName)
                                    {
                                        // Fields are written straight into the caller's struct, so
                                        // if a later numeric attribute fails to parse, the fields
                                        // set before it have already changed.
                                        Data.sType = sType;
                                        Data.sCodeName = sCodeName;
                                        Data.sDBName = sDBName;
                                        Data.dSpheat = Convert.ToDouble(DataElement.GetAttribute("Spheat"), CultureInfo.InvariantCulture);
                                        Data.dHeatco = Convert.ToDouble(DataElement.GetAttribute("Heatco"), CultureInfo.InvariantCulture);
                                        Data.dElast = Convert.ToDouble(DataElement.GetAttribute("Elast"), CultureInfo.InvariantCulture);
                                        Data.dPoisn = Convert.ToDouble(DataElement.GetAttribute("Poisn"), CultureInfo.InvariantCulture);
                                        Data.dDen = Convert.ToDouble(DataElement.GetAttribute("Den"), CultureInfo.InvariantCulture);
                                        Data.dThermal = Convert.ToDouble(DataElement.GetAttribute("Thermal"), CultureInfo.InvariantCulture);
                                        Data.dDamp = Convert.ToDouble(DataElement.GetAttribute("Damp"), CultureInfo.InvariantCulture);
                                        Data.dShear = Convert.ToDouble(DataElement.GetAttribute("Shear"), CultureInfo.InvariantCulture);
                                        return true;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        XmlNodeList DataList = domElement.ChildNodes;
                        foreach (XmlNode DataNode in DataList)
                        {
                            XmlElement DataElement = (XmlElement)DataNode;
                            // For USER the code level is skipped and only Name is compared.
                            if (DataElement.GetAttribute("Name") == sDBName)
                            {
                                Data.sType = sType;
                                Data.sCodeName = sCodeName;
                                Data.sDBName = sDBName;
                                Data.dSpheat = Convert.ToDouble(DataElement.GetAttribute("Spheat"), CultureInfo.InvariantCulture);
                                Data.dHeatco = Convert.ToDouble(DataElement.GetAttribute("Heatco"), CultureInfo.InvariantCulture);
                                Data.dElast = Convert.ToDouble(DataElement.GetAttribute("Elast"), CultureInfo.InvariantCulture);
                                Data.dPoisn = Convert.ToDouble(DataElement.GetAttribute("Poisn"), CultureInfo.InvariantCulture);
                                Data.dDen = Convert.ToDouble(DataElement.GetAttribute("Den"), CultureInfo.InvariantCulture);
                                Data.dThermal = Convert.ToDouble(DataElement.GetAttribute("Thermal"), CultureInfo.InvariantCulture);
                                Data.dDamp = Convert.ToDouble(DataElement.GetAttribute("Damp"), CultureInfo.InvariantCulture);
                                Data.dShear = Convert.ToDouble(DataElement.GetAttribute("Shear"), CultureInfo.InvariantCulture);
                                return true;
                            }
                        }
                    }
                }
            }

            // false is returned when nothing matches, and Data is then left exactly as the caller
            // passed it.
            return false;
        }
		/// <summary>
		/// 通过类型，数据库名称删除材质数据
		/// </summary>
		/// <param name="sType"></param>
		/// <param name="sUserName"></param>
		/// <returns></returns>
        public bool DeleteData(string sType, string sUserName)
        {
            // The call forwards an empty code name, which affects only non-USER types, in the same
            // way as the matching GetData overload.
            return DeleteData(sType, "", sUserName);
        }
		/// <summary>
		/// 通过类型，编码名称，数据库名称删除材质数据
		/// </summary>
		/// <param name="sType"></param>
		/// <param name="sCodeName"></param>
		/// <param name="sDBName"></param>
		/// <returns></returns>
        public bool DeleteData(string sType, string sCodeName, string sDBName)
        {
            // The file is loaded, at most one record is removed, and the file is saved only when
            // something was removed, so a miss leaves the file unchanged.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            XmlNodeList NodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode TypeNode in NodeList)
            {
                XmlElement TypeElement = (XmlElement)TypeNode;
                string sTempType = TypeElement.GetAttribute("Type");
                if (sTempType == sType)
                {
                    if (sType != "USER")
                    {
                        XmlNodeList CodeList = TypeElement.ChildNodes;
                        foreach (XmlNode CodeNode in CodeList)
                        {
                            XmlElement CodeElement = (XmlElement)CodeNode;
                            string sTempCode = CodeElement.GetAttribute("Code");
                            if (sTempCode == sCodeName)
                            {
                                XmlNodeList DataList = CodeElement.ChildNodes;
                                foreach (XmlNode DataNode in DataList)
                                {
                                    XmlElement DataElement = (XmlElement)DataNode;
                                    string sTempDBName = DataElement.GetAttribute("Grade");
                                    if (sTempDBName == sDBName)
                                    {
                                        // The method returns right after RemoveChild and Save, so
                                        // the live ChildNodes list is never enumerated after it
                                        // changed. Later duplicates stay in the file, and the code
                                        // element stays even when this was its last grade.
                                        CodeElement.RemoveChild(DataNode);
                                        XmlDoc.Save(m_sXmlFilePath);
                                        return true;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        XmlNodeList DataList = TypeElement.ChildNodes;
                        foreach (XmlNode DataNode in DataList)
                        {
                            XmlElement DataElement = (XmlElement)DataNode;
                            if (DataElement.GetAttribute("Name") == sDBName)
                            {
                                // For USER, the first element whose Name matches is removed and
                                // the file is saved in the same way.
                                TypeElement.RemoveChild(DataNode);
                                XmlDoc.Save(m_sXmlFilePath);
                                return true;
                            }
                        }
                    }
                }
            }

            return false;
        }

		/// <summary>
		/// 材质RC/STL新建
		/// </summary>
		/// <param name="data"></param>
		/// <returns></returns>
        private bool MaterialRC_STL_Add(MaterialData data)
        {
            // When type, code and grade already exist, the grade is updated. Otherwise the grade
            // is added under its code, and the code element is created first if needed. Each of
            // these outcomes saves the file and returns true.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            XmlNodeList XmlNodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode TypeNode in XmlNodeList)
            {
                XmlElement TypeElement = (XmlElement)TypeNode;
                string sTempType = TypeElement.GetAttribute("Type");
                // Only the first type element whose Type equals data.sType is used, because every
                // path out of this block returns.
                if (sTempType == data.sType)
                {
                    XmlNodeList CodeList = TypeElement.ChildNodes;
                    // iIndex counts code elements that did not match; a matching code always
                    // returns inside the loop, so reaching the end means iIndex equals
                    // CodeList.Count.
                    int iIndex = 0;
                    foreach (XmlNode CodeNode in CodeList)
                    {
                        XmlElement CodeElement = (XmlElement)CodeNode;
                        string sTempCode = CodeElement.GetAttribute("Code");
                        //当已有编码名时
                        if (sTempCode == data.sCodeName)
                        {
                            XmlNodeList DataList = CodeElement.ChildNodes;
                            int iTempIndex = 0;
                            foreach (XmlNode DataNode in DataList)
                            {
                                XmlElement DataElement = (XmlElement)DataNode;
                                string sTempDBName = DataElement.GetAttribute("Grade");
                                //当已有材质名时，改写
                                if (sTempDBName == data.sDBName)
                                {
                                    // Convert.ToString with the invariant culture writes a dot
                                    // decimal separator, the same form the GetData overloads parse
                                    // back.
                                    DataElement.SetAttribute("Spheat", Convert.ToString(data.dSpheat, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Heatco", Convert.ToString(data.dHeatco, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Elast", Convert.ToString(data.dElast, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Poisn", Convert.ToString(data.dPoisn, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Den", Convert.ToString(data.dDen, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Thermal", Convert.ToString(data.dThermal, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Damp", Convert.ToString(data.dDamp, CultureInfo.InvariantCulture));
                                    DataElement.SetAttribute("Shear", Convert.ToString(data.dShear, CultureInfo.InvariantCulture));
                                    XmlDoc.Save(m_sXmlFilePath);
                                    return true;
                                }
                                iTempIndex++;
                            }
                            //当没有材质名时，添加
                            if (iTempIndex == DataList.Count)
                            {
                                XmlElement DataElement = XmlDoc.CreateElement("MaterialData");
                                DataElement.SetAttribute("Grade", data.sDBName);
                                DataElement.SetAttribute("Spheat", Convert.ToString(data.dSpheat, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Heatco", Convert.ToString(data.dHeatco, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Elast", Convert.ToString(data.dElast, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Poisn", Convert.ToString(data.dPoisn, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Den", Convert.ToString(data.dDen, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Thermal", Convert.ToString(data.dThermal, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Damp", Convert.ToString(data.dDamp, CultureInfo.InvariantCulture));
                                DataElement.SetAttribute("Shear", Convert.ToString(data.dShear, CultureInfo.InvariantCulture));
                                CodeElement.AppendChild(DataElement);
                                XmlDoc.Save(m_sXmlFilePath);
                                return true;
                            }
                        }
                        iIndex++;
                    }
                    //当没有编码名时，添加
                    if (iIndex == CodeList.Count)
                    {
                        XmlElement CodeElement = XmlDoc.CreateElement("MaterialCode");
                        CodeElement.SetAttribute("Code", data.sCodeName);
                        XmlElement DataElement = XmlDoc.CreateElement("MaterialData");
                        DataElement.SetAttribute("Grade", data.sDBName);
                        DataElement.SetAttribute("Spheat", Convert.ToString(data.dSpheat, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Heatco", Convert.ToString(data.dHeatco, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Elast", Convert.ToString(data.dElast, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Poisn", Convert.ToString(data.dPoisn, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Den", Convert.ToString(data.dDen, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Thermal", Convert.ToString(data.dThermal, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Damp", Convert.ToString(data.dDamp, CultureInfo.InvariantCulture));
                        DataElement.SetAttribute("Shear", Convert.ToString(data.dShear, CultureInfo.InvariantCulture));
                        CodeElement.AppendChild(DataElement);
                        TypeElement.AppendChild(CodeElement);
                        XmlDoc.Save(m_sXmlFilePath);
                        return true;
                    }
                }
            }

            // false means the file has no type element whose Type equals data.sType, and nothing
            // is saved.
            return false;
        }

		/// <summary>
		/// 材质用户新建
		/// </summary>
		/// <param name="data"></param>
		/// <returns></returns>
        private bool MaterialUser_Add(MaterialData data)
        {
            // The same update-or-append steps for USER records, matched by the Name attribute with
            // no code level; data.sType and data.sCodeName are not written to the file.
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.XmlResolver = null;
            XmlDoc.Load(m_sXmlFilePath);
            XmlNodeList XmlNodeList = XmlDoc.SelectSingleNode("ArrayOfMaterialDB").ChildNodes;

            foreach (XmlNode TypeNode in XmlNodeList)
            {
                XmlElement TypeElement = (XmlElement)TypeNode;
                string sTempType = TypeElement.GetAttribute("Type");
                // The Type is fixed to USER here rather than taken from data, and SetData sends
                // only USER records to this method.
                if (sTempType == "USER")
                {
                    XmlNodeList DataList = TypeElement.ChildNodes;
                    int iIndex = 0;
                    foreach (XmlNode DataNode in DataList)
                    {
                        XmlElement DataElement = (XmlElement)DataNode;
                        string sTempDBName = DataElement.GetAttribute("Name");
                        //有同名时
                        if (sTempDBName == data.sDBName)
                        {
                            DataElement.SetAttribute("Spheat", Convert.ToString(data.dSpheat, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Heatco", Convert.ToString(data.dHeatco, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Elast", Convert.ToString(data.dElast, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Poisn", Convert.ToString(data.dPoisn, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Den", Convert.ToString(data.dDen, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Thermal", Convert.ToString(data.dThermal, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Damp", Convert.ToString(data.dDamp, CultureInfo.InvariantCulture));
                            DataElement.SetAttribute("Shear", Convert.ToString(data.dShear, CultureInfo.InvariantCulture));
                            XmlDoc.Save(m_sXmlFilePath);
                            return true;
                        }
                        iIndex++;
                    }
                    //无同名时
                    if (iIndex == DataList.Count)
                    {
                        XmlElement CodeElement = XmlDoc.CreateElement("MaterialData");
                        CodeElement.SetAttribute("Name", data.sDBName);
                        CodeElement.SetAttribute("Spheat", Convert.ToString(data.dSpheat, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Heatco", Convert.ToString(data.dHeatco, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Elast", Convert.ToString(data.dElast, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Poisn", Convert.ToString(data.dPoisn, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Den", Convert.ToString(data.dDen, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Thermal", Convert.ToString(data.dThermal, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Damp", Convert.ToString(data.dDamp, CultureInfo.InvariantCulture));
                        CodeElement.SetAttribute("Shear", Convert.ToString(data.dShear, CultureInfo.InvariantCulture));
                        TypeElement.AppendChild(CodeElement);
                        XmlDoc.Save(m_sXmlFilePath);
                        return true;
                    }
                }
            }
            // false means the file has no USER type element, and nothing is saved.
            return false;
        }

		/// <summary>
		/// 检查路径是否为XML格式
		/// </summary>
		/// <param name="sPath"></param>
		/// <returns></returns>
        internal static bool CheckPath(string sPath)
        {
            // An empty path is rejected at once; SetXmlFilePath trims its input first, so a path
            // of only spaces also ends up here as empty.
            if (sPath == "")
            {
                return false;
            }

            // Everything after the last dot is taken as the extension. For data/Mat.XML that is
            // XML and the path passes; for data/Mat.xmlx it is xmlx and fails. With no dot,
            // LastIndexOf gives -1 and the whole path is compared.
            int iIndex = sPath.LastIndexOf(".");
            string sXmlFile = sPath.Substring(iIndex + 1);
            // Only the spellings xml, XML and Xml are accepted, so other mixed cases such as xMl
            // fail.
            if (sXmlFile != "xml" && sXmlFile != "XML" && sXmlFile != "Xml")
            {
                return false;
            }

            return true;
        }
    }
}
