/*
 * Turns paired MATERIAL lines into Material objects and writes each one back as a matching pair.
 * ImportData walks two lines at a time: the first supplies M, W, E, U and A through
 * GiveMaterialProperty, the second the design type and its FY or FC strength. That strength is
 * snapped to the nearest stock grade by GetSteelSerialNumber or GetConcreteSerialNumber and kept
 * in strDBName. UnitConvert rescales the mechanical values before the material is added, and
 * ExportData reads the grade number back out of strDBName to fill FY or FC.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;


namespace Norbevia.Convert.Etabs
{
	public class MaterialConverter : AbsEtabsConverter
	{
		/// <summary>
		/// Set by the first ExportData call on this instance so the header is written only once.
		/// </summary>
		private bool bHadWriteHeader = false;

		protected override void ImportData(List<string> arrLine)
		{
			// Each material takes two consecutive lines; a trailing unpaired line throws when
			// arrLine[i+1] is read.
			for (int i = 0; i < arrLine.Count; i += 2)
			{
				//MATERIAL "4000PSI"  M 0.000233784  W 0.15  E 3604996.5  U 0.2  A 5.5E-06  DESIGNTYPE "CONCRETE"  FY 276000.
				//MATERIAL "A992Fy50"  M 0.000485161  W 0.490000019599608  E 29992424.9  U 0.3  A 1.17E-05  DESIGNTYPE "STEEL" 
				string sTmp = arrLine[i];
				sTmp = sTmp.Replace("\"", "");
				// Double spaces separate fields while a single space joins a key to its value, so
				// after the split a token looks like "E 3604996.5".
				sTmp = sTmp.Replace("  ", "&");
				string[] datalist1 = sTmp.Split('&');

				string sTmp2 = arrLine[i+1];
				sTmp2 = sTmp2.Replace("\"", "");
				sTmp2 = sTmp2.Replace("  ", "&");
				string[] datalist2 = sTmp2.Split('&');

				Dictionary<string, string> data1 = new Dictionary<string, string>();
				Dictionary<string, string> data2 = new Dictionary<string, string>();

				data1 = mySplitEtabs(datalist1, ref data1);
				data2 = mySplitEtabs(datalist2, ref data2);

				// After the quotes are removed, a line MATERIAL  "X"  M ... splits into MATERIAL,
				// X, M ..., so index 1 is the material name.
				string strMatName = datalist1[1];

				// Index 2 of the second line holds key and value together, e.g. DESIGNTYPE STEEL,
				// which is why the cases below name both words.
				string strDesignType = datalist2[2];
				Material curMat = new Material();

				switch (strDesignType)
				{
					case "DESIGNTYPE STEEL":
						CreatNewMaterial(strMatName, curMat);
						GiveMaterialProperty(data1, curMat);
						curMat.matType = MaterialType.STEEL;
						curMat.m_Mat1.strCodeName = "GB12(S)";

						// 获取设计人员输入的钢材等级
						double dStlLevel = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(ConvertTool.ParseDouble(data2["FY"])) / 1000.0;

						// FY is converted as a pressure and divided by 1000; results outside 229
						// to 426 hit continue, which skips UnitConvert and Add, so the material is
						// dropped.
						if ((229 <= dStlLevel) && (dStlLevel <= 426))
						{
							// E.g. 320 lies 25 from both 295 and 345 and gives Q345.
							curMat.m_Mat1.strDBName = GetSteelSerialNumber(dStlLevel);
						}
						else
							continue;
						break;
					case "DESIGNTYPE CONCRETE":
						CreatNewMaterial(strMatName, curMat);
						GiveMaterialProperty(data1, curMat);
						curMat.matType = MaterialType.CONCRETE;
						curMat.m_Mat1.strCodeName = "GB10(RC)";

						// 获取设计人员输入的混凝土等级
						double dConLevel = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(ConvertTool.ParseDouble(data2["FC"])) / 1000.0;

						// Concrete strength scaled the same way must lie in 13 to 86, otherwise
						// the material is dropped; 13 gives C15 and 86 gives C80.
						if ((13 <= dConLevel) && (dConLevel <= 86))
						{
							curMat.m_Mat1.strDBName = GetConcreteSerialNumber(dConLevel);
						}
						else
							continue;

						break;
					case "DESIGNTYPE OTHER":
						CreatNewMaterial(strMatName, curMat);
						GiveMaterialProperty(data1, curMat);
						curMat.matType = MaterialType.OTHER;
						break;
					// Any other design token: the name comes from the line at i+3, the material
					// gets type OTHER and no properties are read.
					default:
						// 已有材料的保存
						string strMaterialDesignType = arrLine[i + 2];
						string sTmp3 = arrLine[i+3];
						sTmp3 = sTmp3.Replace("\"", "");
						sTmp3 = sTmp3.Replace("  ", "&");
						string[] datalist3 = sTmp3.Split('&');
						Dictionary<string, string> data3 = new Dictionary<string, string>();
						data3 = mySplitEtabs(datalist3, ref data3);

						strMatName = datalist3[1];

						CreatNewMaterial(strMatName, curMat);
						curMat.matType = MaterialType.OTHER;					

						// Together with the loop's own step of 2 this moves on to i+4, past the
						// lines read at i+2 and i+3.
						i = i + 2;
						break;
				}
				
				// Runs for every kept material, including OTHER ones whose properties were never
				// assigned.
				UnitConvert(ref curMat);

				if(curMat != null && curMat.ID != 0)
					Add(curMat);
			}
		}

		protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
		{
			if (!bHadWriteHeader)
			{
				modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ MATERIAL PROPERTIES\r\n");
				bHadWriteHeader = true;
			}

			Material thisMat = (Material)item;
			string strMaterialType = "";

			double dDesign = 0.0;
			// The grade is turned back into a strength: the first letter is dropped and the rest
			// scaled by 1000, so Q345 gives 345000 and C30 gives 30000; a name of two characters
			// or fewer, or a result that is not positive, leaves 0.0.
			string matName = thisMat.m_Mat1.strDBName;
			if (matName.Length > 2)
			{
				double dmatLevel = ConvertTool.ParseDouble(matName.Remove(0, 1));
				if (dmatLevel > 0)
				{
					dDesign = dmatLevel * 1000;
				}
			}

			// Every type writes the same property line first, mirroring the first line ImportData
			// reads; concrete then writes its strength as FC, steel as FY, and other types only
			// DESIGNTYPE.
			switch (thisMat.matType)
			{
				case MaterialType.CONCRETE:
					strMaterialType = "CONCRETE";

					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  M {1}  W {2}  TYPE \"ISOTROPIC\"  E {3}  U {4}  A {5}\r\n",
						thisMat.strName.ToUpper(), thisMat.m_Mat1.dDen, thisMat.m_Mat1.dMass, thisMat.m_Mat1.dElast,thisMat.m_Mat1.dPoisn, thisMat.m_Mat1.dThermal);

					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  DESIGNTYPE \"{1}\"  FY 0.0  FC {2}  FYS 0.0\r\n",
						thisMat.strName.ToUpper(), strMaterialType, dDesign);
					break;
				case MaterialType.STEEL:
					strMaterialType = "STEEL";
					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  M {1}  W {2}  TYPE \"ISOTROPIC\"  E {3}  U {4}  A {5}\r\n",
						thisMat.strName.ToUpper(), thisMat.m_Mat1.dDen, thisMat.m_Mat1.dMass, thisMat.m_Mat1.dElast, thisMat.m_Mat1.dPoisn, thisMat.m_Mat1.dThermal);

					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  DESIGNTYPE \"{1}\"  FY {2}  FC 0.0  FYS 0.0\r\n",
						thisMat.strName.ToUpper(), strMaterialType, dDesign);
					break;
				default:
					strMaterialType = "OTHER";
					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  M {1}  W {2}  TYPE \"ISOTROPIC\"  E {3}  U {4}  A {5}\r\n",
						thisMat.strName.ToUpper(), thisMat.m_Mat1.dDen, thisMat.m_Mat1.dMass, thisMat.m_Mat1.dElast, thisMat.m_Mat1.dPoisn, thisMat.m_Mat1.dThermal);

					modelBuilder.AppendFormat(new CultureInfo("en-US"),
						"  MATERIAL  \"{0}\"  DESIGNTYPE \"{1}\"\r\n",
						thisMat.strName.ToUpper(), strMaterialType);
					break;
			}
		}

		/// <summary>
		/// 创建新材料并且给出相应的材料名称
		/// </summary>
		/// <param name="strMaterialName"></param>
		/// <param name="CurMat"></param>
		/// <returns></returns>
		public Material CreatNewMaterial(string strMaterialName, Material CurMat)
		{
			// The ID is one past the count at call time; ImportData adds the material afterwards,
			// so kept materials get 1, 2, 3 in order.
			CurMat.ID = this.Count + 1;
			CurMat.strName = strMaterialName;
			return CurMat;
		}

		/// <summary>
		/// 给材料赋值
		/// </summary>
		/// <param name="dataMap"></param>
		/// <param name="CurMat"></param>
		/// <returns></returns>
		public Material GiveMaterialProperty(Dictionary<string, string> dataMap, Material CurMat)
		{
			// All five keys must be present; a missing one makes the Dictionary indexer throw
			// KeyNotFoundException.
			CurMat.m_Mat1.dDen = ConvertTool.ParseDouble(dataMap["M"]);
			CurMat.m_Mat1.dMass = ConvertTool.ParseDouble(dataMap["W"]);
			CurMat.m_Mat1.dElast = ConvertTool.ParseDouble(dataMap["E"]);
			CurMat.m_Mat1.dPoisn = ConvertTool.ParseDouble(dataMap["U"]);
			CurMat.m_Mat1.dThermal = ConvertTool.ParseDouble(dataMap["A"]);
			return CurMat;
		}

		/// <summary>
		/// 得到软件材料库中现有的钢材等级（235 295 345 390 420）
		/// </summary>
		/// <param name="ds"></param>
		/// <returns></returns>
		public string GetSteelSerialNumber(double ds)
		{
			// Math.Round sends halves to the even integer, then the closest grade is kept; because
			// the test is <=, a tie goes to the later, larger grade. E.g. 320 gives Q345 and 229
			// gives Q235.
			int nCurSert = (int)System.Math.Round((double)ds);
			int[] nAllSert = new int[] { 235, 295, 345, 390,420 };
			string strSerialName = string.Empty;
			int temp = System.Math.Abs(nCurSert - nAllSert[0]);
			int nSerial = 0;
			foreach (int index in nAllSert)
			{
				if (System.Math.Abs(nCurSert - index) <= temp)
				{
					temp = System.Math.Abs(nCurSert - index);
					nSerial = index;
				}
			}
			strSerialName = "Q" + nSerial.ToString();
			return strSerialName;
		}

		/// <summary>
		/// 得到软件材料库中现有的混凝土等级（15 20 25 30 35 40 45 50 55 60 65 70 75 80）
		/// </summary>
		/// <param name="ds"></param>
		/// <returns></returns>
		public string GetConcreteSerialNumber(double ds)
		{
			// Same nearest-grade search; integers never lie midway between these 5-unit steps, so
			// no ties arise. E.g. 22.5 rounds to 22 and gives C20, 27.5 rounds to 28 and gives
			// C30.
			int nCurSert = (int)System.Math.Round((double)ds);
			int[] nAllSert = new int[] { 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 65, 70, 75, 80 };
			string strSerialName = string.Empty;
			int temp = System.Math.Abs(nCurSert - nAllSert[0]);
			int nSerial = 0;
			foreach (int index in nAllSert)
			{
				if (System.Math.Abs(nCurSert - index) <= temp)
				{
					temp = System.Math.Abs(nCurSert - index);
					nSerial = index;
				}
			}
			strSerialName = "C" + nSerial.ToString();
			return strSerialName;
		}

		/// <summary>
		/// 根据id得到材料
		/// </summary>
		/// <param name="strMaterialID"></param>
		/// <returns></returns>
		public Material GetByID(int strMaterialID)
		{
			int nCount = m_aSIObjects.Count;

			for (int i = 0; i < nCount; i++)
			{
				Material tempMatItem = m_aSIObjects.GetByIndex(i) as Material;
				// Linear scan in storage order; null when no material has this ID.
				if(tempMatItem.ID.CompareTo(strMaterialID) == 0)
				{
					return tempMatItem;
				}
			}

			return null;
		}

		/// <summary>
		/// 根据名称得到材料
		/// </summary>
		/// <param name="MatName"></param>
		/// <returns></returns>
		public Material GetByName(string MatName)
		{
			int nCount = m_aSIObjects.Count;

			for (int i = 0; i < nCount; i++)
			{
				Material tempMatItem = m_aSIObjects.GetByIndex(i) as Material;
				string strTempMatName = tempMatItem.strName;
				// String.CompareTo is culture-sensitive and case-sensitive; the first match wins
				// and null means none.
				if (strTempMatName.CompareTo(MatName) == 0)
				{
					return tempMatItem;
				}
			}

			return null;
		}

		/// <summary>
		/// From the file's units to kN and m: E is a force per area, W a force per volume and M a
		/// mass (force by s² per length) per volume.
		/// </summary>
		private void UnitConvert(ref Material data)
		{
			norbevia.convert.CUnitConvert u = norbevia.convert.IUnitMgr.Instance().GeomUnitMgr;
			data.m_Mat1.dElast = u.ConvertPressLoad(data.m_Mat1.dElast);
			data.m_Mat1.dMass = u.ConvertDesityLoad(data.m_Mat1.dMass);
			// M carries one more length in its denominator than W, hence the extra division by the
			// source-to-target length factor.
			data.m_Mat1.dDen = u.ConvertDesityLoad(data.m_Mat1.dDen) / u.LegthSrc2Des;
		}
	}
}
