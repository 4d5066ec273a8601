/*
 * Converts function records between text lines and SFuncData objects, in both directions. On
 * import, the first line holds the header fields, the second holds the code name and its
 * code-specific design values, and every later line holds curve value pairs. ReadLineCount sizes
 * each record by scanning ahead to the next "FUNC=" or "*" line. ExportData writes the same layout
 * back out. ConvertUnit changes gravity through the unit manager's length conversion, and both
 * directions call it.
 */
#region using

using System;
using System.Collections.Specialized;
using System.Text;
using System.Collections.Generic;
using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;
using Norbevia.DataBase.Jalnodex.Const;
using Norbevia.Util.Central;
using Norbevia.Util;
#endregion
namespace norbevia.convert.jalnodex
{
public class SFuncConverter : AbsNorbeviaConverter
{
	#region 생성자
	public SFuncConverter(string commmand, string desciption, string expression)
		: base(commmand, desciption, expression)
	{
	}
	#endregion;
	
	/// <summary>
	/// lineStrList is one record block sized by ReadLineCount, so index 0 is the header and index 1
	/// is the code line.
	/// </summary>
	protected override void ImportData(StringCollection lineStrList)
	{
		string[] strFuncids = ConvertTool.SplitAndTrim(lineStrList[0], ",");		
		
		SFuncData newFunc = new SFuncData();

        // Drops the five characters "FUNC=" that start each record, so "FUNC=A1" becomes "A1".
        newFunc.p_strName = strFuncids[0].Remove(0, 5);	// NANME_LIST
        newFunc.p_nType = ConvertTool.ParseInt(strFuncids[1]);
		newFunc.p_nMethod = ConvertTool.ParseInt(strFuncids[2]);
		newFunc.p_dScale_Max = ConvertTool.ParseDouble(strFuncids[3]);
		newFunc.p_dGRAV = ConvertTool.ParseDouble(strFuncids[4]);
		newFunc.p_dDR = ConvertTool.ParseDouble(strFuncids[5]);
		newFunc.p_strDes = strFuncids[6];	// 댓글
		
		strFuncids = ConvertTool.SplitAndTrim(lineStrList[1], ",");
		
		newFunc.p_strCodeName = strFuncids[0];
		// For codes other than these, only the code name is read from this line.
		if (newFunc.IsCH2001() || newFunc.IsCH2010())
		{
			// CH2001 and CH2010 lines carry a group at index 1, which shifts the later fields one
			// place right compared with CHSH2003.
			newFunc.p_nGroup = ConvertTool.ParseInt(strFuncids[1]);
			newFunc.p_strLieDu = strFuncids[2];
			newFunc.p_strSite = strFuncids[3];
			newFunc.p_strbFreQuent = strFuncids[4];
			newFunc.p_dDesignT = ConvertTool.ParseDouble(strFuncids[5]);
			newFunc.p_dDesignR = ConvertTool.ParseDouble(strFuncids[6]);
		}
		else if (newFunc.IsCHSH2003())
		{
			newFunc.p_strLieDu = strFuncids[1];
			newFunc.p_strSite = strFuncids[2];
			newFunc.p_strbFreQuent = strFuncids[3];
			newFunc.p_dDesignT = ConvertTool.ParseDouble(strFuncids[4]);
			newFunc.p_dDesignR = ConvertTool.ParseDouble(strFuncids[5]);
		}


		for (int i = 2; i < lineStrList.Count; i++)
		{
			strFuncids = ConvertTool.SplitAndTrim(lineStrList[i], ",");
			// Values are read in pairs, and a lone trailing value is skipped: with five values,
			// pairs (0,1) and (2,3) are added and index 4 is ignored.
			for (int j = 0; j < strFuncids.Length - 1; j += 2)
			{
				double dCurveVal1 = ConvertTool.ParseDouble(strFuncids[j]);
				double dCurveVal2 = ConvertTool.ParseDouble(strFuncids[j + 1]);
				newFunc.AddFuncValue(dCurveVal1, dCurveVal2);
			}
		}
		
		IJalnodexObject obj = (IJalnodexObject)newFunc;
		// Gravity is converted before the object is stored.
		this.ConvertUnit(ref obj);
		AddData((IJalnodexObject)newFunc);		
	}
	
