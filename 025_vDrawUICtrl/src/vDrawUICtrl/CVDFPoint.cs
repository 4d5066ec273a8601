/*
 * Holds one point as three double coordinates; the default constructor zeroes them through
 * Initial, Set overwrites all three at once, and the copy constructor copies the values so the new
 * point is independent of its source.
 */
namespace vDrawUICtrl
{
    #region 基础点
    public class CVDFPoint
    {
        public CVDFPoint()
        {
            Initial();
        }

        public CVDFPoint(CVDFPoint Pt)
        {
            Pos_X = Pt.Pos_X;
            Pos_Y = Pt.Pos_Y;
            Pos_Z = Pt.Pos_Z;
        }

        // 属性
        public double Pos_X { get; set; }

        public double Pos_Y { get; set; }

        public double Pos_Z { get; set; }

        // 方法
        public void Initial()
        {
            Pos_X = 0.0;
            Pos_Y = 0.0;
            Pos_Z = 0.0;
        }

        public void Set(double dx, double dy, double dz)
        {
            Pos_X = dx;
            Pos_Y = dy;
            Pos_Z = dz;
        }
	}
	#endregion
}
