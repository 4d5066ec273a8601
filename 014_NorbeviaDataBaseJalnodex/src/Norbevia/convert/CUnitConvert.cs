/*
 * Converts values between a source and a destination unit system. Length and force names map to
 * factors relative to metres and kilonewtons, and each Convert method multiplies by the powers of
 * the length and force ratios its quantity needs. Initial sets both systems at once; the unit
 * setters only store names, and ReSetSrc2Des must run after them to recompute the ratios. A
 * ClassType of 1 adds one power of length to the force, moment and per-length conversions, and
 * separate factors serve database reads and writes, sections, and a system set through
 * SetJalnodexConvert.
 */
using System;
namespace norbevia.convert 
{
    public class CUnitConvert
    {
        public CUnitConvert()
        {
            // Both sides start in m and kN, so the source-to-destination ratios are 1.0 and those
            // conversions return their input.
            ReSet();
        }
		public double LegthSrc2Des
		{
			get {return m_dLegthSrc2Des;}
		}
		
		public double ConvertLenth(double dValue)
		{
			// Example: a source of mm and a destination of m give a ratio of 0.001/1.0, so 1500
			// becomes 1.5.
			return m_dLegthSrc2Des * dValue;
		}

		public double ConvertArea(double dValue)
		{
			return m_dLegthSrc2Des * m_dLegthSrc2Des * dValue;
		}

		public double ConvertSolid(double dValue)
		{
			return m_dLegthSrc2Des * m_dLegthSrc2Des * m_dLegthSrc2Des * dValue;
		}

		public double ConvertStiff(double dValue)
		{
			// Uses the fourth power of the length ratio, so from mm to m a value of 1e12 becomes
			// 1.0.
			return m_dLegthSrc2Des * m_dLegthSrc2Des * m_dLegthSrc2Des * m_dLegthSrc2Des * dValue;
		}

		public double ForceSrc2Des
		{
			get {return m_dForceSrc2Des;}
		}

		public double ConvertForce(double dValue)
		{
			// With ClassType 1 a force is also scaled by the length ratio; any other value,
			// including the default 0, scales by the force ratio alone.
			if (1 == m_classType)
			{
				return m_dForceSrc2Des * m_dLegthSrc2Des * dValue;
			}
			return m_dForceSrc2Des * dValue;
		}

		public double ConvertMoment(double dValue)
		{
			if (1 == m_classType)
			{
				return m_dForceSrc2Des * m_dLegthSrc2Des * m_dLegthSrc2Des * dValue;
			}
			return m_dForceSrc2Des * m_dLegthSrc2Des * dValue;
		}

		public double ConvertUnitForce(double dValue)
		{
			if (1 == m_classType)
			{
				return m_dForceSrc2Des * dValue;
			}
			return m_dForceSrc2Des / m_dLegthSrc2Des * dValue;
		}

		public double ConvertUnitMoment(double dValue)
		{
			if (1 == m_classType)
			{
				return m_dForceSrc2Des * m_dLegthSrc2Des * dValue;
			}
			// The length factors cancel here, which leaves the force ratio alone.
			return m_dForceSrc2Des * m_dLegthSrc2Des / m_dLegthSrc2Des * dValue;
		}

		public double ConvertPressLoad(double dValue)
		{
			if (1 == m_classType)
			{
				return m_dForceSrc2Des / m_dLegthSrc2Des * dValue;
			}
			return m_dForceSrc2Des / m_dLegthSrc2Des/m_dLegthSrc2Des * dValue;
		}

		public double ConvertDesityLoad(double dValue)
		{
			// Force over length cubed, the same for every ClassType: from m to mm the length ratio
			// is 1000, so 1.0 becomes 1e-9.
			return m_dForceSrc2Des / m_dLegthSrc2Des /m_dLegthSrc2Des/ m_dLegthSrc2Des* dValue;
		}

        private void ReSet()
        {
            m_dLegthSrc2Des = 1.0;
            m_dForceSrc2Des = 1.0;
            m_strSrc_Length = "m";
            m_strSrc_Force = "KN";
            m_strDes_Length = "m";
            m_strDes_Force = "KN";
        }

