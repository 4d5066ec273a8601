/*
 * Turns each member line into a Member keyed by its first field and writes members back in the
 * same comma-separated layout; only members listing more than two elements are kept, and
 * IsStartLine stops the command matching longer section names that share its prefix.
 */
using System;
using System.Text;
using System.Globalization;
using System.Collections.Specialized;

using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;


namespace norbevia.convert.jalnodex
{
  /// <summary>
  /// Converts member records: an element number, a reverse flag, then the element numbers from
  /// field 2 onward.
  /// </summary>
  public class MemberConverter : AbsNorbeviaConverter
  {
    public MemberConverter(string commmand, string desciption, string expression)
      : base(commmand, desciption, expression)
    { }

    protected override void ImportData(StringCollection lineStrList)
    {
      string[] list = lineStrList[0].SplitAndTrim(",");

      // The first field serves both as the constructor argument and as nElemK.
      Member Member = new Member(int.Parse(list[0].ToString().Trim(), new CultureInfo("en-US")));

      Member.nElemK = int.Parse(list[0].ToString().Trim(), new CultureInfo("en-US"));
      // Any value other than exactly "NO" marks the member as reversed.
      Member.bReverse = (list[1].ToString().Trim() == "NO") ? false : true;

      int nTemp = 0;
      // Each field is parsed as an en-US integer, so a non-numeric field throws and the member is
      // not stored.
      for (int i = 2; i < list.Length; i++)
      {
        nTemp = int.Parse(list[i].ToString().Trim(), new CultureInfo("en-US"));
        Member.AddElemK(nTemp);
      }

      // Members with two or fewer listed elements are dropped.
      if(Member.lstElemK.Count > 2)
        AddData(Member);
    }

    protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
    {
      Member Member = (Member)item;

      string strElemk = string.Empty;
      // Elements are joined with ", " and no separator follows the last one.
      for (int i = 0; i < Member.lstElemK.Count; i++)
      {
        if (i == Member.lstElemK.Count - 1)
          strElemk = strElemk + Member.lstElemK[i].ToString();
        else
          strElemk = strElemk + Member.lstElemK[i].ToString() + ", ";
      }

      modelBuilder.AppendFormat(new CultureInfo("en-US"),
        "   {0},  {1},  {2}\n",
        Member.nElemK, (Member.bReverse == true) ? "YES" : "NO", strElemk);
    }

    protected override bool IsStartLine(string lineStr)
    {
      // A command such as "*MEMBER" would otherwise also match the "*MEMBER-REBAR" and
      // "*MEMBERTYPE" lines.
      return (lineStr.Length > 0 && lineStr.StartsWith(command) == true
                && lineStr.StartsWith("*MEMBER-REBAR") == false
                && lineStr.StartsWith("*MEMBERTYPE") == false) ? true : false;
    }
  }
}
