/*
 * Holds a six-vertex planar outline. The constructor accepts exactly six points, and the last
 * three must lie on the plane through the first three; it then stores that plane and the points.
 * Any failure shows a message box and leaves the outline null, and in that case Outline yields an
 * empty list.
 */
using System;
using BELSAZO.Common.Geometry3D;

using trg = BELSAZO.Common.Geometry3D.MathRebar;
using Math = System.Math;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary> 6각형 3D 개체 </summary>
	public class Hexagon3D : Geometry
	{
        Point3DList outline;

		/// <summary> 외곽선 꼭지점 </summary>
		public override Point3DList Outline
		{
            get
			{
                // Outline hands out outline.Clone() rather than the field itself.
                return outline == null ? new Point3DList(new Point3D[0]) : outline.Clone();
			}
        }

		/// <summary> 생성자 </summary>
		public Hexagon3D(Point3D[] hexaPnts)
		{
			if(hexaPnts == null || hexaPnts.Length != 6)
			{
				System.Windows.Forms.MessageBox.Show("Error : Hexagon을 생성하기 위해서는 6개의 점이 필요합니다.");
				return;
			}

			try
			{
				Plane3D plane = new Plane3D(hexaPnts[0], hexaPnts[1], hexaPnts[2]);
				if(!plane.Contain(hexaPnts[3]) || !plane.Contain(hexaPnts[4]) || !plane.Contain(hexaPnts[5]))
				{
					System.Windows.Forms.MessageBox.Show("Error : 6개의 점이 같은 Plane에 존재하지 않습니다.");
					return;
				}
				this.Plane = plane;

				this.outline = new Point3DList(hexaPnts);
			}
			catch
			{
				// An exception anywhere in the try block is shown in a message box and swallowed,
				// so the object still exists but has no outline.
				System.Windows.Forms.MessageBox.Show("Error : Plane을 생성할 수 없습니다.");
			}
		}

		/// <summary> 생성자 : 포인트리스트 </summary>
		public Hexagon3D(Point3DList hexaPnts) : this(hexaPnts.ExtractToPoint3DArray())
		{ }
	}
}