		public bool Initial( string strSrc_Length, string StrSrc_Force, string strDes_Length, string StrDes_Force)
		{
			double dsrclen;
			double dsrcforce;
			double ddeslen;
			double ddesforce;

			// All four names are looked up before anything changes. An unknown name maps to -1.0,
			// fails the 1e-12 check and returns false, keeping the previous units and ratios.
			// Example: "mm" and "N" to "m" and "kN" give a length ratio of 0.001 and a force ratio
			// of 0.001.
			dsrclen = Convert2Def_Length(strSrc_Length);
			dsrcforce = Convert2Def_Force(StrSrc_Force);
			ddeslen = Convert2Def_Length(strDes_Length);
			ddesforce = Convert2Def_Force(StrDes_Force);

			if (dsrclen < 1e-12 || dsrcforce < 1e-12 || ddeslen < 1e-12 || ddesforce < 1e-12)
			{
				return false;
			}
			m_strSrc_Length = strSrc_Length;
			m_strSrc_Force = StrSrc_Force;
            m_strDes_Length = strDes_Length;
            m_strDes_Force = StrDes_Force;

			m_dLegthSrc2Des = dsrclen/ddeslen;
			m_dForceSrc2Des = dsrcforce/ddesforce;

			return true;
		}

		public bool ReSetSrc2Des()
		{
			double dsrclen;
			double dsrcforce;
			double ddeslen;
			double ddesforce;

			// Recomputes the ratios from the stored unit names, so it must follow any change made
			// through the unit properties; on an unknown name it returns false and keeps the old
			// ratios.
			dsrclen = Convert2Def_Length(m_strSrc_Length);
			dsrcforce = Convert2Def_Force(m_strSrc_Force);
			ddeslen = Convert2Def_Length(m_strDes_Length);
			ddesforce = Convert2Def_Force(m_strDes_Force);

			if (dsrclen < 1e-12 || dsrcforce < 1e-12 || ddeslen < 1e-12 || ddesforce < 1e-12)
			{
				return false;
			}
			m_dLegthSrc2Des = dsrclen/ddeslen;
			m_dForceSrc2Des = dsrcforce/ddesforce;

			return true;
		}

		public bool ReSetBDUnit()
		{
			double dMlen,dMNlen;

			// These factors do not depend on the chosen units: write becomes 1.0/0.001 = 1000 and
			// import becomes 0.001, and "M" works because names are lower-cased.
			dMlen = Convert2Def_Length("M");
			dMNlen = Convert2Def_Length("mm");

			if (dMlen < 1e-12 || dMNlen < 1e-12)
			{
				return false;
			}

			m_dLegthWriteDB = dMlen/dMNlen;
			m_dLegthImpDB = dMNlen/dMlen;

			return true;
		}

		public bool SetSectUnit()
		{
			double ddesLen;
			double dmLen;

			ddesLen = Convert2Def_Length(m_strDes_Length);
			dmLen = Convert2Def_Length("m");

			if (ddesLen < 1e-12 || dmLen < 1e-12)
			{
				return false;
			}

			// This is the destination length expressed in metres: a destination of "mm" gives
			// 0.001, which ConvertImpSectDataLenth then multiplies by.
			m_dSectImpDB = ddesLen/dmLen;

			return true;
		}

		public bool SetThicknessUnit() 
		{
			double ddesLen;
			double dmLen;

			ddesLen = Convert2Def_Length(m_strDes_Length);
			dmLen = Convert2Def_Length("m");

			if (ddesLen < 1e-12 || dmLen < 1e-12)
			{
				return false;
			}

			// Overwrites the write factor that ReSetBDUnit also sets, so whichever of the two runs
			// later decides ConvertWriteDataLenth.
			m_dLegthWriteDB = ddesLen/dmLen;

			return true;
		}

		public double ConvertImpSectDataLenth(double dValue)
		{
			// This factor is 0.0 until SetSectUnit succeeds, so the result is 0 before that.
			return m_dSectImpDB*dValue;

		}

		public double ConvertWriteDataLenth(double dValue)
		{
			// This factor is 0.0 until ReSetBDUnit or SetThicknessUnit succeeds.
			return m_dLegthWriteDB*dValue;

		}
		
