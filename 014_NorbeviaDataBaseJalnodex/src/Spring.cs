/*
 * Stores the spring stiffnesses at one node: three translational values, three rotational values,
 * a group name and a type fixed to "LINEAR". The two getters return each set as a new
 * three-element array. CompareTo orders springs by node, then by each stiffness in turn.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class Spring : IJalnodexObject
    {
        #region Public


        public int          nNodeK;
        public double       dSDx;       // unit : N/m
        public double       dSDy;       // unit : N/m
        public double       dSDz;       // unit : N/m
        public double       dSRx;       // unit : N/rad
        public double       dSRy;       // unit : N/rad
        public double       dSRz;       // unit : N/rad
        public string       strGroup;   // Spring Group Name
        public string       strType;    // Spring Type : "LINEAR"

        public Spring ( int nNodeK,     double dSDx,    double dSDy,   double dSDz, 
                        double dSRx,    double dSRy,    double dSRz,    string strGroup)
		{
            // ID takes the node number, so the record is identified by its node.
            this.ID         = nNodeK;
            this.nNodeK      = nNodeK;
            this.strGroup    = strGroup;
            this.dSDx        = dSDx;
            this.dSDy        = dSDy;
            this.dSDz        = dSDz;
            this.dSRx        = dSRx;
            this.dSRy        = dSRy;
            this.dSRz        = dSRz;
            
			
			this.strType    = "LINEAR";
            this.Status     = MemberStatus.Original;
		}

        
		/// <summary>
		/// Returns a fresh array [dSDx, dSDy, dSDz] on each call; changing it does not change the
		/// spring.
		/// </summary>
		public double [] GetDistances ()
		{
			double [] distance = new double [3] ;
			distance [0] = dSDx ;
			distance [1] = dSDy ;
			distance [2] = dSDz ;


			return distance ;
		}

		/// <summary>
		/// Same for the rotational values dSRx, dSRy and dSRz.
		/// </summary>
		public double [] GetRotates ()
		{
			double [] rotates = new double [3] ;
			rotates [0] = dSRx ;
			rotates [1] = dSRy ;
			rotates [2] = dSRz ;

			return rotates ;	
		}




        #endregion  // end of Public


        /// <summary>
        /// Stiffnesses that differ by at most 1e-10 count as equal, so with dSDx 1000 and
        /// 1000.00000000005 the next value decides. strGroup and strType never enter the order.
        /// </summary>
        public override int CompareTo(Object obj)
        {
            Spring dt = (Spring)obj;

            if (this.nNodeK > dt.nNodeK) return 1;
            if (this.nNodeK < dt.nNodeK) return -1;

            if (this.dSDx - dt.dSDx > 0.0000000001) return 1;
			if (this.dSDx - dt.dSDx < -0.0000000001) return -1;

			if (this.dSDy - dt.dSDy > 0.0000000001) return 1;
			if (this.dSDy - dt.dSDy < -0.0000000001) return -1;

			if (this.dSDz - dt.dSDz > 0.0000000001) return 1;
			if (this.dSDz - dt.dSDz < -0.0000000001) return -1;

			if (this.dSRx - dt.dSRx > 0.0000000001) return 1;
			if (this.dSRx - dt.dSRx < -0.0000000001) return -1;

			if (this.dSRy - dt.dSRy > 0.0000000001) return 1;
			if (this.dSRy - dt.dSRy < -0.0000000001) return -1;

			if (this.dSRz - dt.dSRz > 0.0000000001) return 1;
			if (this.dSRz - dt.dSRz < -0.0000000001) return -1;




            return 0;	//nNodeK, GetDistances [3], GetRotates [3]
        }

    } // end of class
} // end of namespace
