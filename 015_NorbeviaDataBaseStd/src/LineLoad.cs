/*
 * Holds one line load for a load case: a distribution type plus force and moment components at the
 * start and at the end. The constructors set empty values, copy another load, or take an ID, load
 * case and type. IsEquivalent compares two loads by case, type and all twelve components within a
 * tolerance, leaving ID and name out.
 */
using System;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for LineLoad.
	/// </summary>
	public class LineLoad : StdObject
	{
		private ELineLoadType	m_eLineLoadType;	//	Line Load Type
		private long			m_lLoadCaseID;		//  Load Case ID
		private SForces			m_sEndForces;		//	End Forces
		private SMoments		m_sEndMoments;		//	End Moments
		private SForces			m_sStartForces;		//	Start Forces
		private SMoments		m_sStartMoments;	//	Start Moments
		private string			m_strName;
		//
		//	Constructor
		//
		public LineLoad()
		{
			// A default load is uniform, with load case 0 and fresh force and moment groups at
			// both ends.
			m_lLoadCaseID	= 0;
			m_eLineLoadType	= ELineLoadType.Uniform;
			m_sStartForces	= new SForces();
			m_sStartMoments	= new SMoments();
			m_sEndForces	= new SForces(); ;
			m_sEndMoments	= new SMoments(); ;
		}
		//
		//	Copy  
		//
		public LineLoad(LineLoad oLineLoad)
		{
			// Only the ID, load case, type and the four force and moment groups are taken from the
			// source. Each group is passed through its own copy constructor. Name and action are
			// not set here.
			m_lID			= oLineLoad.m_lID;
			m_lLoadCaseID	= oLineLoad.m_lLoadCaseID;
			m_eLineLoadType = oLineLoad.m_eLineLoadType;
			m_sStartForces	= new SForces(oLineLoad.m_sStartForces);
			m_sStartMoments	= new SMoments(oLineLoad.m_sStartMoments);
			m_sEndForces	= new SForces(oLineLoad.m_sEndForces);
			m_sEndMoments	= new SMoments(oLineLoad.m_sEndMoments);
		}
		//
		//	Constructor initial members
		//
		public LineLoad(long lID, long lLoadCaseID, ELineLoadType eType)
		{
			m_lID			= lID;
			m_lLoadCaseID	= lLoadCaseID;
			m_eLineLoadType	= eType;
			m_sStartForces	= new SForces();
			m_sStartMoments	= new SMoments();
			m_sEndForces	= new SForces(); ;
			m_sEndMoments	= new SMoments(); ;
		}
		//
		//	line load equivalence check
		//
		public bool IsEquivalent(ref LineLoad rLineLoad)
		{
			// Load case and type must match exactly, but each force and moment component may
			// differ by less than dTol, an absolute tolerance. So a start Fx of 1.00000 against
			// 1.00005 still matches, while 1.0 against 1.0002 does not.
			bool bEqual = false;
			double dTol  = 0.0001;
			if (m_lLoadCaseID    == rLineLoad.m_lLoadCaseID   &&
				m_eLineLoadType	 == rLineLoad.m_eLineLoadType &&
				Math.Abs(m_sStartForces.Fx - rLineLoad.m_sStartForces.Fx) < dTol &&
				Math.Abs(m_sStartForces.Fy - rLineLoad.m_sStartForces.Fy) < dTol &&
				Math.Abs(m_sStartForces.Fz - rLineLoad.m_sStartForces.Fz) < dTol &&
				Math.Abs(m_sEndForces.Fx   - rLineLoad.m_sEndForces.Fx) < dTol   &&
				Math.Abs(m_sEndForces.Fy   - rLineLoad.m_sEndForces.Fy) < dTol   &&
				Math.Abs(m_sEndForces.Fz   - rLineLoad.m_sEndForces.Fz) < dTol   &&
				Math.Abs(m_sStartMoments.Mx - rLineLoad.m_sStartMoments.Mx) < dTol &&
				Math.Abs(m_sStartMoments.My - rLineLoad.m_sStartMoments.My) < dTol &&
				Math.Abs(m_sStartMoments.Mz - rLineLoad.m_sStartMoments.Mz) < dTol &&
				Math.Abs(m_sEndMoments.Mx   - rLineLoad.m_sEndMoments.Mx) < dTol   &&
				Math.Abs(m_sEndMoments.My   - rLineLoad.m_sEndMoments.My) < dTol   &&
				Math.Abs(m_sEndMoments.Mz   - rLineLoad.m_sEndMoments.Mz) < dTol    )
			{
				bEqual = true;
			}
			return bEqual;
		}
		//
		// End Forces
		//
		public SForces EndForces 
		{
			get { return m_sEndForces; }
			set { m_sEndForces = value; }
		}
		//
		// End Moments
		//
		public SMoments EndMoments
		{
			get { return m_sEndMoments; }
			set { m_sEndMoments = value; }
		}
		//
		//	Line Load Type
		//
		public ELineLoadType LineLoadType
		{
			get { return m_eLineLoadType; }
			set { m_eLineLoadType = value; }
		}
		//
		//	Load Case ID
		//
		public long LoadCaseID
		{
			get { return m_lLoadCaseID; }
			set { m_lLoadCaseID = value; }
		}
		/// <summary>
		/// No constructor sets the name, so it stays null until assigned.
		/// </summary>
		public string Name { get { return m_strName;} set { m_strName = value;} }
		//
		//	Start Forces
		//
		public SForces StartForces
		{
			get { return m_sStartForces; }
			set { m_sStartForces = value; }
		}
		//
		//	Start Moments
		//
		public SMoments StartMoments
		{
			get { return m_sStartMoments; }
			set { m_sStartMoments = value;}
		}
	}
}
