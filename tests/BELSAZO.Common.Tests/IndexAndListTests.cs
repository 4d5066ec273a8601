/*
 * Tests the distance index, room finding, small MathTool helpers, the outline walk and the list
 * and map types. Each test builds its own data. MaxClosedPoly runs on a worker task and the test
 * waits at most ten seconds, so a walk that never ends fails the test instead of hanging the run.
 */
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BELSAZO.Common;
using BELSAZO.Common.Geometry2D;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Types;
using Xunit;

namespace BELSAZO.Common.Tests
{
    public class IndexTests
    {
        [Fact]
        public void ReAddedKeyIsGoneAfterDelete()
        {
            var index = new CIndexByDist();
            index.Add(1, new Point3D(1, 0, 0));
            // The same key is added twice, at two different points.
            index.Add(1, new Point3D(5, 0, 0));
            Assert.True(index.Del(1));
            List<int> keys;
            // After one Del, a search within 0.5 of the second point finds no key, so Del removed
            // the key at both points.
            Assert.Equal(0, index.FindWithinTol(new Point3D(5, 0, 0), 0.5, out keys));
        }
    }

    public class Math2DTests
    {
        [Fact]
        public void RoomsLeaveOutLoopsThatEncloseOthers()
        {
            // A square with a smaller square inside it: only the inner one is a room.
            var xs = new double[] { 0, 10, 10, 0, 3, 6, 6, 3 };
            var ys = new double[] { 0, 0, 10, 10, 3, 3, 6, 6 };
            int[] roomsP, roomsE;
            // Edge i runs from the first array's entry to the second's: 0→1→2→3→0 and 4→5→6→7→4,
            // two closed loops; one room is found.
            Assert.Equal(1, Math2D.MakeRoom(8, xs, ys, 8, new[] { 0, 1, 2, 3, 4, 5, 6, 7 }, new[] { 1, 2, 3, 0, 5, 6, 7, 4 }, out roomsP, out roomsE));
            // roomsP holds 4 followed by the inner square's points 4, 5, 6, 7.
            Assert.Equal(new[] { 4, 4, 5, 6, 7 }, roomsP);
        }

        [Fact]
        public void ArcThroughHorizontalChord()
        {
            Point2D cent;
            double rad;
            // (0, 0), (2, 0) and (1, 1) all lie on the circle of radius 1 about (1, 0).
            Assert.True(MathTool.GetArcCent(new Point2D(0, 0), new Point2D(2, 0), new Point2D(1, 1), out cent, out rad));
            Assert.Equal(1.0, cent.x, 9);
            Assert.Equal(0.0, cent.y, 9);
            Assert.Equal(1.0, rad, 9);
        }

        [Fact]
        public void BitFlagsSetAndClear()
        {
            uint flags = 0x1;
            MathTool.SetBitFlag(ref flags, 3, true);
            MathTool.SetBitFlag(ref flags, 0, false);
            // Starting from 0x1, setting bit 3 adds 0x8 and clearing bit 0 removes 0x1, leaving
            // 0x8.
            Assert.Equal(0x8u, flags);
        }

        [Fact]
        public void OutlineLeavesOutDanglingChain()
        {
            // A square 1-2-3-4 with the chain 3-6-5 hanging off corner 3.
            var xs = new Hashtable { { 1, 0.0 }, { 2, 10.0 }, { 3, 10.0 }, { 4, 0.0 }, { 5, 20.0 }, { 6, 15.0 } };
            var ys = new Hashtable { { 1, 0.0 }, { 2, 0.0 }, { 3, 10.0 }, { 4, 10.0 }, { 5, 20.0 }, { 6, 15.0 } };
            var lefts = new Hashtable { { 1, 1 }, { 2, 2 }, { 3, 3 }, { 4, 4 }, { 5, 3 }, { 6, 6 } };
            var rights = new Hashtable { { 1, 2 }, { 2, 3 }, { 3, 4 }, { 4, 1 }, { 5, 6 }, { 6, 5 } };
            var outline = new ArrayList();
            // Runs on a task so the wait below can time out.
            Task<int> walk = Task.Run(() => MathTool.MaxClosedPoly(xs, ys, lefts, rights, ref outline));
            Assert.True(walk.Wait(10000), "the outline walk does not end");
            Assert.Equal(1, walk.Result);
            var meshes = new List<int>(outline.Cast<int>());
            // Sorted before comparing, so the order the walk lists the meshes in is not checked.
            meshes.Sort();
            Assert.Equal(new[] { 1, 2, 3, 4 }, meshes);
        }
    }

