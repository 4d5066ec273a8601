/*
 * Turns comma-separated number lists into doubles and matches titles against text. In the lists, a
 * token of the form count@value expands into count copies of value. Every Parse overload splits on
 * commas and sends each token either to double.Parse or to ParseArrangeNotation. The DoubleList,
 * double[], Count and plus-sign helpers all reuse Parse. The FinderTitleFor overloads search the
 * source text without regard to case and pick the longest title it contains.
 */
using System;
using System.Windows.Forms;
using System.Text.RegularExpressions;

namespace BELSAZO.Common.Util
{
	/// <summary>
	/// list에 @ 표시가 있으면  XX@YY 형식으로 XX@YY을 XX번 반복을 해 준다.
	/// </summary>
	public class StringParserBase
	{
		public static System.Collections.ArrayList Parse(string str)
		{
			return Parse(str, 1.0);
		}
		public static int Convert2StringList(string[] arrStringArray, out System.Collections.Generic.List<string> StrDesArray)
		{
			StrDesArray = new System.Collections.Generic.List<string>();

			int MaxIdx = arrStringArray.Length;

			for (int idx = 0; idx < MaxIdx; idx++)
			{
				StrDesArray.Add(arrStringArray[idx]);
			}

			return StrDesArray.Count;
		}

		public static int FinderTitleFor(string Source, System.Collections.Generic.List<string> arrTitle)
		{
			try
			{
				if (Source == null || arrTitle == null)
					return -1;

				int MaxCount = arrTitle.Count;

				// Selection holds the length of the longest title matched so far. Because the
				// comparison is strict, the earlier title wins a tie.
				int Selection = 0;
				int selectionMatched = -1;

				for (int idx = 0; idx < MaxCount; idx++)
				{
					string Title = arrTitle[idx];
					if (FinderTitleFor(Source, Title) == true)
					{
						int CurLength = Title.Length;
						// For "steel beam" with titles ["BEAM", "STEEL BEAM"], both titles match
						// and index 1 is returned because its title is longer.
						if (CurLength > Selection)
						{
							Selection = CurLength;
							selectionMatched = idx;
						}
					}
				}

				return selectionMatched;
			}
			catch
			{
				// A null entry in the list throws inside the loop and ends up here, so the call
				// returns -1 instead of throwing.
				return -1;
			}
		}

		public static bool FinderTitleFor(string strText, string strTitle)
		{
			// Both sides are upper-cased and trimmed, so "  beam " matches "Beam".
			string Text = strText.ToUpper().Trim();
			string Title = strTitle.ToUpper().Trim();

			// A title that is empty after trimming never matches.
			if (Title.Length < 1)
				return false;

			int Finder = Text.IndexOf(Title);

			if (Finder >= 0)
			{
				return true;
			}

			return false;
		}

		public static int FinderTitleFor(string Source, string[] arrStringArray)
		{
			try
			{
				System.Collections.Generic.List<string> arrTitle = null;

				// A null array throws inside Convert2StringList and is caught below, returning -1.
				Convert2StringList(arrStringArray, out arrTitle);

				return FinderTitleFor(Source, arrTitle);
			}
			catch
			{
				return -1;
			}
		}

		public static System.Collections.ArrayList Parse(string str, double scale)
		{
			string temp = str.Trim();
			string[] strs = temp.Split(',');
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			Regex r = new Regex("@");
						 
			for(int i=0 ; i<strs.Length ; i++)
			{
				// Exceptions from ParseArrangeNotation are not caught here, so a malformed
				// count@value token propagates to the caller.
				if(r.IsMatch(strs[i]))
				{
					System.Collections.ArrayList templist = ParseArrangeNotation(strs[i]);
					
					for(int j=0 ; j < templist.Count ; j++)
					{
						list.Add((double)templist[j] * scale);
					}
				}
				else
				{
					try
					{
						double val = double.Parse(strs[i]) * scale ;
						list.Add(val);
					}
					catch
					{
						// A plain token that fails to parse is reported in a message box and
						// skipped, so the returned list can be shorter than the number of tokens.
						MessageBox.Show("Can not parse arrange notation", "Error",MessageBoxButtons.OK , MessageBoxIcon.Error);//Error at Mstning Parse
					}
				}
			}
						
			return list;
		}

