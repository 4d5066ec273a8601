/*
 * Each method passes its string unchanged to the ConvertTool method of the same name and returns
 * that result, so parsing rules and the handling of null or malformed text live there.
 */
namespace BELSAZO.Common
{
	/// <summary>
	/// ConvertTool's text parsing written as string extension methods ("1.5".ParseDouble()).
	/// </summary>
	public static class StringExtension
	{
		public static bool ParseBool(this string strText)
		{
			return ConvertTool.ParseBool(strText);
		}

		public static double ParseDouble(this string strText)
		{
			return ConvertTool.ParseDouble(strText);
		}

		public static int ParseInt(this string strText)
		{
			return ConvertTool.ParseInt(strText);
		}

		public static string[] SplitAndTrim(this string strText, string separator)
		{
			return ConvertTool.SplitAndTrim(strText, separator);
		}
	}
}
