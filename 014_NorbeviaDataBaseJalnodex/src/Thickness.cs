/*
 * Describes a plate or shell thickness: type text, inner and outer thickness, a same-thickness
 * flag, an optional offset and a database name. DBName returns the stored name or, when that is
 * empty, builds one from the thicknesses. GetOffset turns the offset settings into a length.
 * CompareTo orders by ID, then name, then thicknesses within dA, then the offset fields.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
	public class Thickness : IJalnodexObject
	{
        #region Private
        /// <summary>
        /// Tolerance for the two thickness comparisons in CompareTo; the offset value is compared
        /// exactly.
        /// </summary>
        private             double dA   = 0.0000000001;
        #endregion  // end of Private
        #region Public

        public string       strType;        // Plane Stress(PSTRS), Plane Strain(PSTRN), Shell(SHELL), Membrane(MEMBRAN), Thick Plate(THICK), Thin Plate(THIN)
		public double       dThickIn;
		public double       dThickOut;
		public bool         bSame;

        public bool         bOFFSET;
        public int          OffsetType;
        public double       OffsetValue;

        public string       strDBName;      // DBName for default format "Thick:0.5"(0-) and "Thick:0.5-0.3" (1-2)
		


		/// <summary>
		/// Leaves bOFFSET false, OffsetType 0 and OffsetValue 0, so GetOffset returns 0 until they
		/// are set.
		/// </summary>
		public Thickness(int id,
						  string strType,
						  bool bSame,
						  double dThickIn,
						  double dThickOut)
		{
            this.ID        = id;
			this.strType    = strType;
			this.bSame      = bSame;
			this.dThickIn   = dThickIn;
			this.dThickOut  = dThickOut;
            this.Status     = MemberStatus.Original;
            this.strDBName = string.Empty;
		}

        public string DBName
        {
            get
            {
                // A set name wins. Otherwise bSame true with dThickIn 0.5 gives "Thick:0.5", and
                // false with 0.5 and 0.3 gives "Thick:0.5-0.3". The numbers use the current
                // culture's format.
                if (strDBName.Length > 0) return strDBName;
                if (bSame) return string.Format("Thick:{0}", dThickIn);
                else       return string.Format("Thick:{0}-{1}", dThickIn, dThickOut);
            }
            set
            {
                strDBName = value;
            }
        }

        public Thickness()
        {
            this.ID         = 0;
            this.strType    = "";
            this.bSame      = false;
            this.dThickIn   = 0.0;
            this.dThickOut  = 0.0;
            this.strDBName  = string.Empty;
            this.Status     = MemberStatus.Original;
        }	
        
		public Thickness (Thickness thickness)
		{
            ID = thickness.ID;
			strType		= thickness.strType;
			bSame	    = thickness.bSame;
			dThickIn	= thickness.dThickIn;
			dThickOut	= thickness.dThickOut;
            this.Status = thickness.Status;
            bOFFSET     = thickness.bOFFSET;
            OffsetType  = thickness.OffsetType;
            OffsetValue = thickness.OffsetValue;
            this.strDBName = thickness.strDBName;
		}

        /// <summary>
        /// OffsetType 0 reads OffsetValue as a ratio of dThickIn, for example 0.2 × 0.5 = 0.1; any
        /// other type returns OffsetValue as a length.
        /// </summary>
        public double GetOffset()
        {
            if (!bOFFSET) return 0.0;
            if (OffsetType == 0) return dThickIn * OffsetValue;
            return OffsetValue;
        }
        #endregion  // end of Public
        #region override method
        public override int CompareTo(Object A_0)
        {
            Thickness right = (Thickness)A_0;
            if (this.ID > right.ID) return 1;
            if (this.ID < right.ID) return -1;

            // Uses the stored strDBName, not the DBName property, so two records without a set
            // name tie here and fall through to the thicknesses.
            int nReturn = strDBName.CompareTo(right.strDBName);
            if (nReturn != 0) return nReturn;
            
            if (this.dThickIn - right.dThickIn > dA) return 1;
            if (this.dThickIn - right.dThickIn < -dA) return -1;
            if (this.dThickOut - right.dThickOut > dA) return 1;
            if (this.dThickOut - right.dThickOut < -dA) return -1;

            nReturn = this.bOFFSET.CompareTo(right.bOFFSET);
            if (nReturn != 0) return nReturn;
            
            nReturn = this.OffsetType.CompareTo(right.OffsetType);
            if (nReturn != 0) return nReturn;
            
            nReturn = this.OffsetValue.CompareTo(right.OffsetValue);
            if (nReturn != 0) return nReturn;

            return 0;
        }
        #endregion  // end of override method

    } // end of class
} // end of namespace
