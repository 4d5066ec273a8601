/*
 * Static helpers that turn text into bools, doubles and ints and back, split and trim delimited
 * text, join integer collections with commas, and find keywords that follow a space. Number
 * parsing uses en-US rules and returns zero on any failure. Bool text is the pair "YES"/"NO".
 */
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Windows.Forms;

namespace BELSAZO.Common
{
	/// <summary>
	/// Summary description for ConvertTool.
	/// </summary>
	public class ConvertTool
	{
		/// <summary>
		/// Keywords are tried in the order given, and only the first occurrence of each is checked.
		/// A keyword at index 0, or one not preceded by a space, is skipped. Example: in "X PLATE"
		/// the keyword "PLATE" gives 2. The result is -1 when nothing matches or arrType is null.
		/// </summary>
		public static int FindStartIndex(string strLine,params string[] arrType)
		{
			if(arrType != null) {
				for(int i=0; i < arrType.Length; i++) {
					string strKeyWord = arrType[i];
					int findIndex = strLine.IndexOf(strKeyWord);
					if( findIndex > 0 && strLine[findIndex-1] == ' ') return findIndex;
				}
			}
			return -1;
		}
		public static bool ParseBool(string strText)
		{
			// Only the exact uppercase "YES" gives true, so "yes", "Yes" and null all give false.
			if(strText == "YES")
				return true;
			return false;

		}
		public static double ParseDouble(string strText)
		{
			double val = 0;
			try
			{
				// With en-US rules "1.5" parses the same on any machine culture. Any failure, null
				// included, yields 0, so a result of 0 does not show whether parsing worked.
				val = double.Parse(strText, new CultureInfo("en-US"));
			}
			catch(Exception)
			{
				val = 0.0;
			}
			return val;
		}
		public static int ParseInt(string strText)
		{
			int val = 0;
			try
			{
				val = int.Parse(strText, new CultureInfo("en-US"));
			}
			catch(Exception)
			{
				val = 0;
			}
			return val;
		}
		
		public static string BoolString(bool bVal)
		{
			if(bVal)
				return "YES";
			return "NO";
		}
		public static string[] SplitAndTrim(string strText, string separator)
		{
			// Each character of separator is a delimiter on its own. Example: "a, b" with ", "
			// splits into "a", "" and "b". The empty entries are kept.
			string[] val = strText.Split(separator.ToCharArray());
			for( int i=0; i < val.Length; i++)
				val[i] = val[i].Trim();

			return val;
		}

		public static string MakeIntsString(int[] lstKeys)
		{
			string strKey = string.Empty;
			
			if(lstKeys == null)
				return strKey;
			
			for(int i=0; i < lstKeys.Length; i++)
			{
				// Example: {1, 2, 3} gives "1, 2, 3". A null or empty input gives an empty string.
				strKey += string.Format("{0}", lstKeys[i]);
				if(i < lstKeys.Length-1)
					strKey += ", ";
			}
			return strKey;
		}

		public static string MakeIntsString(List<int> lstKeys)
		{
			string strKey = string.Empty;
			
			if(lstKeys == null)
				return strKey;
			
			for(int i=0; i < lstKeys.Count; i++)
			{
				strKey += string.Format("{0}", lstKeys[i]);
				if(i < lstKeys.Count-1)
					strKey += ", ";
			}
			return strKey;
		}

	}//end class
}
