using System.Text.RegularExpressions;

namespace BELSAZO.Common.Util
{
	/// <summary> 텍스트 일치 판별 유틸리티 </summary>
	public class TextMatch
	{
		public TextMatch()
		{}

		/// <summary> 숫자에 해당하는 문자열인지 판별 </summary>
		public static bool IsValueType(string text)
		{
			// Accepts an optional minus sign, digits with an optional fraction, and an optional
			// exponent; a leading '+' or a bare '.5' does not match.
			return Regex.IsMatch(text, @"^-?[0-9]+(\.[0-9]+)?((e|E)\+?-?[0-9]+)?$");
		}
	}
}