		public static System.Collections.ArrayList DigitParse(string str, bool isPositive)
		{
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			// A '-' anywhere in the text rejects the whole input and returns an empty list,
			// without scaling or partial results.
			if(isPositive && str.IndexOf("-") >= 0)
			{
				MessageBox.Show("잘못된 숫자입니다. 0보다 크거나 같은 값을 입력할 수 없습니다.", "Error");
				return list;
			}

			string temp = str.Trim();
			string[] strs = temp.Split(',');
			Regex r = new Regex("@");
						 
			for(int i=0 ; i<strs.Length ; i++)
			{
				if(r.IsMatch(strs[i]))
				{
					System.Collections.ArrayList templist = ParseArrangeNotation(strs[i]);
					
					for(int j=0 ; j < templist.Count ; j++)
					{
						// Values from count@value groups are kept only if they are >= 0, whatever
						// isPositive says; plain tokens are added as parsed.
						if((double)templist[j] >= 0)
						{
							list.Add((double)templist[j]);
						}
					}
				}
				else
				{
					try
					{
						list.Add(double.Parse(strs[i]));
					}
					catch
					{
						MessageBox.Show("Can not parse arrange notation", "Error",MessageBoxButtons.OK , MessageBoxIcon.Error);//Error at Mstning Parse
					}
				}
			}
						
			return list;
		}

		public static Common.Types.DoubleList ParseDoubleList(string str)
		{
			return ParseDoubleList(str, 1);
		}

		public static Common.Types.DoubleList ParseDoubleList(string str, double scale)
		{
			System.Collections.ArrayList array = Parse(str, scale);
			Common.Types.DoubleList doubleList = new Common.Types.DoubleList();
			doubleList.ReadArrayList(array);

			return doubleList;
		}

		public static double[] ParseDoubleArray(string str)
		{
			System.Collections.ArrayList array = Parse(str, 1);

			return (double[])(array.ToArray(typeof(double)));
		}

		public static int Count(string str)
		{
			if (str == null || str == "")
			{
				return 0;
			}
			// Null or empty input returns 0 before Parse can raise its error box; any other text
			// is fully parsed just to count values.
			System.Collections.ArrayList list = Parse(str, 1);
			return list.Count;
		}




		public static double[] ParseDoubleArray(string str, double scale)
		{
			System.Collections.ArrayList array = Parse(str, scale);

			return (double[])(array.ToArray(typeof(double)));
		}
		public static System.Collections.ArrayList ParseContainPlusSign(string str, double scale)
		{
			string temp = str.Trim();
			// Splits on '+' before the comma split, so "1,2+2@3" gives [1, 2, 3, 3].
			string[] strs = temp.Split('+');
			System.Collections.ArrayList list = new System.Collections.ArrayList();

			foreach (string txt in strs)
			{
				list.AddRange(Parse(txt, scale));
			}
			return list;
		}
		public static double[] ParseDoubleArrayContainPlusSign(string str, double scale)
		{
			System.Collections.ArrayList array = ParseContainPlusSign(str, scale);

			return (double[])(array.ToArray(typeof(double)));
		}
		public static double[] ParseDoubleArrayContainPlusSign(string str)
		{
			return ParseDoubleArrayContainPlusSign(str, 1.0);
		}

		private static System.Collections.ArrayList ParseArrangeNotation(string str)
		{
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			string temp = str.Trim();
			string[] notation = temp.Split((char)'@') ;

			// The caller only passes tokens that contain '@', so any length other than 2 means
			// more than one '@'.
			if(notation.Length == 2)
			{
				try
				{
					int count = int.Parse(notation[0]);
					double val = double.Parse(notation[1]);

					for(int i=0 ; i<count ; i++)
					{
						list.Add(val);
					}
				}
				catch(Exception e)
				{
					throw new Exception("Cant parse arrange notation",e);
				}
			}
			else
			{
				throw new Exception("Too many arrange notation", new Exception());
			}

			return list;
		}
	}
}
