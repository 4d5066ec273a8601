using Geometry;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for LineLoadApplied.
	/// </summary>
	public class LineLoadApplied : StdObject
	{
		/// <summary>
		/// Refers to a LineLoad by ID; 0 is the value a new instance starts with.
		/// </summary>
		private long		m_lLineLoadID;	//	Line Load ID
		private PointXYZ	m_oEndPt;		//	End Point
		private PointXYZ	m_oStartPt;		//	Start Point
		//
		//	Constructor
		//
		public LineLoadApplied()
		{
			m_oStartPt	 = new PointXYZ();
			m_oEndPt	 = new PointXYZ();
			m_lLineLoadID = 0L;
		}
		//
		//	Copy
		//
		public LineLoadApplied(LineLoadApplied oAppLineLoad)
		{
			m_lID			= oAppLineLoad.m_lID;
			// Both end points are copied, so moving the source afterwards does not move this load.
			m_oStartPt		= new PointXYZ(ref oAppLineLoad.m_oStartPt);
			m_oEndPt		= new PointXYZ(ref oAppLineLoad.m_oEndPt);
			m_lLineLoadID	= oAppLineLoad.m_lLineLoadID;
		}
		//
		//	Constructor
		//
		public LineLoadApplied(long lID, PointXYZ oStartPt, PointXYZ oEndPt, long lLoadID)
		{
			m_lID			= lID;
			// Points passed in are copied, but the Start and End setters keep the caller's object.
			m_oStartPt		= new PointXYZ(ref oStartPt);
			m_oEndPt		= new PointXYZ(ref oEndPt);
			m_lLineLoadID	= lLoadID;
		}
		/// <summary>
		/// End point
		/// </summary>
		public PointXYZ End
		{
			// The getters hand back the stored point, so changes through them alter this load.
			get { return m_oEndPt; }
			set { m_oEndPt = value; }
		}
		/// <summary>
		/// Line ID
		/// </summary>
		public long LineLoadID
		{
			get { return m_lLineLoadID; }
			set { m_lLineLoadID = value; }
		}
		/// <summary>
		/// Start Point
		/// </summary>
		public PointXYZ Start
		{
			get { return m_oStartPt; }
			set { m_oStartPt = value; }
		}
	}
}
