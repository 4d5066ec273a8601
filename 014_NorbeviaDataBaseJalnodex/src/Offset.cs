/*
 * Holds an element's start and end offsets with an ID, a frame name in Type and an edit status,
 * and orders such records. The constructors choose Type by which components they take. The two
 * predicates tell whether either end carries an offset. CompareTo orders by ID, then Type, then
 * each component within a tolerance.
 */
using System;

namespace Norbevia.DataBase.Jalnodex
{
    public class Offset : IJalnodexObject
    {
        public string       Type    { get; set; }

        public double       LxR     { get; set; }
        public double       LyR     { get; set; }
        public double       LzR     { get; set; }
        public double       RxR     { get; set; }
        public double       RyR     { get; set; }
        public double       RzR     { get; set; }

        /// <summary>
        /// Tolerance passed to CompareDouble for every component in CompareTo; the 0.001 literals
        /// in the two predicates hold the same value.
        /// </summary>
        const double    dA      = 0.001;           

        /// <summary>
        /// Starts with ID 0, all six components zero and Type "ELEMENT".
        /// </summary>
        public Offset()
		{
            this.ID         = 0;
            this.Type       = "ELEMENT";    
            this.LxR        = 0;
            this.LyR        = 0;
            this.LzR        = 0;
            this.RxR        = 0;
            this.RyR        = 0;
            this.RzR        = 0;
            this.Status     = MemberStatus.Original;
		}

		/// <summary>
		/// Only the first two start components are given and the rest stay zero; Type is "ELEMENT",
		/// whereas the six-value constructor sets "GLOBAL".
		/// </summary>
		public Offset(int id, double LxR, double LyR)
		{
            this.ID         = id;
            this.Type       = "ELEMENT";    
			this.LxR        = LxR;
			this.LyR        = LyR;
			this.LzR        = 0.0;
			this.RxR        = 0.0;
			this.RyR        = 0.0;
			this.RzR        = 0.0;  
            this.Status     = MemberStatus.Original;
		}

		public Offset(int id, 
                        double LxR, double LyR, double LzR,
                              double RxR, double RyR, double RzR)
		{
            this.ID         = id;            
			this.Type       = "GLOBAL";    
            this.LxR        = LxR;
			this.LyR        = LyR;
			this.LzR        = LzR;
			this.RxR        = RxR;
			this.RyR        = RyR;
			this.RzR        = RzR;
            this.Status     = MemberStatus.Original;
		}

		/// <summary>
		/// Copies all eight properties, ID and Status included.
		/// </summary>
		public Offset(Offset node)
		{
            this.ID         = node.ID;            
			this.Type       = node.Type;
			this.LxR        = node.LxR;
			this.LyR        = node.LyR;
			this.LzR        = node.LzR;
			this.RxR        = node.RxR;
			this.RyR        = node.RyR;
			this.RzR        = node.RzR;
			this.Status     = node.Status;
		}

        #region Method
        /// <summary>
        /// True when any start component exceeds 0.001 in magnitude: LxR = -0.002 counts, while
        /// 0.0005 in all three does not.
        /// </summary>
        public bool HaveOffsetStart()
        {
            if (Math.Abs(this.LxR) > 0.001) return true;
            if (Math.Abs(this.LyR) > 0.001) return true;
            if (Math.Abs(this.LzR) > 0.001) return true;
            return false;
        }
        /// <summary>
        /// Same test for the end components RxR, RyR and RzR.
        /// </summary>
        public bool HaveOffsetEnd()
        {
            if (Math.Abs(this.RxR) > 0.001) return true;
            if (Math.Abs(this.RyR) > 0.001) return true;
            if (Math.Abs(this.RzR) > 0.001) return true;
            return false;
        }
        #endregion

        #region override method
        /// <summary>
        /// The cast makes any other type throw InvalidCastException. ID decides first, then the
        /// culture-sensitive string order of Type, then the components from start to end.
        /// </summary>
        public override int CompareTo (Object obj)
        {
            Offset right = (Offset)obj;
            if (this.ID > right.ID) return 1;
            if (this.ID < right.ID) return -1;

            if (this.Type.CompareTo(right.Type) > 0) return 1;
            if (this.Type.CompareTo(right.Type) < 0) return -1;

            int nReturn;
            nReturn = CompareDouble(this.LxR, right.LxR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.LxR, right.LxR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.LyR, right.LyR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.LzR, right.LzR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.RxR, right.RxR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.RyR, right.RyR, dA); if (nReturn != 0) return nReturn;
            nReturn = CompareDouble(this.RzR, right.RzR, dA); if (nReturn != 0) return nReturn;

            return 0;
        }
        #endregion  // end of override method
    } // end of class
} // end of namespace
