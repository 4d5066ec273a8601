/*
 * Keeps standard-to-custom size name pairs read from a text file and translates names in either
 * direction. Giving a file name to the constructor loads it at once; otherwise FileName must be
 * set before calling Load or Save. Lookups upper-case both sides before comparing.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Read Section Map File
	/// </summary>
	public class MemberSizeMapFile
	{
		private ArrayList	m_aSizeMaps;
		private string      m_strFileName;
		private bool		m_bLoaded;
		//
		//	Constructor
		//
		public MemberSizeMapFile()
		{
			m_aSizeMaps  = new ArrayList();
		}
		//
		//	Constructor with file name
		//
		public MemberSizeMapFile(string strFileName)
		{
			m_strFileName = strFileName;
			m_aSizeMaps   = new ArrayList();
			m_bLoaded = Load();
		}
		/// <summary>
		/// Return an CustomName by standard name
		/// If the custom name does not exist, it returns strStandardName
		/// </summary>
		public string GetCustomSizeByName(string strStandardName)
		{
			// When there is no usable map the input is returned, so a line holding only W10X12
			// maps W10X12 to itself.
			string strCustomName = strStandardName;
			MemberSizeMap oMap = GetCustomSizeMapByName(strStandardName);
			if (null != oMap)
			{
				if (oMap.CustomName.Length > 1)
					strCustomName = oMap.CustomName;
			}
			return strCustomName;
		}
		public MemberSizeMap GetCustomSizeMapByName(string strStandardName)
		{
			MemberSizeMap	oReturn = null;
			string strUpper = strStandardName.ToUpper();
			foreach(MemberSizeMap	oMap in m_aSizeMaps)
			{
				// Only the first entry with this standard name is checked. If its custom name has
				// fewer than two characters, null comes back even when a later entry has a usable
				// one.
				if (oMap.StandardName.ToUpper().CompareTo(strUpper) == 0)
				{
					if (oMap.CustomName.Length > 1)
						oReturn = oMap;
					return oReturn;
				}
			}
			return oReturn;
		}
		/// <summary>
		/// Return StandardName by Custom Name
		/// If Custom Name does not exist, it returns strCustomName
		/// </summary>
		public string GetStandardSizeByName(string strCustomName)
		{
			string strStandardName = strCustomName;
			MemberSizeMap oMap = GetStandardSizeMapByName(strCustomName);
			if (null != oMap)
				strStandardName = oMap.StandardName;
			return strStandardName;
		}
		public MemberSizeMap GetStandardSizeMapByName(string strCustomName)
		{
			string strUpper = strCustomName.ToUpper();
			foreach(MemberSizeMap	oMao in m_aSizeMaps)
			{
				if (oMao.CustomName.ToUpper().CompareTo(strUpper) == 0)
				{
					return oMao;
				}
			}
			return null;
		}
		//
		//	Load Size Map File
		//
		public bool Load()
		{
		
			bool		bSuccess = false;
			try
			{
				// The list is emptied before reading. A failed read therefore leaves it empty or
				// partly filled, shows the error in a message box and returns false.
				m_aSizeMaps.Clear();
				using (StreamReader oFile = new StreamReader(m_strFileName))
				{
					string strLine;
					while((strLine= oFile.ReadLine()) != null)
					{
						if (strLine.Length == 0 || strLine[0] == ';')	//	Check for valid lines
							continue;
						// Splitting on single spaces keeps empty pieces. "A B" gives A and B,
						// while "A  B" with two spaces gives A and an empty custom name. Tokens
						// past the second are dropped.
						string[]	arr = strLine.Split(' ');
						if (arr.Length >= 2)
						{
							MemberSizeMap oMap = new MemberSizeMap(arr[0], arr[1]);
							m_aSizeMaps.Add(oMap);
						}
						else if (arr.Length == 1)
						{
								MemberSizeMap oMap = new MemberSizeMap(arr[0], "");
								m_aSizeMaps.Add(oMap);
						}
					}
				}
				bSuccess = true;
			}
			catch(System.Exception ex)
			{
				MessageBox.Show(ex.Message, "Error reading Shape Map File");
			}
			return bSuccess;
		}
		//
		//	Save Size Map File
		//
		public bool Save()
		{
			bool		bSuccess = false;
			try
			{
				using (StreamWriter oFile = File.CreateText(m_strFileName))
				{
					foreach(MemberSizeMap oMap in m_aSizeMaps)
					{
						if (null == oMap)
							continue;
						// An entry with an empty custom name is written with a trailing space,
						// which Load splits back into the same pair.
						oFile.WriteLine("{0} {1}", oMap.StandardName, oMap.CustomName);
					}
				}
				bSuccess = true;
			}
			catch( System.Exception ex)
			{
				MessageBox.Show( ex.Message, "Error writing Size Map File");
			}
			return bSuccess;
		}
		public string FileName
		{
			get { return m_strFileName; }
			set { m_strFileName = value; }
		}
	}
}
