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
}
