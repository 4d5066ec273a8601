/*
 * Holds three model records: floor loads tied to a set of node keys, named floor load types with
 * four case/load/flag slots, and frame end releases with six flags and six values at each of the i
 * and j ends. All three extend IJalnodexObject. Every constructor sets Status to
 * MemberStatus.Original, and each class overrides CompareTo so records can be sorted and matched
 * field by field. FloorLoad and FloorLoadType also build a string reference key. FrameRLS can
 * derive its '0'/'1' flag strings from numeric values, or set numeric values from boolean flags.
 */
using System;
using System.Collections;
using System.Text;

using BELSAZO.Common.Types;

namespace Norbevia.DataBase.Jalnodex
{	
    /// <summary>
    /// A floor load record. Its lookup identity is the name plus the sorted node keys (see
    /// GetRefKey), while CompareTo orders by every field.
    /// </summary>
    public class FloorLoad : IJalnodexObject
    {
        /// <summary>
        /// Starts with empty strings, iDist 1, zero numbers and a four-slot key array holding
        /// zeros.
        /// </summary>
        public FloorLoad()
        {
            //구조물에서 카피합니다.
            //구조물에서 사용하기 때문에 public 변수입니다.
            strName = "";
            iDist = 1;
            dAngle = 0.0;
            

            iSBeam = 0;
            dSbang = 0.0;
            dSbuw = 0.0;
            strDir = "";
            bProj = false;
            strDesc = "";
            strGroup = "";
            lstKey = new int[4];
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Copies lstKey into a new array of the same length with CopyTo, so later writes to the
        /// caller's array do not reach this object.
        /// </summary>
        public FloorLoad(string strName, int iDist, double dAngle,
            int iSBeam, double dSbang, double dSbuw, 
            string strDir, bool bProj,
            string strDesc, string strGroup, ref int[] lstKey)
        {
            this.strName = strName;
            this.iDist = iDist;
            this.dAngle = dAngle;

            this.iSBeam = iSBeam;
            this.dSbang = dSbang;
            this.dSbuw = dSbuw;
            this.strDir = strDir;
            this.bProj = bProj;
            this.strDesc = strDesc; 
            this.strGroup = strGroup;
            this.lstKey = new int[lstKey.GetLength(0)];
            lstKey.CopyTo(this.lstKey, 0);
            Status = MemberStatus.Original;
        }

        #region 기본 property
        public string strName;
        public int iDist;
        public double dAngle;
        

        public int iSBeam;
        public double dSbang;
        public double dSbuw;
        public string strDir;
        public bool bProj;
        public string strDesc;
        public string strGroup;
        /// <summary>
        /// Node keys. GetNodeKey sorts its own list built from them, so the order in which keys are
        /// stored here does not change the node key string.
        /// </summary>
        public int[] lstKey;
        #endregion



        /// <summary>
        /// Name, a colon, then the node key. For example, name "FL1" with keys {0,0,0,0} gives
        /// "FL1:0-0-0-0".
        /// </summary>
        public string GetRefKey()
        {
            return string.Format("{0}:{1}", strName, GetNodeKey());
        }
        /// <summary>
        /// Adds the keys to an IntList, sorts it, and joins the values with hyphens, with no hyphen
        /// before the first value.
        /// </summary>
        public string GetNodeKey()
        {
            IntList list = new IntList();
            list.AddList(lstKey);
            list.Sort();
            // Reads the first entry directly, so lstKey needs at least one element for this method
            // to return.
            string strValue = list[0].ToString();
            for (int i = 1; i < list.Count; i++)
            {
                strValue += string.Format("-{0}", list[i]);
            }
            return strValue;

        }

        #region IComparer 멤버
        /// <summary>
        /// Returns the first nonzero comparison, taking fields in declaration order and then the
        /// key arrays and Status. An argument that is not a FloorLoad, including null, compares as
        /// 0. Doubles are compared exactly with double.CompareTo, with no tolerance.
        /// </summary>
        public override int CompareTo(object obj)
        {
            FloorLoad other = obj as FloorLoad;
            if (other == null)
            {
                return 0;
            }
            int check = 0;
            check = strName.CompareTo(other.strName);
            if (check != 0)
            {
                return check;
            }
            check = iDist.CompareTo(other.iDist);
            if (check != 0)
            {
                return check;
            }
            check = dAngle.CompareTo(other.dAngle);
            if (check != 0)
            {
                return check;
            }

            check = iSBeam.CompareTo(other.iSBeam);
            if (check != 0)
            {
                return check;
            }
            check = dSbang.CompareTo(other.dSbang);
            if (check != 0)
            {
                return check;
            }
            check = dSbuw.CompareTo(other.dSbuw);
            if (check != 0)
            {
                return check;
            }
            check = strDir.CompareTo(other.strDir);
            if (check != 0)
            {
                return check;
            }
            check = bProj.CompareTo(other.bProj);
            if (check != 0)
            {
                return check;
            }
            check = strDesc.CompareTo(other.strDesc);
            if (check != 0)
            {
                return check;
            }
            check = strGroup.CompareTo(other.strGroup);
            if (check != 0)
            {
                return check;
            }
            // Key arrays are ordered by Compare, which is not defined in this class; Status is the
            // last tie-breaker after it.
            check = Compare(lstKey, other.lstKey);
            if (check != 0)
            {
                return check;
            }
            check = Status.CompareTo(other.Status);
            if (check != 0)
            {
                return check;
            }

            return check;
        }
        #endregion

    }