	#region 방향함수

	protected override int ReadLineCount(ref List<string> arrLine, int startIndex)
	{
		int lineIndex = 1;
        for (int i = startIndex + 1; i < arrLine.Count; i++)
		{
			string strLine = arrLine[i].Trim();
            if (strLine.StartsWith("FUNC=") || strLine.StartsWith("*"))
				break;
			++lineIndex;
		}
		return lineIndex;
	}
	

	protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
	{
        // Gravity is converted on a copy before the record is written, the same as when it is read.
        item = new SFuncData((SFuncData)item);
        this.ConvertUnit(ref item);

		SFuncData sfunc = item as SFuncData;
		if (sfunc == null)
			return;		
		
		// Invariant culture keeps '.' as the decimal separator, so the written numbers parse back
		// the same way.
		string output = string.Format(System.Globalization.CultureInfo.InvariantCulture, "FUNC={0}, {1}, {2}, {3}, {4}, {5}, {6}\n"
			, sfunc.p_strName, sfunc.p_nType, sfunc.p_nMethod, sfunc.p_dScale_Max
			, sfunc.p_dGRAV, sfunc.p_dDR, sfunc.p_strDes);
		
		// CH2001 and CH2010 share one layout, which writes GetLieDu() rather than the raw
		// p_strLieDu.
		if (sfunc.IsCH2001())
		{
			output += string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5}, {6}\n"
				, sfunc.p_strCodeName
				, sfunc.p_nGroup
				, sfunc.GetLieDu()
				, sfunc.p_strSite, sfunc.p_strbFreQuent, sfunc.p_dDesignT, sfunc.p_dDesignR);
		}
		else if (sfunc.IsCHSH2003())
		{
			output += string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5}\n"
				, sfunc.p_strCodeName
				, sfunc.p_strLieDu
				, sfunc.p_strSite, sfunc.p_strbFreQuent, sfunc.p_dDesignT, sfunc.p_dDesignR);
		}
		else if (sfunc.IsCH2010())
		{
			output += string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}, {3}, {4}, {5}, {6}\n"
				, sfunc.p_strCodeName, sfunc.p_nGroup, sfunc.GetLieDu(), sfunc.p_strSite, sfunc.p_strbFreQuent, sfunc.p_dDesignT, sfunc.p_dDesignR);
		}		
		else
		{
			output += string.Format("{0}\n"
				, sfunc.p_strCodeName);
		}		

		// Two pairs are written per line, and each line's trailing comma is trimmed. Three pairs
		// give one line of two and one line of one.
		int iWriteCount = 0;
		int iMaxCount = sfunc.p_FuncValueData.Count;
        for (int i = 0; i < iMaxCount; ++i)
		{
			output += string.Format(System.Globalization.CultureInfo.InvariantCulture, "      {0:F8},    {1:F8},", sfunc.p_FuncValueData[i].Key, sfunc.p_FuncValueData[i].Value);
			iWriteCount++;
			if (iWriteCount == 2 || i == iMaxCount - 1)
			{
				iWriteCount = 0;
				output = output.TrimEnd(new char[] { ',' });
				output += "\n";
			}
		}
        modelBuilder.Append(output);
	}
	#endregion

    public int GetCount()
    {
        // dataPool holds the records added through AddData.
        return dataPool.Count;
    }

    protected override void ConvertUnit(ref IJalnodexObject data)
    {
        // The object is cast without a type check, and only p_dGRAV is converted.
        SFuncData func = data as SFuncData;

        func.p_dGRAV = IUnitMgr.Instance().LoadUnitMgr.ConvertLenth(func.p_dGRAV);
    }
}
}
