using System;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for FoundationSection.
	/// </summary>
	public class FoundationSection : Section
	{
		
		//	Member Variables
		private double m_dLength;
		/// <summary>
		/// Length, width and thickness all start at 0 until set, so two fresh sections always
		/// match.
		/// </summary>
		private double m_dThickness;
		private double m_dWidth;
		//
		//	Constructor
		//
		public FoundationSection()
		{
			// Footings are always concrete, whichever constructor is used.
			m_eMatType	= EMaterialType.Concrete;
		}
		//
		//	Constructor - initial values are specified
		//
		public FoundationSection(long lSectionID, string strName) :
			base(lSectionID, EMaterialType.Concrete, strName)
		{
		}
		//
		//	Test if Dimensions of two footings match
		//
		public bool DoDimensionsMatch(FoundationSection oFtgSection)
		{
			// Dimensions within 0.001 count as equal, e.g. widths 1.2000 and 1.2009 match but
			// 1.2000 and 1.2010 do not.
			double	dTol  = 0.001;
			bool	bMatch = false;
			if (Math.Abs(oFtgSection.Width - Width)          < dTol	&&
				Math.Abs(oFtgSection.Length - Length)        < dTol &&
				Math.Abs(oFtgSection.Thickness - Thickness)  < dTol)
			{
				bMatch = true;
			}
			return bMatch;
		}
		/// <summary>
		/// Length
		/// </summary>
		public double Length
		{
			get { return m_dLength; }
			set { m_dLength = value; }
		}
		public double Thickness
		{
			get { return m_dThickness; }
			set { m_dThickness = value; }
		}
		public double Width
		{
			get { return m_dWidth; }
			set { m_dWidth = value; }
		}
	}
}
