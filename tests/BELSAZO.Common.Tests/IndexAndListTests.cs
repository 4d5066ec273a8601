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
            index.Add(1, new Point3D(5, 0, 0));
            Assert.True(index.Del(1));
            List<int> keys;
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
            Assert.Equal(1, Math2D.MakeRoom(8, xs, ys, 8, new[] { 0, 1, 2, 3, 4, 5, 6, 7 }, new[] { 1, 2, 3, 0, 5, 6, 7, 4 }, out roomsP, out roomsE));
            Assert.Equal(new[] { 4, 4, 5, 6, 7 }, roomsP);
        }
    }
}
