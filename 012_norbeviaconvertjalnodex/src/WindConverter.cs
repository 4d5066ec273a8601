using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Code wind loads: the code and description line, the line of wind parameters, then the
    /// record's further lines as they are held. Written only; import reads nothing.
    /// </summary>
    public class WindConverter : AbsNorbeviaConverter
    {
        public WindConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList) { }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            WindCodeLoad wind = (WindCodeLoad)item;
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "   {0}, {1}\n   {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9},{10}\n",
                wind.m_strCode, wind.m_Desp, wind.m_strRC, wind.m_dBWP, wind.m_dTOPO, wind.m_dWPCX, wind.m_dWPCY,
                wind.m_dLPCX, wind.m_dLPCY, wind.m_dDAMP, wind.m_OtherInf1);
            foreach (string line in wind.m_OtherInfos)
            {
                modelBuilder.Append("   " + line + "\n");
            }
        }
    }
}
