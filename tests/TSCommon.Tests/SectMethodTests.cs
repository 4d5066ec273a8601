/*
 * Checks SectMethod in both directions: CreateSectionForMember turns an analysis bar into a
 * Section with a short type code and sizes, and ProfileToTekla builds a profile string back from a
 * Section and a category. The first theory sends each row through both calls in turn, so a row
 * fails if either side changes. For NonStandard sub-sections, and for some Box rows, the type and
 * sizes come from the profile name rather than from the sub-section's own fields. The second
 * theory builds Sections directly to cover rolled shapes and names looked up in the conversion
 * table.
 */
using System.Linq;
using Tekla.Structures.Analysis;
using TS2017.BrireDor;
using TSCommon.Object;
using Xunit;
using SubType = Tekla.Structures.Analysis.AnalysisSubSection.AnalysisSubSectionTypeEnum;

namespace TSCommon.Tests
{
    public class SectMethodTests
    {
        /// <summary>
        /// Joins only the first six SizeI entries with commas, which is the form the expected sizes
        /// column uses, so any later entries are never compared. The numbers are formatted with the
        /// current culture.
        /// </summary>
        private static string Sizes(Section section)
        {
            return string.Join(",", section.SizeI.Take(6));
        }

        // Read side: the sub-section (or the profile name) gives the section type and sizes, and the
        // write side builds the profile string back from them.
        [Theory]
        [InlineData(SubType.Box, "SB1", 200, 100, 0, 0, 0, 3, "SB", "200,100,0,0,0,0", "200*100")]
        [InlineData(SubType.Circle, "T1", 300, 150, 8, 12, 0, 3, "T", "300,150,8,12,0,0", "B_WLD_E300*8*12*150")]
        [InlineData(SubType.HSection, "I300", 300, 150, 6.5, 9, 0, 3, "H", "300,150,6.5,9,150,9", "B_WLD_H300*150*150*6.5*9*9")]
        [InlineData(SubType.LSection, "L100", 100, 80, 8, 10, 0, 3, "L", "100,80,8,10,0,0", "B_WLD_B100*80*8*10")]
        [InlineData(SubType.Lip, "Z200", 200, 0, 4, 0, 50, 3, "Z", "200,52,4,0,0,0", "Z200*100*4")]
        [InlineData(SubType.Tapered, "C200", 200, 75, 6, 9, 0, 3, "C", "200,75,6,9,75,9", "B_WLD_D200*75*6*9")]
        [InlineData(SubType.Tubular, "R300", 300, 200, 10, 12, 0, 3, "B", "300,200,10,12,0,0", "B_WLD_F300*200*10*12")]
        [InlineData(SubType.RectangleHS, "D50", 50, 50, 0, 0, 0, 3, "SR", "50,50,0,0,0,0", "D50")]
        [InlineData(SubType.CircleHS, "CHS", 114.3, 0, 4, 0, 0, 3, "P", "114.3,4,0,0,0,0", "CHS114.3X4.0")]
        [InlineData(SubType.NonStandard, "RCDL10*300*200*15", 0, 0, 0, 0, 0, 3, "UDT", "300,95,95,10,15,0", "undefined")]
        [InlineData(SubType.NonStandard, "B_WLD_A400*200*8*13", 0, 0, 0, 0, 0, 3, "H", "400,200,8,13,200,13", "B_WLD_H400*200*200*8*13*13")]
        [InlineData(SubType.NonStandard, "B_WLD_C80*8", 0, 0, 0, 0, 0, 3, "L", "80,80,8,8,0,0", "B_WLD_B80*80*8*8")]
        [InlineData(SubType.NonStandard, "B_WLD_G300*200*10*12*250", 0, 0, 0, 0, 0, 3, "B", "300,200,10,12,250,0", "B_WLD_G300*200*10*12*250")]
        [InlineData(SubType.NonStandard, "B_WLD_H500*250*200*10*16*12", 0, 0, 0, 0, 0, 3, "H", "500,250,10,16,200,12", "B_WLD_H500*250*200*10*16*12")]
        [InlineData(SubType.NonStandard, "CC200*75*20*3.2", 0, 0, 0, 0, 0, 3, "CC", "200,3.2,75,0,20,0", "undefined")]
        [InlineData(SubType.NonStandard, "ZZ200*75*20*3.2", 0, 0, 0, 0, 0, 3, "Z", "200,39.1,3.2,0,20,90", "Z200*75*3.2")]
        [InlineData(SubType.NonStandard, "W12", 0, 0, 0, 0, 0, 3, "GEN", "0,0,0,0,0,0", "undefined")]
        [InlineData(SubType.Box, "TC200*100*8*6", 0, 0, 0, 0, 0, 2, "T", "200,100,6,8,0,0", "TC200-100-8-6-0-0")]
        [InlineData(SubType.Box, "LC75*100*8*6", 0, 0, 0, 0, 0, 3, "L", "100,75,6,8,0,0", "B_WLD_B100*75*6*8")]
        public void CreateSectionForMember_AndProfileToTekla_ConvertEachShape(SubType type, string name, double h, double b,
            double tw, double tf, double b1, int category, string sectType, string sizes, string profile)
        {
            // Only the start profile is filled in, with one name and one sub-section. Rows pass
            // zeros for the sizes a shape does not use.
            var bar = new AnalysisBar();
            bar.ProfileStart.Name = name;
            bar.ProfileStart.AnalysisSubSections.Add(new AnalysisSubSection { Type = type, H = h, B = b, TW = tw, TF = tf, B1 = b1 });

            Section section = SectMethod.CreateSectionForMember(bar);

            // The name can override the sub-section type. For example, a Box sub-section named
            // "LC75*100*8*6" reads as "L" with sizes 100,75,6,8, and one named "TC..." reads as
            // "T".
            Assert.Equal(sectType, section.Type);
            // For H and channel shapes the fifth and sixth sizes repeat the width and flange:
            // 300,150,6.5,9 becomes 300,150,6.5,9,150,9.
            Assert.Equal(sizes, Sizes(section));
            // The category matters only on the write side. The TC row with category 2 expects the
            // dash-separated "TC200-100-8-6-0-0" rather than a B_WLD string.
            Assert.Equal(profile, SectMethod.ProfileToTekla(section, category));
        }