    /// <summary>
    /// A named load type with four parallel slots, each made of a case name, a load value and a
    /// bool. GetLoadCases, GetLoads and GetBSubs each return one column as a new four-element
    /// array, with index 0 to 3 matching suffixes 1 to 4.
    /// </summary>
    public class FloorLoadType : IJalnodexObject
    {
        #region 기본 property
        public string strName;
        public string strDesc;
        public string strCase1;
        public string strCase2;
        public string strCase3;
        public string strCase4;
        public double dLoad1;
        public double dLoad2;
        public double dLoad3;
        public double dLoad4;
        public bool bSub1;
        public bool bSub2;
        public bool bSub3;
        public bool bSub4;
        #endregion

        public FloorLoadType(string strName, string strDesc,
            string strCase1, double dLoad1, bool bSub1,
            string strCase2, double dLoad2, bool bSub2,
            string strCase3, double dLoad3, bool bSub3,
            string strCase4, double dLoad4, bool bSub4)
        {
            this.strName = strName;
            this.strDesc = strDesc;
            this.strCase1 = strCase1;
            this.dLoad1 = dLoad1;
            this.bSub1 = bSub1;
            this.strCase2 = strCase2;
            this.dLoad2 = dLoad2;
            this.bSub2 = bSub2;
            this.strCase3 = strCase3;
            this.dLoad3 = dLoad3;
            this.bSub3 = bSub3;
            this.strCase4 = strCase4;
            this.dLoad4 = dLoad4;
            this.bSub4 = bSub4;
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// The key is the name alone, so two types with the same name share a key.
        /// </summary>
        public string GetRefKey()
        {
            return strName;
        }
        public string[] GetLoadCases()
        {
            string[] val = new string[4];
            val[0] = this.strCase1;
            val[1] = this.strCase2;
            val[2] = this.strCase3;
            val[3] = this.strCase4;
            return val;
        }
        public double[] GetLoads()
        {
            double[] val = new double[4];
            val[0] = this.dLoad1;
            val[1] = this.dLoad2;
            val[2] = this.dLoad3;
            val[3] = this.dLoad4;
            return val;
        }
        public bool[] GetBSubs()
        {
            bool[] val = new bool[4];
            val[0] = this.bSub1;
            val[1] = this.bSub2;
            val[2] = this.bSub3;
            val[3] = this.bSub4;
            return val;
        }

        #region IComparer 멤버
        /// <summary>
        /// Orders by name only, so types with equal names compare as 0 even when their cases or
        /// loads differ. The direct cast throws InvalidCastException if obj is another type.
        /// </summary>
        public override int CompareTo(object obj)
        {
            FloorLoadType other = (FloorLoadType)obj;

            int check = strName.CompareTo(other.strName);

            return check;
        }
        #endregion
    }

	/// <summary>
	/// A release record for one element. strFlagi and strFlagj hold six characters each, with index
	/// 0 to 5 matching the Fx, Fy, Fz, Mx, My and Mz values of that end, and '1' marking a set
	/// component.
	/// </summary>
	public class FrameRLS : IJalnodexObject
	{
        #region 기본 property
		public int		iElemK;		    //!< 요소번호 (i Node)
        public bool bValue;
        public string strFlagi;
		public double	dFxi;
		public double	dFyi;
		public double	dFzi;
		public double	dMxi;
		public double	dMyi;
		public double	dMzi;

        public string strFlagj;
        public double dFxj;
        public double dFyj;
        public double dFzj;
        public double dMxj;
        public double dMyj;
        public double dMzj;

