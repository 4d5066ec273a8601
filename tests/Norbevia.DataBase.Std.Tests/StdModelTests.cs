/*
 * Checks parts of the Std data library. StdObjectList parses member and node lists into keys and a
 * list type. MemberSizeMapFile saves and reloads standard-to-custom size name pairs. XmlSerializer
 * round-trips a Section subclass with its dynamic properties. DisplayProfileShapes returns display
 * names before and after its list is loaded. The map file test works in a random temp directory
 * that it always deletes.
 */
using System.IO;
using System.Xml.Serialization;
using Norbevia.DataBase.Std;
using Xunit;

namespace Norbevia.DataBase.Std.Tests
{
    public class StdModelTests
    {
        /// <summary>
        /// "1 TO 4 7" expands to 1, 2, 3, 4 and then 7. "TO" with no start begins at 1, and "6 TO
        /// 3" keeps only its two ends. The MEMB keyword and the unknown word "x" are skipped. Text
        /// with no number returns false and leaves no keys.
        /// </summary>
        [Theory]
        [InlineData("1 TO 4 7", true, new[] { 1, 2, 3, 4, 7 })]
        [InlineData("MEMB 3 TO 5", true, new[] { 3, 4, 5 })]
        [InlineData("TO 3", true, new[] { 1, 2, 3 })]
        [InlineData("6 TO 3", true, new[] { 6, 3 })]
        [InlineData("1 x 2", true, new[] { 1, 2 })]
        [InlineData("abc", false, new int[0])]
        [InlineData("   ", false, new int[0])]
        public void ReadMemblist_ParsesNumbersAndRanges(string text, bool ok, int[] keys)
        {
            var list = new StdObjectList();
            Assert.Equal(ok, list.ReadMemblist(text));
            Assert.Equal(keys, list.ArKeys.ToArray());
        }

        [Fact]
        public void ReadMemblist_KeywordsSetTheType()
        {
            var list = new StdObjectList();
            // ALL sets the all type and leaves the key list empty.
            Assert.True(list.ReadMemblist("ALL"));
            Assert.True(list.IsAllType());
            Assert.Empty(list.ArKeys);
            Assert.True(list.ReadMemblist("_FLOOR1"));     // a group name
            Assert.True(list.IsGroupType());
            // Reading starts at index 1, so the leading "X" is not read, and "2 TO 3" gives keys 2
            // and 3 under the joint type.
            Assert.True(list.ReadNodelist(new[] { "X", "2", "TO", "3" }, 1, 4));
            Assert.True(list.IsJointType());
            Assert.Equal(new[] { 2, 3 }, list.ArKeys.ToArray());
        }

        [Fact]
        public void MemberSizeMapFile_SavesAndLoadsBack()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            try
            {
                string src = Path.Combine(dir, "in.map"), dst = Path.Combine(dir, "out.map");
                // The comment line and the blank line carry no pair, and W10X12 has no custom
                // name.
                File.WriteAllText(src, "; comment\n\nW8X10 H200x100\nW10X12\nHP8X36 HP200\n");
                // The pairs are loaded from src, and FileName is then redirected so Save writes to
                // dst.
                var map = new MemberSizeMapFile(src) { FileName = dst };
                Assert.True(map.Save());
                // Each pair is saved as one space-separated line, so a size without a custom name
                // keeps a trailing space.
                Assert.Equal(new[] { "W8X10 H200x100", "W10X12 ", "HP8X36 HP200" }, File.ReadAllLines(dst));

                var back = new MemberSizeMapFile(dst);
                // Lookups ignore case: "w8x10" finds the W8X10 pair.
                Assert.Equal("H200x100", back.GetCustomSizeByName("w8x10"));
                // Without a custom name, GetCustomSizeByName returns the standard name itself,
                // while GetCustomSizeMapByName returns null.
                Assert.Equal("W10X12", back.GetCustomSizeByName("W10X12"));
                Assert.Null(back.GetCustomSizeMapByName("W10X12"));
                // The reverse lookup takes a custom name to its standard size, again ignoring
                // case.
                Assert.Equal("HP8X36", back.GetStandardSizeByName("hp200"));
                // A name found in neither column comes back as given.
                Assert.Equal("NONE", back.GetStandardSizeByName("NONE"));
            }
            finally { Directory.Delete(dir, true); }
        }

        [Fact]
        public void Section_PropertiesSurviveXmlWriteAndRead()
        {
            Section sect = new ConcreteSection(5, "C300x600") { Shape = EProfileShape.Rectangular };
            sect.SetProperty("Grade", "C30");
            sect.SetProperty("Code", "KBC");
            var ser = new XmlSerializer(typeof(Section));
            var text = new StringWriter();
            ser.Serialize(text, sect);

            var back = (Section)ser.Deserialize(new StringReader(text.ToString()));
            // Serializing through the base type Section must still bring back the ConcreteSection
            // subtype.
            Assert.IsType<ConcreteSection>(back);
            Assert.Equal(5, back.ID);
            Assert.Equal("C300x600", back.Name);
            Assert.Equal(EProfileShape.Rectangular, back.Shape);
            // The concrete material type comes from the subtype; the test never set it.
            Assert.Equal(EMaterialType.Concrete, back.MaterialType);
            Assert.Equal("C30", back.GetProperty("Grade"));
            // The properties were set Grade first, but they come back ordered by name.
            Assert.Equal(new[] { "Code", "Grade" }, System.Array.ConvertAll(back.DynamicProps, p => p.Name));
        }

        [Theory]
        [InlineData(EProfileShape.Joist_K_Bar, "K Joist (Bar Web)")]
        [InlineData(EProfileShape.HSS_Rect, "HSS")]
        [InlineData(EProfileShape.Undefined, "Undefined")]
        public void DisplayProfileShapes_GivesDisplayName(EProfileShape shape, string name)
        {
            var shapes = new DisplayProfileShapes();
            // Before InitList is called, every shape shows "Undefined".
            Assert.Equal("Undefined", shapes.GetDisplayName(shape));
            Assert.True(shapes.InitList());
            Assert.Equal(name, shapes.GetDisplayName(shape));
        }
    }
}
