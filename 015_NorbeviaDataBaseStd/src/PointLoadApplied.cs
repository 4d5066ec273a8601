using Geometry;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for PointLoadApplied.
	/// </summary>
	public class PointLoadApplied : StdObject
	{
		/// <summary>
		/// Refers to a point load by ID; 0 is the starting value.
		/// </summary>
		private long		m_lPointLoadID;		//	Pointe Load ID
		private PointXYZ	m_oPoint;			//	Point
		//
		//	Constructor
		//
		public PointLoadApplied()
		{
			m_oPoint       = new PointXYZ();
			m_lPointLoadID = 0L;
		}
		//
		//	Copy
		//
		public PointLoadApplied(PointLoadApplied oAppliedPtLoad)
		{
			m_lID			= oAppliedPtLoad.m_lID;
			// The location is copied from the source.
			m_oPoint		= new PointXYZ(ref oAppliedPtLoad.m_oPoint);
			m_lPointLoadID	= oAppliedPtLoad.m_lPointLoadID;
		}
		//
		//	Constructor
		//
		public PointLoadApplied(long lID, PointXYZ oPoint, long lLoadID)
		{
			m_lID			= lID;
			// The given point is copied, but the Location setter keeps the caller's object.
			m_oPoint		= new PointXYZ(ref oPoint);
			m_lPointLoadID	= lLoadID;
		}
		/// <summary>
		/// Location
		/// </summary>
		public PointXYZ Location
		{
			get { return m_oPoint; }
			set { m_oPoint = value; }
		}
		/// <summary>
		/// Point Load ID
		/// </summary>
		public long PointLoadID
		{
			get { return m_lPointLoadID; }
			set { m_lPointLoadID = value; }
		}
	}
}