        // Rolled shapes and names found in the conversion table (tests/data/Tekla).
        [Theory]
        [InlineData("H", true, "300,150,6.5,9,0,0", "HI300-6.5-9*150")]
        [InlineData("T", true, "300,150,8,12,0,0", "T300-8-12-150")]
        [InlineData("L", true, "100,80,8,10,0,0", "L100*80*10")]
        [InlineData("C", true, "200,75,6,9,0,0", "C200*75*6*9")]
        [InlineData("B", true, "300,200,10,12,0,14", "B_BUILT300*200*10*13")]
        [InlineData("H", false, "HEA200", "HEA 200")]
        public void ProfileToTekla_RolledShapesAndTableNames(string type, bool rolled, string sizes, string profile)
        {
            // Name takes the sizes column unchanged. For "HEA200" the name is the only input,
            // while numeric rows also copy their values into SizeI.
            var section = new Section { Type = type, bRoll = rolled, Name = sizes };
            // A leading digit is what separates a size list from a table name. double.Parse uses
            // the current culture, so these rows rely on a dot being the decimal separator.
            if (char.IsDigit(sizes[0]))
                sizes.Split(',').Select(double.Parse).ToArray().CopyTo(section.SizeI, 0);

            // In the rolled B row, sizes 12 and 14 lead to 13 in the expected string, so the sixth
            // size takes part in the result.
            Assert.Equal(profile, SectMethod.ProfileToTekla(section, 3));
        }
    }
}
