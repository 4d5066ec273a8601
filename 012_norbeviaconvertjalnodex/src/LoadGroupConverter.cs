/*
 * Writes each stored load group as an indented line holding only its name; import leaves the
 * records unread, so groups travel in the export direction only.
 */
using System.Text;
using System.Globalization;
using System.Collections.Specialized;

using BELSAZO.Common;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    public class LoadGroupConverter : AbsNorbeviaConverter
    {
        public LoadGroupConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        { }

        protected override void ImportData(StringCollection lineStrList)
        { }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            LoadGroup group = (LoadGroup)item;
            // The en-US culture fixes the formatting of the line whatever the machine culture is.
            modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "   {0}\n",
                    group.strName);
        }
    }
}
