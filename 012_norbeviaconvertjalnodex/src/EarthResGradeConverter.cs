using System.Collections.Specialized;
using System.Text;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Aseismic classes per element, one line each: element, concrete, steel and SRC class.
    /// Written only; import reads nothing.
    /// </summary>
    public class EarthResGradeConverter : AbsNorbeviaConverter
    {
        public EarthResGradeConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList) { }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            EarthResGrade grade = (EarthResGrade)item;
            modelBuilder.AppendFormat("   {0}, {1}, {2}, {3}\n", grade.nElemK, grade.nConcClass, grade.nSteelClass, grade.nSRCClass);
        }
    }
}
