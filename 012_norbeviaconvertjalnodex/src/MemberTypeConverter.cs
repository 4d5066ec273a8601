using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Member types (column, beam, brace, ...) of element lists, one line each: type, subtype,
    /// elements. Written only; import reads nothing.
    /// </summary>
    public class MemberTypeConverter : AbsNorbeviaConverter
    {
        public MemberTypeConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList) { }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            MemberType memberType = (MemberType)item;
            modelBuilder.AppendFormat("   {0}, {1}, {2}\n", memberType.MembType, memberType.SubType,
                string.Join(", ", memberType.lstElemK));
        }

        /// <summary>
        /// The member type given to the element, NONE when it has none.
        /// </summary>
        public MEMBERTYPE GetType(int elemId)
        {
            foreach (MemberType memberType in dataPool.Keys)
            {
                if (memberType.lstElemK.Contains(elemId))
                {
                    return memberType.MembType;
                }
            }
            return MEMBERTYPE.NONE;
        }
    }
}
