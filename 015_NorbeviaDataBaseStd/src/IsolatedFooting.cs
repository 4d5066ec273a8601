using Geometry;

namespace Norbevia.DataBase.Std
{	
	/// <summary>
	/// Isolated Footing is basically a fancy point support
	/// </summary>
	public class IsolatedFooting : StdObject
	{
		//	Member variables
		private double			m_dAngle;			//	Angle [degrees]
		private long			m_lMaterialID;		//	Material ID
		private long			m_lSectionID;		//	Section ID
		/// <summary>
		/// The point is copied on construction from a location, but the Location setter stores the
		/// caller's object as is.
		/// </summary>
		private PointXYZ		m_oPoint;			//	Location
		private SFrameRelease	m_sRelease;
		//
		//	Constructor
		//
		public IsolatedFooting()
		{
			m_oPoint	= new PointXYZ();
			m_sRelease	= new SFrameRelease();
		}
		//
		//	Constructor to copy the info
		//
		public IsolatedFooting(IsolatedFooting oFooting)
		{
			// The location is copied, so the copy owns its own point.
			m_oPoint		= new PointXYZ(ref oFooting.m_oPoint);
			m_lID			= oFooting.m_lID;
			m_eAction		= oFooting.m_eAction;
			m_dAngle		= oFooting.m_dAngle;
			m_lMaterialID	= oFooting.m_lMaterialID;
			m_lSectionID	= oFooting.m_lSectionID;
			// The release is assigned, not rebuilt, so the copy shares it only if SFrameRelease is
			// a reference type.
			m_sRelease		= oFooting.m_sRelease;	//	Structure Copy
		}
		//
		//	Constructor - initial values are specified
		//
		public IsolatedFooting(long lMemberID, PointXYZ oPoint)
		{
			m_lID			= lMemberID;
			m_oPoint		= new PointXYZ(ref oPoint);
			m_eAction		= EAction.Add;
			// Angle is in degrees about the footing's own axis; a new footing starts unrotated.
			m_dAngle		= 0;
			m_sRelease		= new SFrameRelease();
		}
		/// <summary>
		/// Angle [degree]
		/// </summary>
		public double Angle
		{
			get { return m_dAngle; }
			set { m_dAngle = value; }
		}
		/// <summary>
		/// Location of isolated footing
		/// </summary>
		public PointXYZ Location
		{
			get { return m_oPoint; }
			set { m_oPoint = value; }
		}
		/// <summary>
		/// Material ID
		/// </summary>
		public long MaterialID
		{
			get { return m_lMaterialID; }
			set { m_lMaterialID = value; }
		}
		public SFrameRelease Release
		{
			get { return m_sRelease; }
			set { m_sRelease = value; }
		}
		/// <summary>
		/// Section ID
		/// </summary>
		public long SectionID
		{
			get { return m_lSectionID; }
			set { m_lSectionID = value; }
		}
	}
}
