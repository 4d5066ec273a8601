/*
 * Stores two kinds of analysis input record and builds the point table of a piecewise curve.
 * SFuncData holds a named function, its parameters and a list of (dTime, value) pairs;
 * GenFuncValueData fills such a list by sampling SFunction, which takes its peak factor from
 * GetAlfaMax keyed by an intensity string. SPLDData holds a load-case record that lists functions
 * by name, and GeneratSpldInfo fills it for a direction label using the same name a new SFuncData
 * carries. ShapeNameList pairs a shape name with a string list for serialization. Both record
 * classes have copy constructors that give the copy its own lists.
 */
using System;
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
	/// <summary>
	/// A new instance is named China(GB50011-01) with code name CH2001 and an empty point list;
	/// points come either from AddFuncValue or from assigning the result of GenFuncValueData.
	/// </summary>
	public class SFuncData : IJalnodexObject
	{
		private string m_strName;

		private int m_nType;

		private int m_nMethod;

		private double m_dScale_Max;

		private double m_dGRAV;

		private double m_dDR;

		private string m_strDes;

		private string m_strCodeName;
        
        private int m_nGroup;

        private string m_strLieDu;

        private string m_strSite;

        private string m_strbFreQuent;

        private double m_dDesignT;

        private double m_dDesignR;

        /// <summary>
        /// The getter hands out the live list, so a caller that adds to it changes this object;
        /// setting it replaces the reference, and a null list makes AddFuncValue throw.
        /// </summary>
        private List<KeyValuePair<double, double>> m_FuncValueData;

        public SFuncData()
        {
            this.m_strName = "China(GB50011-01)";
            this.m_nType = 1;
            this.m_nMethod = 0;
            this.m_dScale_Max = 1.0;
            this.m_dGRAV = 9.806;
            this.m_dDR = 0.999;
            this.m_strDes = "";
            this.m_strCodeName = "CH2001";
            this.m_nGroup = 0;
            this.m_strLieDu = "0.10g";
            this.m_strSite = "III";
            this.m_strbFreQuent = "FREQUENT";
            this.m_dDesignT = 0.35;
            this.p_dDesignR = 0.05;
            this.m_FuncValueData = new List<KeyValuePair<double, double>>();
            this.Status = MemberStatus.Original;
        }

		/// <summary>
		/// Copies every field and rebuilds the point list as a new list, so adding or removing
		/// points on the copy leaves src untouched (the pairs are value types). Status is copied
		/// from src rather than reset.
		/// </summary>
		public SFuncData(SFuncData src)
		{
			this.m_strName = src.m_strName;
			this.m_nType = src.m_nType;
			this.m_nMethod = src.m_nMethod;
			this.m_dScale_Max = src.m_dScale_Max;
			this.m_dGRAV = src.m_dGRAV;
			this.m_dDR = src.m_dDR;
			this.m_strDes = src.m_strDes;
			this.m_strCodeName = src.m_strCodeName;
			this.m_nGroup = src.m_nGroup;
			this.m_strLieDu = src.m_strLieDu;
			this.m_strSite = src.m_strSite;
			this.m_strbFreQuent = src.m_strbFreQuent;
			this.m_dDesignT = src.m_dDesignT;
			this.p_dDesignR = src.m_dDesignR;
			this.m_FuncValueData = new List<KeyValuePair<double, double>>(src.m_FuncValueData);
			this.Status = src.Status;
		}

		public string p_strName
		{
			get
			{
				return this.m_strName;
			}
			set
			{
				this.m_strName = value;
			}
		}

		public int p_nType
		{
			get
			{
				return this.m_nType;
			}
			set
			{
				this.m_nType = value;
			}
		}

		public int p_nMethod
		{
			get
			{
				return this.m_nMethod;
			}
			set
			{
				this.m_nMethod = value;
			}
		}

		public double p_dScale_Max
		{
			get
			{
				return this.m_dScale_Max;
			}
			set
			{
				this.m_dScale_Max = value;
			}
		}

		public double p_dGRAV
		{
			get
			{
				return this.m_dGRAV;
			}
			set
			{
				this.m_dGRAV = value;
			}
		}

		public double p_dDR
		{
			get
			{
				return this.m_dDR;
			}
			set
			{
				this.m_dDR = value;
			}
		}

		public string p_strDes
		{
			get
			{
				return this.m_strDes;
			}
			set
			{
				this.m_strDes = value;
			}
		}

		public string p_strCodeName
		{
			get
			{
				return this.m_strCodeName;
			}
			set
			{
				this.m_strCodeName = value;
			}
		}

        public int p_nGroup
        {
            get
            {
                return this.m_nGroup;
            }
            set
            {
                this.m_nGroup = value;
            }
        }

        public string p_strLieDu
        {
            get
            {
                return this.m_strLieDu;
            }
            set
            {
                this.m_strLieDu = value;
            }
        }

        public string p_strSite
        {
            get
            {
                return this.m_strSite;
            }
            set
            {
                this.m_strSite = value;
            }
        }

        public string p_strbFreQuent
        {
            get
            {
                return this.m_strbFreQuent;
            }
            set
            {
                this.m_strbFreQuent = value;
            }
        }

        public double p_dDesignT
        {
            get
            {
                return this.m_dDesignT;
            }
            set
            {
                this.m_dDesignT = value;
            }
        }

        public double p_dDesignR
        {
            get
            {
                return this.m_dDesignR;
            }
            set
            {
                this.m_dDesignR = value;
            }
        }

        public List<KeyValuePair<double, double>> p_FuncValueData
        {
            get
            {
                return this.m_FuncValueData;
            }
            set
            {
                this.m_FuncValueData = value;
            }
        }

        /// <summary>
        /// Appends without sorting or checking keys, so duplicate or out-of-order points are kept
        /// exactly as given.
        /// </summary>
        public void AddFuncValue(double dVal1, double dVal2)
		{
			this.m_FuncValueData.Add(new KeyValuePair<double, double>(dVal1, dVal2));
		}

        /// <summary>
        /// Substring test: a code name containing CH2001 anywhere matches. The test is
        /// case-sensitive, and a null code name throws.
        /// </summary>
        public bool IsCH2001()
        {
            return this.m_strCodeName.Contains("CH2001");
        }

        public bool IsCH2010()
        {
            return this.m_strCodeName.Contains("CH2010");
        }

        public bool IsCHSH2003()
        {
            return this.m_strCodeName.Contains("CHSH2003");
        }

        public string GetLieDu()
        {
            return this.p_strLieDu;
        }

		/// <summary>
		/// Exact string match, so "0.1g", "0.10G" or any text not listed returns 0.0. With bFOrO
		/// true the table runs from 0.05g→0.04 up to 0.40g→0.32. With it false the table starts at
		/// 0.10g, so "0.05g" also returns 0.0.
		/// </summary>
		private static double GetAlfaMax(string strDZSFLD, bool bFOrO)
		{
			double result = 0.0;
			if (bFOrO)
			{
				if ("0.05g" == strDZSFLD)
				{
					result = 0.04;
				}
				else if ("0.10g" == strDZSFLD)
				{
					result = 0.08;
				}
				else if ("0.15g" == strDZSFLD)
				{
					result = 0.12;
				}
				else if ("0.20g" == strDZSFLD)
				{
					result = 0.16;
				}
				else if ("0.30g" == strDZSFLD)
				{
					result = 0.24;
				}
				else if ("0.40g" == strDZSFLD)
				{
					result = 0.32;
				}
			}
			else if ("0.10g" == strDZSFLD)
			{
				result = 0.5;
			}
			else if ("0.15g" == strDZSFLD)
			{
				result = 0.72;
			}
			else if ("0.20g" == strDZSFLD)
			{
				result = 0.9;
			}
			else if ("0.30g" == strDZSFLD)
			{
				result = 1.2;
			}
			else if ("0.40g" == strDZSFLD)
			{
				result = 1.4;
			}
			return result;
		}

		/// <summary>
		/// Builds a curve scaled by alfaMax in five parts. It rises linearly from 0.45·alfaMax at 0
		/// to num3·alfaMax at 0.1. It stays flat until dDesignT, then decays as a power law with
		/// exponent num until 5·dDesignT. From there it falls along a line of slope num2·alfaMax
		/// until 6.0, and after that it holds at its 6.0 value.
		/// </summary>
		private static double SFunction(double dTime, double dDr, double dDesignT, bool bQuakeFrequent, string strLieDu)
		{
			double result = 0.0;
			// All three factors depend only on dDr; at dDr = 0.05 they reduce to num = 0.9, num2 =
			// 0.02 and num3 = 1.0.
			double num = 0.9 + (0.05 - dDr) / (0.5 + 5.0 * dDr);
			double num2 = 0.02 + (0.05 - dDr) / 8.0;
			double num3 = 1.0 + (0.05 - dDr) / (0.06 + 1.7 * dDr);
			// When alfaMax is 0 (intensity string not matched), every branch returns 0.
			double alfaMax = SFuncData.GetAlfaMax(strLieDu, bQuakeFrequent);
			// The branches are tested in order. If dDesignT ≤ 0.1 the flat part is never reached,
			// and if 5·dDesignT ≥ 6.0 the sloped part is never reached.
			if (dTime < 0.1)
			{
				result = (num3 - 0.45) * alfaMax * (dTime / 0.1) + 0.45 * alfaMax;
			}
			else if (dTime < dDesignT)
			{
				result = num3 * alfaMax;
			}
			else if (dTime < 5.0 * dDesignT)
			{
				// Example with dDr = 0.05, "0.10g" and frequent (alfaMax 0.08), dDesignT 0.35: t =
				// 0 gives 0.036, t = 0.2 gives 0.08, and t = 0.7 gives 0.5^0.9·0.08 ≈ 0.0429.
				result = Math.Pow(dDesignT / dTime, num) * num3 * alfaMax;
			}
			else if (dTime < 6.0)
			{
				// At t = 5·dDesignT this equals the decay branch's value 0.2^num·num3·alfaMax, so
				// the two parts meet; that is 0.2^0.9·0.08 ≈ 0.0188 for the numbers above.
				result = (num3 * Math.Pow(0.2, num) - num2 * (dTime - 5.0 * dDesignT)) * alfaMax;
			}
			else
			{
				// The sloped formula is frozen at t = 6.0, so every larger t returns the same
				// value.
				result = (num3 * Math.Pow(0.2, num) - num2 * (6.0 - 5.0 * dDesignT)) * alfaMax;
			}
			return result;
		}

		/// <summary>
		/// Returns nStep + 1 points: nStep evenly spaced times from 0 up to but excluding
		/// dMaxMethod, plus a closing point at exactly dMaxMethod. For nStep = 4 and dMaxMethod = 6
		/// the times are 0, 1.5, 3, 4.5 and 6. With nStep ≤ 0 the loop is skipped and only the
		/// closing point is returned, so the division by nStep is never evaluated.
		/// </summary>
		public static List<KeyValuePair<double, double>> GenFuncValueData(int nStep, double dMaxMethod, double dDr, double dDesignT, bool bFreQuent, string strLieDu)
		{
			var list = new List<KeyValuePair<double, double>>();
			for (int i = 0; i < nStep; i++)
			{
				double dTime = dMaxMethod / (double)nStep * (double)i;
				double value = SFuncData.SFunction(dTime, dDr, dDesignT, bFreQuent, strLieDu);
				KeyValuePair<double, double> item = new KeyValuePair<double, double>(dTime, value);
				list.Add(item);
			}
			// Added separately so the last sample lands exactly on dMaxMethod instead of one step
			// short of it.
			KeyValuePair<double, double> item2 = new KeyValuePair<double, double>(dMaxMethod, SFuncData.SFunction(dMaxMethod, dDr, dDesignT, bFreQuent, strLieDu));
			list.Add(item2);
			return list;
		}
	}

    /// <summary>
    /// Both members start non-null (an empty string and an empty list), but the setters accept
    /// null.
    /// </summary>
    [global::System.Serializable]
    public class ShapeNameList
    {
        public List<string> List
        {
            get
            {
                return this.list;
            }
            set
            {
                this.list = value;
            }
        }

        public string Shape
        {
            get
            {
                return this.shape;
            }
            set
            {
                this.shape = value;
            }
        }

        private string shape = string.Empty;

        private List<string> list = new List<string>();
    }

	/// <summary>
	/// Most options are held as keyword strings such as "YES", "NO", "XY", "LINEAR" or "SRSS"
	/// rather than booleans or enums, so their values must be compared as exact text.
	/// </summary>
	public class SPLDData : IJalnodexObject
    {
        private string m_strName;

        private string m_strDir;

        protected double m_dRotAngle;

        protected double m_dScale;

        protected double m_dPmft;

        private string m_strbDamp;

        private string m_strbEcc;

        private string m_strInterp;

        private string m_strDes;

        private string m_strComType;

        private string m_strbAddSign;

        private int m_nSignType;

        private string m_strbMode;

        private List<string> m_arrFuncName;

        /// <summary>
        /// Unlike the fields above, these four are public and have no wrapping property.
        /// </summary>
        public int m_nSMETHOD;

        public string m_strAUTOE;

        public double m_dECC;

        public List<KeyValuePair<string, double>> m_EcList;

        public SPLDData()
        {
            this.m_strName = string.Empty;
            this.m_strDir = "XY";
            this.m_dRotAngle = 0.0;
            this.m_dScale = 1.0;
            this.m_dPmft = 0.8;
            this.m_strbDamp = "NO";
            this.m_strbEcc = "NO";
            this.m_strInterp = "LINEAR";
            this.m_strDes = "";
            this.m_strComType = "SRSS";
            this.m_strbAddSign = "YES";
            this.m_nSignType = 0;
            this.m_strbMode = "YES";
            this.m_arrFuncName = new List<string>();
            this.m_nSMETHOD = 0;
            this.m_strAUTOE = "YES";
            this.m_dECC = 5.0;
            this.m_EcList = new List<KeyValuePair<string, double>>();
            this.Status = MemberStatus.Original;
        }

        /// <summary>
        /// Both lists are rebuilt, so the copy can gain or lose function names and eccentricity
        /// pairs without changing src.
        /// </summary>
        public SPLDData(SPLDData src)
        {
            this.m_strName = src.m_strName;
            this.m_strDir = src.m_strDir;
            this.m_dRotAngle = src.m_dRotAngle;
            this.m_dScale = src.m_dScale;
            this.m_dPmft = src.m_dPmft;
            this.m_strbDamp = src.m_strbDamp;
            this.m_strbEcc = src.m_strbEcc;
            this.m_strInterp = src.m_strInterp;
            this.m_strDes = src.m_strDes;
            this.m_strComType = src.m_strComType;
            this.m_strbAddSign = src.m_strbAddSign;
            this.m_nSignType = src.m_nSignType;
            this.m_strbMode = src.m_strbMode;
            this.m_arrFuncName = new List<string>(src.m_arrFuncName);
            this.m_nSMETHOD = src.m_nSMETHOD;
            this.m_strAUTOE = src.m_strAUTOE;
            this.m_dECC = src.m_dECC;
            this.m_EcList = new List<KeyValuePair<string, double>>(src.m_EcList);
            this.Status = src.Status;
        }

        public string p_strName
        {
            get
            {
                return this.m_strName;
            }
            set
            {
                this.m_strName = value;
            }
        }

        public string p_strDir
        {
            get
            {
                return this.m_strDir;
            }
            set
            {
                this.m_strDir = value;
            }
        }

        public double p_dRotAngle
        {
            get
            {
                return this.m_dRotAngle;
            }
            set
            {
                this.m_dRotAngle = value;
            }
        }

        public double p_dScale
        {
            get
            {
                return this.m_dScale;
            }
            set
            {
                this.m_dScale = value;
            }
        }

        public double p_dPmft
        {
            get
            {
                return this.m_dPmft;
            }
            set
            {
                this.m_dPmft = value;
            }
        }

        public string p_strbDamp
        {
            get
            {
                return this.m_strbDamp;
            }
            set
            {
                this.m_strbDamp = value;
            }
        }

        public string p_strbEcc
        {
            get
            {
                return this.m_strbEcc;
            }
            set
            {
                this.m_strbEcc = value;
            }
        }

        public string p_strInterp
        {
            get
            {
                return this.m_strInterp;
            }
            set
            {
                this.m_strInterp = value;
            }
        }

        public string p_strDes
        {
            get
            {
                return this.m_strDes;
            }
            set
            {
                this.m_strDes = value;
            }
        }

        public string p_strComType
        {
            get
            {
                return this.m_strComType;
            }
            set
            {
                this.m_strComType = value;
            }
        }

        public string p_strbAddSign
        {
            get
            {
                return this.m_strbAddSign;
            }
            set
            {
                this.m_strbAddSign = value;
            }
        }

        public int p_nSignType
        {
            get
            {
                return this.m_nSignType;
            }
            set
            {
                this.m_nSignType = value;
            }
        }

        public string p_strbMode
        {
            get
            {
                return this.m_strbMode;
            }
            set
            {
                this.m_strbMode = value;
            }
        }

        public List<string> p_arrFuncName
        {
            get
            {
                return this.m_arrFuncName;
            }
            set
            {
                this.m_arrFuncName = value;
            }
        }

        /// <summary>
        /// The name becomes the label and one function name is appended; a second call appends it
        /// again. "EY" sets the rotation to 90, and "EZ" switches the direction to "Z" with factor
        /// 1. Every label other than "EZ" takes dDiscoefficient as p_dPmft, so "EX" keeps direction
        /// XY and angle 0. The result is always true.
        /// </summary>
        public bool GeneratSpldInfo(string StrQuakeDirection, double dDiscoefficient)
        {
			this.p_strName = StrQuakeDirection;
            // This text equals the p_strName that a new SFuncData starts with.
            this.p_arrFuncName.Add("China(GB50011-01)");
			if(StrQuakeDirection == "EY")
            {
				this.p_dRotAngle = 90;
            }
			if(StrQuakeDirection == "EZ")
            {
				this.p_strDir = "Z";
				this.p_dPmft = 1;
            }
            else
            {
				this.p_dPmft = dDiscoefficient;
            }
            return true;
        }
        /// <summary>
        /// Orders by name only. Equal names return 0 at once; otherwise string.CompareTo gives a
        /// culture-sensitive order.
        /// </summary>
        public override int CompareTo(object obj)
		{
			SPLDData sPLDData = obj as SPLDData;
			if (this.p_strName == sPLDData.p_strName)
			{
				return 0;
			}
			return this.p_strName.CompareTo(sPLDData.p_strName);
		}
	}
}