    public class ListTests
    {
        [Fact]
        public void ListsReadNullEntriesAsPlaceholders()
        {
            // A null entry reads as 0 in an IntList and as −1E+10 in a DoubleList; the string "4"
            // reads as 4.
            Assert.Equal(new[] { 4, 0 }, new IntList(new ArrayList { "4", null }).ConvertToDoubleArray());
            Assert.Equal(new[] { 1.5, -1E+10 }, new DoubleList(new ArrayList { 1.5, null }).ConvertToDoubleArray());
            // An empty list gives the empty string.
            Assert.Equal("", new DoubleList().ToSimpleString());
        }

        [Fact]
        public void IntListPadsInsertsAndCompares()
        {
            var list = new IntList(new[] { 1, 23 });
            list.SetSize(3);
            list.InsertAt(0, 5.0);
            // SetSize pads to three entries and InsertAt puts 5 in front, so the sum is 5 + 1 + 23
            // + 0 = 29; the double 5.0 is stored as 5.
            Assert.Equal(29, list.Sum);
            Assert.Equal(5, list[0]);
            // {1, 23} and {12, 3} hold the same digits in the same order yet are unequal, so
            // Equals compares element by element.
            Assert.False(new IntList(new[] { 1, 23 }).Equals(new IntList(new[] { 12, 3 })));
            Assert.True(new IntList(new[] { 1, 23 }).Equals(new IntList(new[] { 1, 23 })));
        }

        [Fact]
        public void MapWalkVisitsEachKeyOnce()
        {
            var map = new Point2D_Map();
            map.Add(1, new Point2D(0, 0));
            map.Add(2, new Point2D(1, 1));
            var seen = new List<int>();
            int key = 0;
            // GetStartPosition gives 0 for an empty map; GetNextKey sets the key and moves pos on,
            // ending at 0 after the last entry.
            for (int pos = map.GetStartPosition(); pos != 0; )
            {
                map.GetNextKey(ref pos, ref key);
                seen.Add(key);
            }
            // Sorted because the walk's order is not checked.
            seen.Sort();
            Assert.Equal(new[] { 1, 2 }, seen);
        }

        [Fact]
        public void MapsTakeNewKeysThroughIndexer()
        {
            var lists = new KeyList_Map();
            // Assigning through the indexer adds a key the map did not have.
            lists[7] = new Key_List();
            Assert.True(lists.Contains(7));
            var lines = new Polyline2DMap();
            lines[3] = new Polyline2D();
            Assert.True(lines.Contains(3));
        }

        [Fact]
        public void KeyListListFindsAnAddedList()
        {
            var keys = new Key_List();
            var lists = new KeyList_List();
            lists.Add(keys);
            Assert.True(lists.Contains(keys));
            // A different, equally empty list is not found.
            Assert.False(lists.Contains(new Key_List()));
        }

        [Fact]
        public void StringListsCompareByContents()
        {
            Assert.True(new StringList(new[] { "H400", "C150" }).Equals(new StringList(new[] { "H400", "C150" })));
            // The same items in another order are unequal.
            Assert.False(new StringList(new[] { "H400", "C150" }).Equals(new StringList(new[] { "C150", "H400" })));
            // One item "a,b" is not equal to two items "a" and "b".
            Assert.False(new StringList(new[] { "a,b" }).Equals(new StringList(new[] { "a", "b" })));
        }
    }
}