        public string strGroup;   //!< 경계조건 그룹명
        #endregion

        /// <summary>
        /// The default object has element -1, both flags "000000", all values zero and ID not set.
        /// CopyI and CopyJ start from this state.
        /// </summary>
        public FrameRLS()
		{
			iElemK  = -1;
            bValue = false;
            strFlagi = "000000";
			dFxi    = 0.0;
			dFyi    = 0.0;
			dFzi    = 0.0;
			dMxi    = 0.0;
			dMyi    = 0.0;
			dMzi    = 0.0;

            strFlagj = "000000";
            dFxj = 0.0;
            dFyj = 0.0;
            dFzj = 0.0;
            dMxj = 0.0;
            dMyj = 0.0;
            dMzj = 0.0;

			strGroup    = "";
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Sets ID and iElemK to the element number and takes both flag strings as given. Every
        /// value stays 0.0 whatever the flags contain.
        /// </summary>
        public FrameRLS(int iElemK, string strFlagi, string strFlagj)
        {
            ID = iElemK;
            this.iElemK = iElemK;
            this.bValue = false;
            this.strFlagi = strFlagi;
            this.dFxi = 0.0;
            this.dFyi = 0.0;
            this.dFzi = 0.0;
            this.dMxi = 0.0;
            this.dMyi = 0.0;
            this.dMzi = 0.0;

            this.strFlagj = strFlagj;
            this.dFxj = 0.0;
            this.dFyj = 0.0;
            this.dFzj = 0.0;
            this.dMxj = 0.0;
            this.dMyj = 0.0;
            this.dMzj = 0.0;

            this.strGroup = "";
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Takes flags and values as given, without checking that they agree.
        /// </summary>
        public FrameRLS(
            int iElemK, bool bValue,
            string strFlagi, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi,
            string strFlagj, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj,
            string strGroup)
        {
            ID = iElemK;
            this.iElemK = iElemK;
            this.bValue = bValue;
            this.strFlagi = strFlagi;
            this.dFxi = dFxi;
            this.dFyi = dFyi;
            this.dFzi = dFzi;
            this.dMxi = dMxi;
            this.dMyi = dMyi;
            this.dMzi = dMzi;

            this.strFlagj = strFlagj;
            this.dFxj = dFxj;
            this.dFyj = dFyj;
            this.dFzj = dFzj;
            this.dMxj = dMxj;
            this.dMyj = dMyj;
            this.dMzj = dMzj;

            this.strGroup = strGroup;
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// Derives each end's flag string from its six values through GetFixFlags, so here a flag
        /// is '1' exactly when its value is nonzero.
        /// </summary>
        public FrameRLS(
            int iElemK, bool bValue,
            double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi,
            double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, 
            string strGroup)
        {
            ID = iElemK;
            this.iElemK = iElemK;
            this.bValue = bValue;
            this.strFlagi = GetFixFlags(dFxi, dFyi, dFzi, dMxi, dMyi, dMzi);
            this.dFxi = dFxi;
            this.dFyi = dFyi;
            this.dFzi = dFzi;
            this.dMxi = dMxi;
            this.dMyi = dMyi;
            this.dMzi = dMzi;

            this.strFlagj = GetFixFlags(dFxj, dFyj, dFzj, dMxj, dMyj, dMzj);
            this.dFxj = dFxj;
            this.dFyj = dFyj;
            this.dFzj = dFzj;
            this.dMxj = dMxj;
            this.dMyj = dMyj;
            this.dMzj = dMzj;

            this.strGroup = strGroup;
            Status = MemberStatus.Original;
        }

        /// <summary>
        /// bool Type의 FlagI를 반환
        /// </summary>
        /// <returns></returns>
        public bool[] GetIFixFlags()
        {
            // The result always has six entries. Characters other than '1' give false, as do
            // positions past the end of a shorter string, and the string must not be longer than
            // six characters.
            bool[] boolFlags = new bool[6];
            for (int i = 0; i < strFlagi.Length; i++)
            {
                boolFlags[i] = strFlagi[i].Equals('1');
            }
            return boolFlags;
        }

        /// <summary>
        /// Counts the '1' characters in strFlagi; for example, "100001" gives 2.
        /// </summary>
        public int GetIReleaseCount()
        {
            int cnt = 0;
            for (int i = 0; i < strFlagi.Length; i++)
            {
                if (strFlagi[i].Equals('1'))
                {
                    cnt++;
                }                
            }
            return cnt;
        }

        /// <summary>
        /// Rebuilds strFlagi from "000000". Each true entry turns its position to '1' and sets the
        /// matching i-end value to 1.0. Values for false entries are not reset. flags may hold at
        /// most six entries, because Replace throws ArgumentOutOfRangeException past index 5.
        /// </summary>
        public void SetIFixFlags(bool[] flags)
        {
            var strReleases = new StringBuilder("000000");

            for (int i = 0; i < flags.Length; i++)
            {
                if (flags[i] == true)
                {
                    // Replacing one character at index i changes only that position. For example,
                    // {true,false,false,false,false,true} gives "100001" and sets dFxi and dMzi to
                    // 1.0.
                    strReleases.Replace('0', '1', i, 1);
                    if (i == 0)
                    {
                        this.dFxi = 1.0;
                    }
                    else if (i == 1)
                    {
                        this.dFyi = 1.0;
                    }
                    else if (i == 2)
                    {
                        this.dFzi = 1.0;
                    }
                    else if (i == 3)
                    {
                        this.dMxi = 1.0;
                    }
                    else if (i == 4)
                    {
                        this.dMyi = 1.0;
                    }
                    else if (i == 5)
                    {
                        this.dMzi = 1.0;
                    }
                }
            }

            strFlagi = strReleases.ToString();
        }

        /// <summary>
        /// Any value with nonzero magnitude, positive or negative, sets its position. For example,
        /// (0, 2.5, 0, 0, 0, -1) gives "010001". NaN fails the test and leaves '0'. Reads no
        /// instance fields.
        /// </summary>
        public string GetFixFlags(double dFx, double dFy, double dFz, double dMx, double dMy, double dMz)
        {
            var strReleases = new StringBuilder("000000");

            if (Math.Abs(dFx) > 0)
            {
                strReleases.Replace('0', '1', 0, 1);
            }
            if (Math.Abs(dFy) > 0)
            {
                strReleases.Replace('0', '1', 1, 1);
            }
            if (Math.Abs(dFz) > 0)
            {
                strReleases.Replace('0', '1', 2, 1);
            }
            if (Math.Abs(dMx) > 0)
            {
                strReleases.Replace('0', '1', 3, 1);
            }
            if (Math.Abs(dMy) > 0)
            {
                strReleases.Replace('0', '1', 4, 1);
            }
            if (Math.Abs(dMz) > 0)
            {
                strReleases.Replace('0', '1', 5, 1);
            }
            return strReleases.ToString();
        }
        /// <summary>
        /// bool Type의 FlagJ를 반환
        /// </summary>
        /// <returns></returns>
        public bool[] GetJFixFlags()
        {
            // Works like GetIFixFlags, but reads the j-end string.
            bool[] boolFlags = new bool[6];
            for (int i = 0; i < strFlagj.Length; i++)
            {
                boolFlags[i] = strFlagj[i].Equals('1');
            }
            return boolFlags;
        }

        /// <summary>
        /// Counts the '1' characters in strFlagj.
        /// </summary>
        public int GetJReleaseCount()
        {
            int cnt = 0;
            for (int i = 0; i < strFlagj.Length; i++)
            {
                if (strFlagj[i].Equals('1'))
                {
                    cnt++;
                }
            }
            return cnt;
        }

        /// <summary>
        /// Mirrors SetIFixFlags for the j end: it rewrites strFlagj and sets only the j-end values,
        /// leaving the i end untouched.
        /// </summary>
        public void SetJFixFlags(bool[] flags)
        {
            var strReleases = new StringBuilder("000000");

            for (int i = 0; i < flags.Length; i++)
            {
                if (flags[i] == true)
                {
                    strReleases.Replace('0', '1', i, 1);
                    if (i == 0)
                    {
                        this.dFxj = 1.0;
                    }
                    else if (i == 1)
                    {
                        this.dFyj = 1.0;
                    }
                    else if (i == 2)
                    {
                        this.dFzj = 1.0;
                    }
                    else if (i == 3)
                    {
                        this.dMxj = 1.0;
                    }
                    else if (i == 4)
                    {
                        this.dMyj = 1.0;
                    }
                    else if (i == 5)
                    {
                        this.dMzj = 1.0;
                    }
                }
            }

            strFlagj = strReleases.ToString();
        }

        /// <summary>
        /// These four methods each return a new three-element array. Distances1 and Rotates1 read
        /// the i-end forces and moments, and Distances2 and Rotates2 read the j end, so editing a
        /// result leaves this object unchanged.
        /// </summary>
        public double[] GetDistances1()
        {
            double[] dist1 = new double[] { this.dFxi, this.dFyi, this.dFzi };
            return dist1;
        }

        public double[] GetRotates1()
        {
            double[] rotates1 = new double[] { this.dMxi, this.dMyi, this.dMzi };
            return rotates1;
        }

        public double[] GetDistances2()
        {
            double[] dist2 = new double[] { this.dFxj, this.dFyj, this.dFzj };
            return dist2;
        }

        public double[] GetRotates2()
        {
            double[] rotates2 = new double[] { this.dMxj, this.dMyj, this.dMzj };
            return rotates2;
        }


        /// <summary>
        /// Copies bValue and the i-end flag and values into a default object. iElemK stays -1, ID
        /// is not set, the j end stays "000000" with zero values, and the group is emptied.
        /// </summary>
        public FrameRLS CopyI()
        {
            FrameRLS newRls = new FrameRLS();
            newRls.bValue = this.bValue;
            newRls.strFlagi = this.strFlagi;
            newRls.dFxi = this.dFxi;
            newRls.dFyi = this.dFyi;
            newRls.dFzi = this.dFzi;
            newRls.dMxi = this.dMxi;
            newRls.dMyi = this.dMyi;
            newRls.dMzi = this.dMzi;
            newRls.strGroup = "";
            newRls.Status = MemberStatus.Original;
            return newRls;
        }

        /// <summary>
        /// Copies only the j end. Unlike CopyI, bValue is not copied and stays false.
        /// </summary>
        public FrameRLS CopyJ()
        {
            FrameRLS newRls = new FrameRLS();
            newRls.strFlagj = this.strFlagj;
            newRls.dFxj = this.dFxj;
            newRls.dFyj = this.dFyj;
            newRls.dFzj = this.dFzj;
            newRls.dMxj = this.dMxj;
            newRls.dMyj = this.dMyj;
            newRls.dMzj = this.dMzj;
            newRls.strGroup = "";
            newRls.Status = MemberStatus.Original;
            return newRls;
        }

        /// <summary>
        /// Orders by element number, then the i and j flag strings, then the twelve values. Values
        /// within 1e-10 of each other count as equal; for example, 1.0 and 1.00000000005 fall
        /// through to the next field. bValue, strGroup and Status are not compared, so records that
        /// differ only there compare as 0. The direct cast throws InvalidCastException for other
        /// types.
        /// </summary>
        public override int CompareTo(object obj)
        {
            FrameRLS other = (FrameRLS)obj;
            if (this.iElemK > other.iElemK) return 1;
            if (this.iElemK < other.iElemK) return -1;

            if (this.strFlagi.CompareTo(other.strFlagi) > 0) return 1;
            if (this.strFlagi.CompareTo(other.strFlagi) < 0) return -1;

            if (this.strFlagj.CompareTo(other.strFlagj) > 0) return 1;
            if (this.strFlagj.CompareTo(other.strFlagj) < 0) return -1;

            if (this.dFxi - other.dFxi > 1e-10) return 1; if (this.dFxi - other.dFxi < -1e-10) return -1;
            if (this.dFyi - other.dFyi > 1e-10) return 1; if (this.dFyi - other.dFyi < -1e-10) return -1;
            if (this.dFzi - other.dFzi > 1e-10) return 1; if (this.dFzi - other.dFzi < -1e-10) return -1;
            if (this.dMxi - other.dMxi > 1e-10) return 1; if (this.dMxi - other.dMxi < -1e-10) return -1;
            if (this.dMyi - other.dMyi > 1e-10) return 1; if (this.dMyi - other.dMyi < -1e-10) return -1;
            if (this.dMzi - other.dMzi > 1e-10) return 1; if (this.dMzi - other.dMzi < -1e-10) return -1;

            if (this.dFxj - other.dFxj > 1e-10) return 1; if (this.dFxj - other.dFxj < -1e-10) return -1;
            if (this.dFyj - other.dFyj > 1e-10) return 1; if (this.dFyj - other.dFyj < -1e-10) return -1;
            if (this.dFzj - other.dFzj > 1e-10) return 1; if (this.dFzj - other.dFzj < -1e-10) return -1;
            if (this.dMxj - other.dMxj > 1e-10) return 1; if (this.dMxj - other.dMxj < -1e-10) return -1;
            if (this.dMyj - other.dMyj > 1e-10) return 1; if (this.dMyj - other.dMyj < -1e-10) return -1;
            if (this.dMzj - other.dMzj > 1e-10) return 1; if (this.dMzj - other.dMzj < -1e-10) return -1;

            return 0;
        }

	}
}
