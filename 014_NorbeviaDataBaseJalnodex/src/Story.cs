/*
 * Records a story by name, elevation and the bFLDIAP flag, with an edit status. CompareTo orders
 * stories by elevation, but only when their names differ.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class Story : IJalnodexObject
    {
        #region Public
        public string name;
		public double elevation;
        public bool bFLDIAP;

		public Story ()
		{
		    this.name       = string.Empty;
		    this.elevation  = 0.0;
            this.bFLDIAP    = false;
            this.Status     = MemberStatus.Original;
		}
		public Story(string name, double elevation, bool bFLDIAP)
		{
		    this.name       = name;
		    this.elevation  = elevation;
            this.bFLDIAP    = bFLDIAP;
            this.Status     = MemberStatus.Original;
		}
        /// <summary>
        /// Copies the three fields and Status; ID is not copied.
        /// </summary>
        public Story (Story src)
		{
			name        = src.name;
			elevation   = src.elevation;
            bFLDIAP     = src.bFLDIAP;
            this.Status = src.Status;
		}
        #endregion Public


		#region Override Methods
		
		/// <summary>
		/// Equal names give 0 whatever the elevations, and different names at the same elevation
		/// also give 0.
		/// </summary>
		public override int CompareTo (Object A_0)
		{
			Story right = (Story) A_0 ;
            if (this.name != right.name)
            {
                if (this.elevation > right.elevation) return 1;
                if (this.elevation < right.elevation) return -1;                
            }
            return 0;
		}
		#endregion Override Methods


    } // end of class
} // end of namespace
