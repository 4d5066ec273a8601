/*
 * Reads LOADCASE lines into STLDCase objects and writes them back under one "$ STATIC LOADS"
 * header. ImportData keeps only lines whose first token is LOADCASE, fills each case through
 * ReadData and numbers it one past the current count. The self-weight multiplier travels as text
 * in strDesc from ReadData to ExportData. ExportData maps the type back to a keyword, and
 * GetByName finds a case by its name.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.Etabs
{
	public class LoadCaseConverter : AbsEtabsConverter
	{
		/// <summary>
		/// Set by the first ExportData call on this instance so the header is written only once;
		/// nothing here resets it.
		/// </summary>
		private bool bHadWriteHeader = false;

		protected override void ImportData(List<string> arrLine)
		{
			for (int i = 0; i < arrLine.Count; i ++)
			{
				string sTmp = arrLine[i];
				string[] vals = SplitToSingle(sTmp);

				if (vals[0] != "LOADCASE")
					continue;
				
				STLDCase curStld = new STLDCase();
				ReadData(ref curStld, vals);
								
				if(curStld != null)
				{
					// IDs follow insertion order, so the first case added to an empty converter
					// gets 1, the next 2.
					curStld.ID = this.Count + 1;
					this.Add(curStld);
				}
			}
		}

		protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
		{
			if (!bHadWriteHeader)
			{
				modelBuilder.AppendFormat(new CultureInfo("en-US"), "$ STATIC LOADS\r\n");
				bHadWriteHeader = true;
			}

			STLDCase thisStld = (STLDCase)item;
			string loadCaseType = "";
			// SUPERDEAD and DEAD both import as DEAD, REDUCELIVE as LIVE and NOTIONAL as OTHER, so
			// export writes DEAD, LIVE or OTHER for them; any type not listed here is written as
			// DEAD.
			switch (thisStld.nType)
			{
				case LoadCaseType.DEAD:
					loadCaseType = "DEAD";
					break;
				case LoadCaseType.LIVE:
					loadCaseType = "LIVE";
					break;
				case LoadCaseType.WIND:
					loadCaseType = "WIND";
					break;
				case LoadCaseType.EARTHQUAKE:
					loadCaseType = "QUAKE";
					break;
				case LoadCaseType.SNOW:
					loadCaseType = "SNOW";
					break;
				case LoadCaseType.OTHER:
					loadCaseType = "OTHER";  
					break;
				default:
					loadCaseType = "DEAD";
					break;
			}

			// SELFWEIGHT is the multiplier that import kept in strDesc as "SELFWEIGHT = n", or 1
			// for a case that has none.
			string sSelfWeight = (thisStld.strDesc ?? "").StartsWith("SELFWEIGHT = ") ? thisStld.strDesc.Substring(13) : "1";
			modelBuilder.AppendFormat(new CultureInfo("en-US"), "  LOADCASE \"{0}\"  TYPE  \"{1}\"  SELFWEIGHT  {2}\r\n", thisStld.strName, loadCaseType, sSelfWeight);
		}

		/// <summary>
		/// 加载荷载工况读取字符串信息并写入荷载工况数据信息
		/// </summary>
		/// <param name="CurStld"></param>
		/// <param name="datalist"></param>
		private void ReadData(ref STLDCase CurStld, string[] datalist)
		{
			// Tokens are read by position: 1 is the case name, 3 the type word and 5 the
			// self-weight multiplier, so a line with fewer than six tokens throws on indexing.
			CurStld.strName = datalist[1];

			// A type word outside these cases leaves nType as the new STLDCase had it.
			switch (datalist[3])
			{
				case "DEAD":
					CurStld.nType = LoadCaseType.DEAD;
					break;
				case "SUPERDEAD":
					CurStld.nType = LoadCaseType.DEAD;
					break;
				case "LIVE":
					CurStld.nType = LoadCaseType.LIVE;
					break;
				case "REDUCELIVE":
					CurStld.nType = LoadCaseType.LIVE;
					break;
				case "WIND":
					CurStld.nType = LoadCaseType.WIND;
					break;
				case "QUAKE":
					CurStld.nType = LoadCaseType.EARTHQUAKE;
					break;
				case "SNOW":
					CurStld.nType = LoadCaseType.SNOW;
					break;
				case "NOTIONAL":
					CurStld.nType = LoadCaseType.OTHER;
					break;
				case "OTHER":
					CurStld.nType = LoadCaseType.OTHER;
					break;
			}

			// Stored as text, e.g. a token 1.2 gives "SELFWEIGHT = 1.2", which ExportData writes
			// back as SELFWEIGHT 1.2.
			CurStld.strDesc = "SELFWEIGHT = " + datalist[5];
		}

		/// <summary>
		/// 根据名称得到荷载工况
		/// </summary>
		/// <param name="strStldName"></param>
		/// <returns></returns>
		public STLDCase GetByName(string strStldName, bool bCaseSensitive = true)
		{
			int nCount = m_aSIObjects.Count;

			for (int i = 0; i < nCount; i++)
			{
				STLDCase tempStlItem = m_aSIObjects.GetByIndex(i) as STLDCase;
				string strTempCaseName = tempStlItem.strName;
				// With bCaseSensitive false both names are lowercased before comparing; the first
				// match in storage order wins and null means no match.
				if (!bCaseSensitive)
				{
					strTempCaseName = strTempCaseName.ToLower();
					strStldName = strStldName.ToLower();
				}
				if(strTempCaseName.CompareTo(strStldName) == 0)
				{
					return tempStlItem;
				}
			}

			return null;
		}
	}
}
