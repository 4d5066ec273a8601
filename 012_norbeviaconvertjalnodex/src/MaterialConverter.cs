/*
 * Reads and writes material records. ImportData reads the fixed fields, then the first material in
 * one of two forms: a code name with a database name, or five numeric properties. For SRC
 * materials it also reads a second material, whose fields start at an index that depends on the
 * first form and on GetVersion(). Units are converted before the material is stored. ExportData
 * converts a copy and writes one line, adding a continuation line for SRC. The FindMat overloads
 * and GetConcMatlId return the ID of the first stored match, or -1.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Collections.Specialized;

using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;


namespace norbevia.convert.jalnodex
{
  public class MaterialConverter : AbsNorbeviaConverter
  {
    public MaterialConverter(string commmand, string desciption, string expression)
      : base(commmand, desciption, expression)
    { }

    /// <summary>
    /// Each material record is taken as one line.
    /// </summary>
    protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
    {
      bool isSRCMatrial = arrLine[startIndex].Split(",".ToCharArray())[1].Trim() == "SRC" ? true : false;

      return 1;
    }

    protected override void ImportData(StringCollection lineStrList)
    {
      string[] list = lineStrList[0].SplitAndTrim(",");

      // The constructor values are placeholders that the fields below overwrite.
      Material material = new Material(0, MaterialType.CONC, "", 0.0, 0.0, false, "", "");

      material.ID = int.Parse(list[0].ToString().Trim(), new CultureInfo("en-US"));  // nID

      string matType = list[1].Trim();
      // A type other than the four listed makes the method return, so that record is not stored.
      switch (matType)
      {
        case "CONC":
          material.matType = MaterialType.CONC;
          break;
        case "SRC":
          material.matType = MaterialType.SRC;
          break;
        case "STEEL":
          material.matType = MaterialType.STEEL;
          break;
        case "USER":
          material.matType = MaterialType.USER;
          break;
        default:
          return;
      }

      material.strName = list[2];  //sName

      material.dSpheat = double.Parse(list[3].ToString().Trim(), new CultureInfo("en-US"));  // dSheat
      material.dHeatco = double.Parse(list[4].ToString().Trim(), new CultureInfo("en-US"));  // dHeatCo
      material.dPlast = list[5];  // dPlast
      // Only the first character of the unit field is kept; an empty field throws.
      material.cTunit = list[6][0];  // cTunit;
      // Any value other than exactly "NO" sets the mass flag.
      material.bMass = list[7] == "NO" ? false : true;  // nMass
      material.dDampRatio = double.Parse(list[8].ToString().Trim(), new CultureInfo("en-US"));  // dDamp

      // A value of 1 means the first material is given by names in list[10] and list[12], with
      // list[11] skipped; any other value means five numbers in list[10] to list[14].
      int nType01 = int.Parse(list[9].ToString().Trim(), new CultureInfo("en-US"));  // nType

      int nInitialIndex = 13; //m_Mat2.DBType 값이 필요 
      int nBaseVersion = GetVersion();
      // For the named form the second material starts at list[13] before version 855 and at
      // list[15] from 855 on; the numeric form always uses 15.
      if (nBaseVersion >= 855)
      {
        nInitialIndex = 15; //m_Mat2.DBType 값이 필요 
      }

      if (nType01 == 1)
      {
        material.m_Mat1.SetData(list[10], list[12]);
      }
      else
      {
        material.m_Mat1.Initial();
        material.m_Mat1.dElast = double.Parse(list[10].ToString().Trim(), new CultureInfo("en-US"));  // dElast
        material.m_Mat1.dPoisn = double.Parse(list[11].ToString().Trim(), new CultureInfo("en-US"));  // dPois
        material.m_Mat1.dThermal = double.Parse(list[12].ToString().Trim(), new CultureInfo("en-US"));  // dTherm
        material.m_Mat1.dDen = double.Parse(list[13].ToString().Trim(), new CultureInfo("en-US"));  // dDen
        material.m_Mat1.dMass = double.Parse(list[14].ToString().Trim(), new CultureInfo("en-US"));  // dMass

        nInitialIndex = 15;
      }

      if (material.matType == MaterialType.SRC)
      {
        // The same rule applies here: 1 reads names at +1 and +3, anything else reads five numbers
        // at +1 to +5, e.g. list[16] to list[20] when the start is 15.
        int nType02 = int.Parse(list[nInitialIndex].ToString().Trim(), new CultureInfo("en-US"));  // nType		
        if (nType02 == 1)
        {
          material.m_Mat2.SetData(list[nInitialIndex + 1], list[nInitialIndex + 3]);
        }
        else
        {
          material.m_Mat2.Initial();
          material.m_Mat2.dElast = double.Parse(list[nInitialIndex + 1].ToString().Trim(), new CultureInfo("en-US"));  // dElast
          material.m_Mat2.dPoisn = double.Parse(list[nInitialIndex + 2].ToString().Trim(), new CultureInfo("en-US"));  // dPois
          material.m_Mat2.dThermal = double.Parse(list[nInitialIndex + 3].ToString().Trim(), new CultureInfo("en-US"));  // dTherm
          material.m_Mat2.dDen = double.Parse(list[nInitialIndex + 4].ToString().Trim(), new CultureInfo("en-US"));  // dDen
          material.m_Mat2.dMass = double.Parse(list[nInitialIndex + 5].ToString().Trim(), new CultureInfo("en-US"));  // dMass				
        }
      }

      IJalnodexObject jalnodex = material;
      // Units are converted on import before storing. After the import the service makes the
      // source units the destination units, so the export conversion changes nothing.
      ConvertUnit(ref jalnodex);

      AddData(material);
    }


    protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
    {
      // Converts a copy, so exporting leaves the stored values.
      item = new Material((Material)item);
      ConvertUnit(ref item);

      Material material = (Material)item;
      // Names longer than 16 characters are cut to 16.
      if (material.strName.Length > 16)
        material.strName = material.strName.Substring(0, 16);

      // The line ends with ", " so that the first material's fields follow directly; field 9 is
      // the form code of the first material.
      string exportLine = string.Format(new CultureInfo("en-US"), "{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, ",
                material.ID, material.matType, material.strName, material.dSpheat, material.dHeatco,
                material.dPlast, material.cTunit, material.bMass ? "YES" : "NO", material.dDampRatio,
                material.m_Mat1.DBTypoe());

      // An empty field sits between the code name and the database name, matching the import that
      // skips list[11].
      if (material.m_Mat1.DBTypoe() == (int)(MatType.DBName))
      {
        exportLine += string.Format("{0},  ,{1}",
                    material.m_Mat1.strCodeName,
                    material.m_Mat1.strDBName);
      }
      else
      {
        exportLine += string.Format(new CultureInfo("en-US"), "{0} , {1}, {2}, {3},{4}",
                 material.m_Mat1.dElast,
                 material.m_Mat1.dPoisn,
                 material.m_Mat1.dThermal,
                 material.m_Mat1.dDen,
                 material.m_Mat1.dMass);
      }


      // SRC lines continue with ",\" and a newline; the second line starts with 1 for the named
      // form and 2 for the numeric form, and import reads anything but 1 as numeric.
      if (material.matType == MaterialType.SRC)
      {
        exportLine += ",\\";
        exportLine += "\n";
        if (material.m_Mat2.DBTypoe() == (int)(MatType.DBName))
        {
          exportLine += string.Format("1, {0},  ,{1}\n",
                      material.m_Mat2.strCodeName,
                      material.m_Mat2.strDBName);
        }
        else
        {
          exportLine += string.Format(new CultureInfo("en-US"), "2, {0} , {1}, {2}, {3},{4}\n",
                   material.m_Mat2.dElast,
                   material.m_Mat2.dPoisn,
                   material.m_Mat2.dThermal,
                   material.m_Mat2.dDen,
                   material.m_Mat2.dMass);
        }
      }

      // For SRC the second line already ends in "\n", so this newline leaves a blank line after
      // the record.
      exportLine += "\n";

      modelBuilder.Append(exportLine);
    }

    public int GetCount()
    {
      return dataPool.Count;
    }

    /// <summary>
    /// Returns the ID of the first CONC material in enumeration order, or -1 if there is none.
    /// </summary>
    public int GetConcMatlId()
    {
      IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
      while (iter.MoveNext() == true)
      {
        Material material = iter.Current as Material;
        if (material.matType != MaterialType.CONC)
          continue;

        return material.ID;
      }

      return -1;
    }


    public int FindMat(MaterialType matType, string strName, string strDBName)
    {
      // The probe carries only the type, name and database name; the match is whatever
      // Material.CompareTo reports as 0.
      Material material = new Material(0, matType, strName, 0.0, 0.0, false, strDBName, "");

      IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
      while (iter.MoveNext() == true)
      {
        Material item = iter.Current as Material;
        if (item.CompareTo(material) == 0)
        {
          return item.ID;
        }
      }

      return -1;
    }

        /// <summary>
        /// Exact, case-sensitive name match; the first one found in enumeration order wins.
        /// </summary>
        public int FindMat(string strName)
        {
            IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
            while (iter.MoveNext() == true)
            {
                Material item = iter.Current as Material;
                if (item.strName == strName)
                {
                    return item.ID;
                }
            }

            return -1;
        }

    public int FindMat(MaterialType matType, string strName, double dElast, double dPoisn, double dThermal, double dDen)
    {
      // The probe is built from the numeric properties, and equality is left to
      // Material.CompareTo.
      Material material = new Material(0, matType, strName, false, dElast, dPoisn, dThermal, dDen);

      IEnumerator<IJalnodexObject> iter = dataPool.Keys.GetEnumerator();
      while (iter.MoveNext() == true)
      {
        Material item = iter.Current as Material;
        if (item.CompareTo(material) == 0)
        {
          return item.ID;
        }
      }

      return -1;          
      
    }

    /// <summary>
    /// Both sub-materials are converted in place whatever the material type: elasticity with the
    /// pressure conversion, density and mass with the density conversion.
    /// </summary>
    protected override void ConvertUnit(ref IJalnodexObject data)
    {
      Material dataTemp = (Material)data;

      dataTemp.m_Mat1.dElast = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(dataTemp.m_Mat1.dElast);
      dataTemp.m_Mat1.dDen = IUnitMgr.Instance().GeomUnitMgr.ConvertDesityLoad(dataTemp.m_Mat1.dDen);
      dataTemp.m_Mat1.dMass = IUnitMgr.Instance().GeomUnitMgr.ConvertDesityLoad(dataTemp.m_Mat1.dMass);

      dataTemp.m_Mat2.dElast = IUnitMgr.Instance().GeomUnitMgr.ConvertPressLoad(dataTemp.m_Mat2.dElast);
      dataTemp.m_Mat2.dDen = IUnitMgr.Instance().GeomUnitMgr.ConvertDesityLoad(dataTemp.m_Mat2.dDen);
      dataTemp.m_Mat2.dMass = IUnitMgr.Instance().GeomUnitMgr.ConvertDesityLoad(dataTemp.m_Mat2.dMass);
    }

  }
}