		public double ConvertImportDataLenth(double dValue)
		{
			return m_dLegthImpDB*dValue;

		}
		
		/// <summary>
		/// Setting a unit name here does not update the ratios; ReSetSrc2Des does that.
		/// </summary>
		public string DesUnit_Length
		{
			set{
				m_strDes_Length = value;
			}
			
			get{
				return m_strDes_Length;
			}
		}
		
		public string DesUnit_Force
		{
			set{
				m_strDes_Force = value;
			}
			
			get{
				return m_strDes_Force;
			}
		}
		
			public string SrcUnit_Length
		{
			set{
				m_strSrc_Length = value;
			}
			
			get{
				return m_strSrc_Length;
			}
		}
		
		public string SrcUnit_Force
		{
			set{
				m_strSrc_Force = value;
			}
			
			get{
				return m_strSrc_Force;
			}
		}

		/// <summary>
		/// Only the value 1 changes the Convert methods; neither Initial nor ReSet touches this
		/// value.
		/// </summary>
		public int ClassType
		{
			set{
				m_classType = value;
			}
			
			get{
				return m_classType;
			}
		}
		
		private double m_dLegthSrc2Des;
		private double m_dForceSrc2Des;
		private string m_strSrc_Length;
		private string m_strSrc_Force;
		private string m_strDes_Length;
		private string m_strDes_Force;
		private int  m_classType;

		private double m_dLegthWriteDB;
		private double m_dLegthImpDB;
		private double m_dSectImpDB;

		private double Convert2Def_Length(string strLength)
		{
			// Returns metres per unit after lower-casing and trimming, so " CM " gives 0.01;
			// unknown names give -1.0, which callers reject through the 1e-12 check, and a null
			// name throws.
			string strLower = strLength.ToLower().Trim();
			switch(strLower)
			{
			case "m":
				return 1.0;
			case "mm":
				return 0.001;
			case "cm":
				return 0.01;
			case "in":
				return 0.0254;
			case "ft":
				return 0.3048;
			}

			return -1.0;
		}
		private double Convert2Def_Force(string strForce)
		{
			// Returns kilonewtons per unit the same way, so "kgf" gives 0.00980665.
			string strLower = strForce.ToLower().Trim();
			switch(strLower)
			{
			case "kn":
				return 1.0;
			case "n":
				return 0.001;
			case "kgf":
				return 0.00980665;
			case "tonf":
				return 9.80665;
			case "lbf":
				return 0.004448223;
			case "kips":
				return 4.448223;
			}

			return -1.0;
		}

		private double  m_dLegthConverJalnodex;
		private double m_dForceConverJalnodex;

		public void SetJalnodexConvert(string m_strJalnodex_Length, string m_strJalnodex_Force)
		{
			double dsrclen;
			double dsrcforce;
			double ddeslen;
			double ddesforce;

			// The ratios are taken against m and kN, so "mm" and "N" give 0.001 each, and
			// ConvertJalnodexMoment then scales by 0.001 × 0.001.
			dsrclen = Convert2Def_Length(m_strJalnodex_Length);
			dsrcforce = Convert2Def_Force(m_strJalnodex_Force);
			ddeslen = Convert2Def_Length("m");
			ddesforce = Convert2Def_Force("kn");
			
			m_dLegthConverJalnodex = dsrclen/ddeslen;
			m_dForceConverJalnodex = dsrcforce/ddesforce;
		}

		public double ConvertJalnodexForce(double dValue)
		{
			return m_dForceConverJalnodex * dValue;
		}

		public double ConvertJalnodexUnitForce(double dValue)
		{
			
			return m_dForceConverJalnodex / m_dLegthConverJalnodex * dValue;
		}

		public double ConvertJalnodexUnitMoment(double dValue)
		{
			return m_dForceConverJalnodex * m_dLegthConverJalnodex / m_dLegthConverJalnodex * dValue;
		}

		public double ConvertJalnodexMoment(double dValue)
		{
			return m_dForceConverJalnodex * m_dLegthConverJalnodex  * dValue;
		}


		public double ConvertJalnodexPressLoad(double dValue)
		{
			return m_dForceConverJalnodex / m_dLegthConverJalnodex / m_dLegthConverJalnodex * dValue;
		}
    }
}
