/*
 * Holds a point load for an integer load case: three force and three moment components plus a list
 * of StdObject entries. The default constructor zeroes every component and creates an empty list.
 * The copy constructor passes the source to the base copy constructor, takes each component and
 * builds a new StdObjectList from the source's list.
 */
namespace Norbevia.DataBase.Std
{
	public class PointLoad : StdObject
	{
		int loadcase;
		public int LoadCase
		{
			get { return this.loadcase; }
			set { this.loadcase = value; }
		}

		private StdObjectList m_lstObj;
		public StdObjectList lstObj
		{
			get { return this.m_lstObj; }
			set { this.m_lstObj = value; }
		}

		private double Px;
		public double Fx
		{
			get { return this.Px; }
			set { this.Px = value; }
		}

		private double Py;
		public double Fy
		{
			get { return this.Py; }
			set { this.Py = value; }
		}

		private double Pz;
		public double Fz
		{
			get { return this.Pz; }
			set { this.Pz = value; }
		}

		private double Mxx;
		public double Mx
		{
			get { return this.Mxx; }
			set { this.Mxx = value; }
		}

		private double Myy;
		public double My
		{
			get { return this.Myy; }
			set { this.Myy = value; }
		}

		private double Mzz;
		public double Mz
		{
			get { return this.Mzz; }
			set { this.Mzz = value; }
		}

		public PointLoad() 
		{
			this.LoadCase = 0;
			this.Fx = 0.0;
			this.Fy = 0.0;
			this.Fz = 0.0;
			this.Mx = 0.0;
			this.My = 0.0;
			this.Mz = 0.0;
			lstObj = new StdObjectList();
		}

		public PointLoad(PointLoad data) :
			base(data)
		{
			this.LoadCase = data.LoadCase;
			this.Fx = data.Fx;
			this.Fy = data.Fy;
			this.Fz = data.Fz;
			this.Mx = data.Mx;
			this.My = data.My;
			this.Mz = data.Mz;
			this.lstObj = new StdObjectList(data.lstObj);
		}
	}
}
