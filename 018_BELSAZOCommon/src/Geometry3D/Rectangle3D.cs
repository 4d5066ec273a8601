/*
 * Builds the four-corner outline of a rectangle in 3D, either from a plane, a base point, a height
 * and a width, or from four coplanar points. On any failure the constructor shows a message box
 * and returns, so the object is left partly set. Outline returns a clone of the stored list.
 */
using System.Windows.Forms;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Summary description for Rectangle3D.
	/// </summary>
	public class Rectangle3D:Geometry
	{
		private Point3D basePoint;
		public Point3D BasePoint
		{
			get {return basePoint;}
			set {basePoint = value;}
		}

		private double height;
		public double Height
		{
			get {return height;}
			set {height = value;}
		}

		private double width;
		public double Width
		{
			get {return width;}
			set {width = value;}
		}

		public override Point3DList Outline
		{
			get
			{
				return outline.Clone();
			}
		}

		Point3DList outline = new Point3DList();
		
		public Rectangle3D(Plane3D plane, Point3D basePnt, double height, double width, bool isBasePntCenter)
		{
			if(plane == null)
			{
				MessageBox.Show(@"Error : Plane is null.");
				return;
			}
			this.Plane = plane;
			this.basePoint = basePnt;
			this.height = height;
			this.width = width;

			// Corners are built from the point GetCoord returns, with height along Y and width
			// along X, in the order base, +height, +height+width, +width. Example: height 2 and
			// width 3 give offsets (0,0), (0,2), (3,2), (3,0). With the center flag set, every
			// corner is shifted by (-1.5, -1), and the list is then passed through
			// GetCoordInGlobal.
			Point3D left_bottom = Plane.GetCoord(basePnt);

			outline.Add(left_bottom);
			outline.Add(left_bottom.OffsetY(height));
			outline.Add(left_bottom.OffsetY(height).OffsetX(width));
			outline.Add(left_bottom.OffsetX(width));
			if(isBasePntCenter)
				outline.OffsetMe(-width/2, -height/2,0);
			this.outline = this.Plane.GetCoordInGlobal(outline);
		}
		public Rectangle3D(Plane3D plane, Point3D cornerPnt, double height, double width)
			:this(plane, cornerPnt, height, width, false)
		{
		}

		public Rectangle3D(Point3D[] rectPnts)
		{
			if(rectPnts == null || rectPnts.Length != 4)
			{
				MessageBox.Show(@"Error : Rectangle을 생성하기 위해서는 4개의 점이 필요합니다.");
				return;
			}
			try
			{
				// The plane comes from the first three points and the fourth must lie on it. Right
				// angles and point order are not checked, and the points are stored as given. If
				// Plane3D throws, the catch shows a message and Plane stays unset.
				Plane3D plane = new Plane3D(rectPnts[0], rectPnts[1], rectPnts[2]);
				if(!plane.Contain(rectPnts[3]))
				{
					MessageBox.Show(@"Error : 4개의 점이 같은 Plane에 존재하지 않습니다.");
					return;
				}
				this.Plane = plane;
				outline = new Point3DList(rectPnts);
			}
			catch
			{
				MessageBox.Show(@"Error : Plane을 생성할 수 없습니다.");
			}
		}
		public Rectangle3D(Point3DList rectPnts)
			:this(rectPnts.ExtractToPoint3DArray())
		{
		}
	}
}
