/*
 * Reads and writes one section record per call. ImportData parses the first line's comma-separated
 * fields and reads the first part, plus the second part for SRC and combined sections. It then
 * converts the sizes of size-based parts to the model length unit in place and adds the section.
 * ExportData writes the same field order back, so a written line can be read again. The FindSect
 * lookups scan the stored sections in the order dataPool yields them and return the ID of the
 * first match.
 */
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Sections, one line each: id, type, name, offset data, shape, then the section as "1, CODE,
    /// NAME" (catalogue) or "2, D1, ..., D10" (sizes). SRC and combined sections carry their second
    /// part the same way after the first. Sizes are read into the model's length unit, as
    /// thicknesses are; the service converts a copy of them to metres for the section database.
    /// </summary>
    public class SectionConverter : AbsNorbeviaConverter
    {
        public SectionConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression) { }

        protected override void ImportData(StringCollection lineStrList)
        {
            // Only the first line of the record is read. Fields 0 to 13 are fixed, and the parts
            // begin at field 14.
            string[] args = ConvertTool.SplitAndTrim(lineStrList[0], ",");
            CultureInfo culture = new CultureInfo("en-US");

            Section section = new Section();
            section.ID = int.Parse(args[0], culture);
            // The type is parsed by enum name, ignoring case, which matches ExportData writing the
            // name as it stands.
            section.type = (SectionType)Enum.Parse(typeof(SectionType), args[1], true);
            section.strFullName = args[2];
            section.Offtype = args[3];
            section.iCent = int.Parse(args[4], culture);
            section.iRef = int.Parse(args[5], culture);
            section.iHorz = int.Parse(args[6], culture);
            section.dHOff_I = double.Parse(args[7], culture);
            section.dHOff_J = double.Parse(args[8], culture);
            section.iVert = int.Parse(args[9], culture);
            section.dVOff_I = double.Parse(args[10], culture);
            section.dVOff_J = double.Parse(args[11], culture);
            section.bSD = ConvertTool.ParseBool(args[12]);
            section.strShape = args[13];

            int nIndex = ReadPart(args, 14, ref section.m_Sect1);
            // The bound check lets an SRC or combined line that ends after its first part load,
            // with m_Sect2 left as it was.
            if (HasSecondPart(section) && nIndex < args.Length)
            {
                ReadPart(args, nIndex, ref section.m_Sect2);
            }
            IJalnodexObject item = section;
            ConvertUnit(ref item);
            IUnitMgr.Instance().GeomUnitMgr.SetSectUnit();
            AddData(section);
        }

        protected override void ConvertUnit(ref IJalnodexObject data)
        {
            Section section = (Section)data;
            // Both parts are visited even when the type has no second part. Catalogue parts
            // (DBType 1) are skipped, so only size-based parts change.
            foreach (T_SECTBASE_D part in new[] { section.m_Sect1, section.m_Sect2 })
            {
                if (part.DBType() == 1)
                    continue;
                for (int i = 0; i < part.dSize.Length; i++)
                    part.dSize[i] = IUnitMgr.Instance().GeomUnitMgr.ConvertLenth(part.dSize[i]);
            }
        }

        /// <summary>
        /// Reads one part from args[nIndex] on; returns the index after it.
        /// </summary>
        private static int ReadPart(string[] args, int nIndex, ref T_SECTBASE_D part)
        {
            // Any flag other than "1" is read as ten sizes, so part.dSize must already hold at
            // least ten slots. For example, a catalogue part at 14 uses args[15] and args[16] and
            // returns 17, while a sized part uses args[15] to args[24] and returns 25. A line too
            // short for its part throws.
            if (args[nIndex] == "1")
            {
                part.strCode = args[nIndex + 1];
                part.strName = args[nIndex + 2];
                return nIndex + 3;
            }
            for (int i = 0; i < 10; i++)
            {
                part.dSize[i] = double.Parse(args[nIndex + 1 + i], new CultureInfo("en-US"));
            }
            return nIndex + 11;
        }

        private static bool HasSecondPart(Section section)
        {
            return section.type == SectionType.SRC || section.type == SectionType.COMBINED;
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            Section section = (Section)item;
            CultureInfo culture = new CultureInfo("en-US");
            modelBuilder.AppendFormat(culture, "   {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}",
                section.ID, section.type, section.strFullName, section.Offtype, section.iCent, section.iRef,
                section.iHorz, section.dHOff_I, section.dHOff_J, section.iVert, section.dVOff_I, section.dVOff_J,
                ConvertTool.BoolString(section.bSD), section.strShape, PartString(section.m_Sect1));
            if (HasSecondPart(section))
            {
                modelBuilder.Append(", " + PartString(section.m_Sect2));
            }
            modelBuilder.Append("\n");
        }

        private static string PartString(T_SECTBASE_D part)
        {
            // Catalogue parts write their code and name. Every other part writes "2" and all its
            // sizes in en-US form, which ReadPart reads back as long as there are ten.
            if (part.DBType() == 1)
            {
                return string.Format("1, {0}, {1}", part.strCode, part.strName);
            }
            return "2, " + string.Join(", ", Array.ConvertAll(part.dSize, d => d.ToString(new CultureInfo("en-US"))));
        }

        /// <summary>
        /// A catalogue section by its catalogue name and code; -1 when there is none.
        /// </summary>
        public int FindSect(string strName, string strCode)
        {
            foreach (Section section in dataPool.Keys)
            {
                // Only m_Sect1 is compared, so the second part of an SRC or combined section is
                // never matched.
                if (section.m_Sect1.strName == strName && section.m_Sect1.strCode == strCode)
                {
                    return section.ID;
                }
            }
            return -1;
        }

        /// <summary>
        /// A section by its name; -1 when there is none.
        /// </summary>
        public int FindSect(string strName)
        {
            foreach (Section section in dataPool.Keys)
            {
                if (section.strFullName == strName)
                {
                    return section.ID;
                }
            }
            return -1;
        }

        /// <summary>
        /// A section by name and its first five sizes (within 1e-6); -1 when there is none.
        /// </summary>
        public int FindSect(string strFlag, double dSize1, double dSize2, double dSize3, double dSize4, double dSize5)
        {
            double[] sizes = { dSize1, dSize2, dSize3, dSize4, dSize5 };
            foreach (Section section in dataPool.Keys)
            {
                if (section.strFullName != strFlag)
                {
                    continue;
                }
                int i = 0;
                // Counts the leading sizes that agree within an absolute 1e-6. For example, 0.3,
                // 0.6 against stored 0.3, 0.6000005 still match, and any mismatch stops the count
                // below five.
                while (i < sizes.Length && Math.Abs(section.m_Sect1.dSize[i] - sizes[i]) < 1e-6)
                {
                    i++;
                }
                if (i == sizes.Length)
                {
                    return section.ID;
                }
            }
            return -1;
        }
    }
}
