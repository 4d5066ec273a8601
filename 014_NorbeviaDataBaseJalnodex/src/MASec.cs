namespace Norbevia.DataBase.Jalnodex
{
	/// <summary>
	/// As a struct, plain assignment copies the fields but shares the dSize array; the constructor
	/// and Copy allocate a fresh array instead. A default value has a null dSize, so Initial or
	/// Copy must run before any size is read.
	/// </summary>
	public struct T_SECTBASE_D
	{
		public string strCode;

		public string strName;

		public string strName2;

		public double[] dSize;

		public T_SECTPROP_D SectPro;

		/// <summary>
		/// data.dSize must hold at least 10 values or the loop throws IndexOutOfRangeException;
		/// Copy below accepts shorter arrays.
		/// </summary>
		public T_SECTBASE_D(T_SECTBASE_D data)
		{
			this.strCode = data.strCode;
			this.strName = data.strName;
			this.strName2 = data.strName2;
			this.dSize = new double[10];
			this.SectPro = new T_SECTPROP_D(data.SectPro);
			for (int i = 0; i < 10; i++)
			{
				this.dSize[i] = data.dSize[i];
			}
		}

		/// <summary>
		/// A shorter source leaves the remaining slots at 0, so a 5-value source fills dSize[0..4]
		/// and zeros dSize[5..9]; a longer one is cut at 10.
		/// </summary>
		public void Copy(T_SECTBASE_D data)
		{
			this.strCode = data.strCode;
			this.strName = data.strName;
			this.strName2 = data.strName2;
			this.dSize = new double[10];
			this.SectPro = new T_SECTPROP_D(data.SectPro);
			for (int i = 0; i < System.Math.Min(10, data.dSize.Length); i++)
			{
				this.dSize[i] = data.dSize[i];
			}
		}

		/// <summary>
		/// Resets to empty strings and ten zero sizes; on a default struct this is what allocates
		/// dSize.
		/// </summary>
		public void Initial()
		{
			this.strCode = string.Empty;
			this.strName = string.Empty;
			this.strName2 = string.Empty;
			this.dSize = new double[10];
			this.SectPro.Initial();
			for (int i = 0; i < 10; i++)
			{
				this.dSize[i] = 0.0;
			}
		}

		/// <summary>
		/// Joins ten values at three decimals with colons, e.g. "300.000:150.000:0.000:…", using
		/// the current culture's decimal separator; needs all ten slots present.
		/// </summary>
		public string SizeToString()
		{
			return string.Format("{0:F3}:{1:F3}:{2:F3}:{3:F3}:{4:F3}:{5:F3}:{6:F3}:{7:F3}:{8:F3}:{9:F3}", new object[]
			{
				this.dSize[0],
				this.dSize[1],
				this.dSize[2],
				this.dSize[3],
				this.dSize[4],
				this.dSize[5],
				this.dSize[6],
				this.dSize[7],
				this.dSize[8],
				this.dSize[9]
			});
		}

		/// <summary>
		/// Returns 1 only when both code and name are non-empty and 2 otherwise; a null code or
		/// name throws.
		/// </summary>
		public int DBType()
		{
			if (this.strCode.Length > 0 && this.strName.Length > 0)
			{
				return 1;
			}
			return 2;
		}
	}

	public class Section : IJalnodexObject
	{
		private const double dEpsilon = 1E-10;

		public SectionType type;

		public string strFullName;

		/// <summary>
		/// A two-letter placement code. GetHorzAdjustType reads the L/C/R letter and
		/// GetVertAdjustType reads the T/C/B letter; any other text counts as centred on both axes.
		/// </summary>
		public string Offtype;

		/// <summary>
		/// Consulted only for a centred axis: 1 shifts by the centre's distance from the middle, 0
		/// gives no shift.
		/// </summary>
		public int iCent;

		/// <summary>
		/// Used when iVert or iHorz is 1: 0 takes the stored offset as the shift itself, any other
		/// value measures it inward from the named edge.
		/// </summary>
		public int iRef;

		/// <summary>
		/// 0 snaps to the edge named by Offtype; 1 applies dHOff_I/dHOff_J or dVOff_I/dVOff_J as
		/// set out in GetSectOffsetFromCentroid.
		/// </summary>
		public int iHorz;

		public double dHOff_I;

		public double dHOff_J;

		public int iVert;

		public double dVOff_I;

		public double dVOff_J;

		public bool bSD;

		public string strShape;

		public string strCraft;

		public T_SECTBASE_D m_Sect1;

		public T_SECTBASE_D m_Sect2;

		public double dElast;

		public double dDen;

		public double dPois;

		public double dPoic;

		public double dSF;

		public string OtherInfo = "";

		/// <summary>
		/// Returns to centre-centre with every flag and distance zero, so SetOffset leaves no trace
		/// of earlier values.
		/// </summary>
		public void InitialOffset()
		{
			this.Offtype = "CC";
			this.iCent = 0;
			this.iRef = 0;
			this.iHorz = 0;
			this.dHOff_I = 0.0;
			this.dHOff_J = 0.0;
			this.iVert = 0;
			this.dVOff_I = 0.0;
			this.dVOff_J = 0.0;
		}

		public Section()
		{
			this.ID = 0;
			this.type = SectionType.DBUSER;
			this.strFullName = string.Empty;
			this.bSD = false;
			this.strShape = string.Empty;
			this.InitialOffset();
			this.strCraft = "BUILT";
			// m_Sect1 and m_Sect2 are struct fields, so Initial runs on the stored value and
			// allocates its size array; every constructor does this or Copy before touching sizes.
			this.m_Sect1.Initial();
			this.m_Sect2.Initial();
			this.dElast = (this.dDen = (this.dPois = (this.dPoic = 0.0)));
			this.dSF = 1.0;
			this.OtherInfo = "";
			this.Status = MemberStatus.Original;
		}

		public Section(int nId, SectionType ntype, string strFullName, string strOffset, bool bSD, string strShape, string strCode, string strName)
		{
			this.InitialOffset();
			this.ID = nId;
			this.type = ntype;
			this.strFullName = strFullName;
			this.Offtype = strOffset;
			this.bSD = bSD;
			this.strShape = strShape;
			this.strCraft = "BUILT";
			this.m_Sect1.Initial();
			this.m_Sect2.Initial();
			this.m_Sect1.strCode = strCode;
			this.m_Sect1.strName = strName;
			this.dElast = (this.dDen = (this.dPois = (this.dPoic = 0.0)));
			this.dSF = 1.0;
			this.OtherInfo = "";
			this.Status = MemberStatus.Original;
		}

		/// <summary>
		/// Fills only the first five of m_Sect1's ten sizes; the rest stay 0.
		/// </summary>
		public Section(int nID, SectionType nType, string strFullName, string Offtype, bool bSD, string strShape, double dSize1, double dSize2, double dSize3, double dSize4, double dSize5)
		{
			this.InitialOffset();
			this.ID = nID;
			this.type = nType;
			this.strFullName = strFullName;
			this.Offtype = Offtype;
			this.bSD = bSD;
			this.strShape = strShape;
			this.strCraft = "BUILT";
			this.m_Sect1.Initial();
			this.m_Sect2.Initial();
			this.m_Sect1.dSize[0] = dSize1;
			this.m_Sect1.dSize[1] = dSize2;
			this.m_Sect1.dSize[2] = dSize3;
			this.m_Sect1.dSize[3] = dSize4;
			this.m_Sect1.dSize[4] = dSize5;
			this.dElast = (this.dDen = (this.dPois = (this.dPoic = 0.0)));
			this.dSF = 1.0;
			this.OtherInfo = "";
			this.Status = MemberStatus.Original;
		}

		public Section(Section SectD)
		{
			this.ID = SectD.ID;
			this.type = SectD.type;
			this.strFullName = SectD.strFullName;
			this.Offtype = SectD.Offtype;
			this.bSD = SectD.bSD;
			this.strShape = SectD.strShape;
			this.ForeignID = SectD.ForeignID;
			this.Offtype = SectD.Offtype;
			this.iCent = SectD.iCent;
			this.iRef = SectD.iRef;
			this.iHorz = SectD.iHorz;
			this.dHOff_I = SectD.dHOff_I;
			this.dHOff_J = SectD.dHOff_J;
			this.iVert = SectD.iVert;
			this.dVOff_I = SectD.dVOff_I;
			this.dVOff_J = SectD.dVOff_J;
			this.strCraft = "BUILT";
			// Copy gives both parts their own size arrays, so editing the copy's sizes leaves
			// SectD unchanged.
			this.m_Sect1.Copy(SectD.m_Sect1);
			this.m_Sect2.Copy(SectD.m_Sect2);
			this.dElast = SectD.dElast;
			this.dDen = SectD.dDen;
			this.dPoic = SectD.dPoic;
			this.dPois = SectD.dPois;
			this.dSF = SectD.dSF;
			this.OtherInfo = SectD.OtherInfo;
			this.Status = SectD.Status;
		}

		/// <summary>
		/// Keys by shape and sizes rounded to three decimals only, so sections that differ in ID,
		/// type or beyond the third decimal share a key.
		/// </summary>
		public string GetSectDataKey()
		{
			return string.Format("{0}:{1}", this.strShape, this.m_Sect1.SizeToString());
		}

		public bool GetOffset(out double dx, out double dy)
		{
			dx = (dy = 0.0);
			double num = 0.0;
			double num2 = 0.0;
			double num3 = 0.0;
			double num4 = 0.0;
			this.GetSectOffsetFromCentroid(ref num, ref num2, ref num3, ref num4);
			dx = (num + num3) / 2.0;
			dy = (num2 + num4) / 2.0;
			return true;
		}

		/// <summary>
		/// If both values are below 1e-6 the section stays centre-centre; otherwise both ends get
		/// the same values under the code "RT".
		/// </summary>
		public void SetOffset(double dz, double dy)
		{
			this.InitialOffset();
			if (System.Math.Abs(dz) < 1E-06 && System.Math.Abs(dy) < 1E-06)
			{
				return;
			}
			this.Offtype = "RT";
			this.dHOff_I = dz;
			this.dVOff_I = dy;
			this.dHOff_J = dz;
			this.dVOff_J = dy;
			this.iHorz = 1;
			this.iVert = 1;
		}

		/// <summary>
		/// Joins the first nSize values with commas in default formatting, so {300, 150.5} with
		/// nSize 2 gives "300,150.5". nSize 0 gives an empty string, and an nSize past the array
		/// length throws.
		/// </summary>
		public static string MakeSizeString(double[] dSize, int nSize)
		{
			string text = string.Empty;
			for (int i = 0; i < nSize; i++)
			{
				text += string.Format("{0}", dSize[i]);
				if (i < nSize - 1)
				{
					text += ",";
				}
			}
			return text;
		}

		/// <summary>
		/// Orders by full name, then by the ten m_Sect1 sizes in turn, then by ID, and returns 0
		/// only when all of them agree. A non-Section argument throws InvalidCastException at the
		/// cast.
		/// </summary>
		public override int CompareTo(object SectD)
		{
			Section section = (Section)SectD;
			if (this.strFullName.CompareTo(section.strFullName) > 0)
			{
				return 1;
			}
			if (this.strFullName.CompareTo(section.strFullName) < 0)
			{
				return -1;
			}
			for (int i = 0; i < 10; i++)
			{
				if (this.m_Sect1.dSize[i] > section.m_Sect1.dSize[i])
				{
					return 1;
				}
				if (this.m_Sect1.dSize[i] < section.m_Sect1.dSize[i])
				{
					return -1;
				}
			}
			if (this.ID > section.ID)
			{
				return 1;
			}
			if (this.ID < section.ID)
			{
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Gives one envelope for both ends: height dSize[0] and width dSize[1], adjusted per
		/// shape. For "2L", dSize[1] = 100 and dSize[4] = 10 give a width of 210. "CL" doubles both
		/// values, and "H" takes the larger of dSize[1] and dSize[4]. Other shapes keep the plain
		/// pair.
		/// </summary>
		private static bool GetSectDimen(string strShape, T_SECTBASE_D SectD, ref double hi, ref double bi, ref double hj, ref double bj)
		{
			double num = SectD.dSize[0];
			double num2 = SectD.dSize[1];
			if (strShape == "P" || strShape == "SR")
			{
				num2 = num;
			}
			if (strShape == "2L" || strShape == "2C")
			{
				num2 = num2 * 2.0 + SectD.dSize[4];
			}
			if (strShape == "H" && SectD.dSize[4] > num2)
			{
				num2 = SectD.dSize[4];
			}
			if (strShape == "CL")
			{
				num2 *= 2.0;
				num *= 2.0;
			}
			hi = (hj = num);
			bi = (bj = num2);
			return true;
		}

		/// <summary>
		/// Picks the envelope rule by type. Any type other than the five handled leaves all four
		/// outputs at 0, and GetSectCentroid then falls back to m_Sect1's sizes.
		/// </summary>
		private bool GetSectDimen(ref double hi, ref double bi, ref double hj, ref double bj)
		{
			hi = (bi = (hj = (bj = 0.0)));
			double num = this.m_Sect1.dSize[0];
			double num2 = this.m_Sect1.dSize[1];
			if (this.type == SectionType.STEEL || this.type == SectionType.VALUE)
			{
				Section.GetSectDimen(this.strShape, this.m_Sect1, ref hi, ref bi, ref hj, ref bj);
			}
			else if (this.type == SectionType.SRC)
			{
				// Height comes from m_Sect1 by shape and is then raised to m_Sect2.dSize[0] if
				// that is larger; e.g. "RHT" with dSize[0] = 400, dSize[5] = 20 and dSize[6] = 30
				// gives 425 before that comparison.
				string text = this.strShape;
				if (text == "RH2T")
				{
					num = ((this.m_Sect1.dSize[0] > this.m_Sect1.dSize[5]) ? this.m_Sect1.dSize[0] : this.m_Sect1.dSize[5]);
				}
				else if (text == "RHT")
				{
					num = this.m_Sect1.dSize[0] + 0.5 * (this.m_Sect1.dSize[5] + this.m_Sect1.dSize[6]);
				}
				else
				{
					num = this.m_Sect1.dSize[0];
				}
				if (text == "RPO" || text == "RPC" || text == "CPO" || text == "CPC" || text == "EPC")
				{
					num2 = this.m_Sect1.dSize[0];
				}
				else if (text == "RHB" || text == "CHB")
				{
					num2 = ((this.m_Sect1.dSize[4] > this.m_Sect1.dSize[1]) ? this.m_Sect1.dSize[4] : this.m_Sect1.dSize[1]);
				}
				else if (text == "RH2T")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect1.dSize[6] + 2.0 * this.m_Sect1.dSize[4]) ? this.m_Sect1.dSize[1] : (this.m_Sect1.dSize[6] + 2.0 * this.m_Sect1.dSize[4]));
				}
				else if (text == "RHT")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect1.dSize[4]) ? this.m_Sect1.dSize[1] : this.m_Sect1.dSize[4]);
				}
				else
				{
					num2 = this.m_Sect1.dSize[1];
				}
				// For EBC and EPC the m_Sect2 envelope is skipped for both height and width, so
				// the result rests on m_Sect1 alone.
				if (this.strShape != "EBC" && this.strShape != "EPC")
				{
					num = ((num > this.m_Sect2.dSize[0]) ? num : this.m_Sect2.dSize[0]);
				}
				double num3 = 0.0;
				if (text == "CBO" || text == "CBC" || text == "CPO" || text == "CPC" || text == "CHB")
				{
					num3 = this.m_Sect2.dSize[0];
				}
				else
				{
					num3 = this.m_Sect2.dSize[1];
				}
				if (this.strShape != "EBC" && this.strShape != "EPC")
				{
					num2 = ((num2 > num3) ? num2 : num3);
				}
				hi = (hj = num);
				bi = (bj = num2);
			}
			else if (this.type == SectionType.COMBINED)
			{
				// Shapes not listed keep m_Sect1's dSize[0] and dSize[1] from the start of the
				// method. For "2H", m_Sect1.dSize[0] = 300, m_Sect2.dSize[1] = 200 and
				// m_Sect2.dSize[2] = 10 give a height of 300 + 105 = 405.
				string text4 = this.strShape;
				if (text4 == "2H" || text4 == "HT")
				{
					num = this.m_Sect1.dSize[0] + 0.5 * (this.m_Sect2.dSize[1] + this.m_Sect2.dSize[2]);
				}
				else if (text4 == "HC1")
				{
					num = this.m_Sect1.dSize[0] + this.m_Sect2.dSize[2];
				}
				else if (text4 == "HC2")
				{
					num = this.m_Sect1.dSize[0] + this.m_Sect2.dSize[1];
				}
				else if (text4 == "2T1" || text4 == "2T2" || text4 == "WOH")
				{
					num = this.m_Sect1.dSize[0] + this.m_Sect1.dSize[4] + this.m_Sect2.dSize[0];
				}
				else if (text4 == "H2T")
				{
					num = ((this.m_Sect1.dSize[0] > this.m_Sect2.dSize[1]) ? this.m_Sect1.dSize[0] : this.m_Sect2.dSize[1]);
				}
				else if (text4 == "2CW1")
				{
					num = this.m_Sect1.dSize[1] * 2.0 + this.m_Sect2.dSize[0];
				}
				else if (text4 == "2CW2")
				{
					num = this.m_Sect1.dSize[2] * 2.0 + this.m_Sect2.dSize[0];
				}
				else if (text4 == "1CW1")
				{
					num = this.m_Sect1.dSize[2] + this.m_Sect2.dSize[0];
				}
				else if (text4 == "1CW2")
				{
					num = this.m_Sect1.dSize[1] + this.m_Sect2.dSize[0];
				}
				else if (text4 == "4L")
				{
					num = this.m_Sect1.dSize[0] * 2.0 + this.m_Sect2.dSize[0];
				}
				else if (text4 == "HP")
				{
					num = this.m_Sect1.dSize[0];
				}
				if (text4 == "2H" || text4 == "HC1" || text4 == "HC2" || text4 == "HT")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect2.dSize[0]) ? this.m_Sect1.dSize[1] : this.m_Sect2.dSize[0]);
				}
				else if (text4 == "2T1" || text4 == "2T2" || text4 == "WOH")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect2.dSize[1]) ? this.m_Sect1.dSize[1] : this.m_Sect2.dSize[1]);
				}
				else if (text4 == "H2T")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect2.dSize[2] + 2.0 * this.m_Sect2.dSize[0]) ? this.m_Sect1.dSize[1] : (this.m_Sect2.dSize[2] + 2.0 * this.m_Sect2.dSize[0]));
				}
				else if (text4 == "2CW1" || text4 == "2CW2" || text4 == "1CW1" || text4 == "1CW2")
				{
					num2 = ((this.m_Sect1.dSize[0] > this.m_Sect2.dSize[1]) ? this.m_Sect1.dSize[0] : this.m_Sect2.dSize[1]);
				}
				else if (text4 == "4L")
				{
					num2 = this.m_Sect1.dSize[1] * 2.0 + this.m_Sect2.dSize[0];
				}
				else if (text4 == "HP")
				{
					num2 = ((this.m_Sect1.dSize[1] > this.m_Sect2.dSize[0] + this.m_Sect2.dSize[1]) ? this.m_Sect1.dSize[1] : (this.m_Sect2.dSize[0] + this.m_Sect2.dSize[1]));
				}
				hi = (hj = num);
				bi = (bj = num2);
			}
			else if (this.type == SectionType.TAPERED)
			{
				// The I end is sized from m_Sect1 and the J end from m_Sect2.
				Section.GetSectDimen(this.strShape, this.m_Sect1, ref hi, ref bi, ref hi, ref bi);
				Section.GetSectDimen(this.strShape, this.m_Sect2, ref hj, ref bj, ref hj, ref bj);
			}
			return true;
		}

		/// <summary>
		/// The centre is half the envelope from GetSectDimen; any component that is 0 or below 1e-6
		/// falls back to half of m_Sect1's dSize[0] or dSize[1].
		/// </summary>
		private void GetSectCentroid(ref double dChi, ref double dCbi, ref double dChj, ref double dCbj)
		{
			dChi = this.m_Sect1.dSize[0] / 2.0;
			dCbi = this.m_Sect1.dSize[1] / 2.0;
			dChj = this.m_Sect1.dSize[0] / 2.0;
			dCbj = this.m_Sect1.dSize[1] / 2.0;
			double num = 0.0;
			double num2 = 0.0;
			double num3 = 0.0;
			double num4 = 0.0;
			this.GetSectDimen(ref num, ref num2, ref num3, ref num4);
			if (num > 1E-06)
			{
				dChi = num / 2.0;
			}
			if (num2 > 1E-06)
			{
				dCbi = num2 / 2.0;
			}
			if (num3 > 1E-06)
			{
				dChj = num3 / 2.0;
			}
			if (num4 > 1E-06)
			{
				dCbj = num4 / 2.0;
			}
		}

		/// <summary>
		/// 1 for codes ending in T, 3 for codes ending in B, and 2 for everything else, including
		/// unknown text.
		/// </summary>
		private int GetVertAdjustType()
		{
			int result = 2;
			if (this.Offtype == "LT" || this.Offtype == "CT" || this.Offtype == "RT")
			{
				result = 1;
			}
			if (this.Offtype == "LB" || this.Offtype == "CB" || this.Offtype == "RB")
			{
				result = 3;
			}
			return result;
		}

		/// <summary>
		/// 1 for codes starting with L, 3 for codes starting with R, and 2 otherwise.
		/// </summary>
		private int GetHorzAdjustType()
		{
			int result = 2;
			if (this.Offtype == "LT" || this.Offtype == "LC" || this.Offtype == "LB")
			{
				result = 1;
			}
			if (this.Offtype == "RT" || this.Offtype == "RC" || this.Offtype == "RB")
			{
				result = 3;
			}
			return result;
		}

		private void GetSectOffsetFromCentroid(ref double hi, ref double bi, ref double hj, ref double bj)
		{
			hi = (bi = (hj = (bj = 0.0)));
			int vertAdjustType = this.GetVertAdjustType();
			int horzAdjustType = this.GetHorzAdjustType();
			int num = this.iCent;
			// Centred on both axes with iCent 0 means no shift at all, so the size work is skipped
			// and all four outputs stay 0.
			if (vertAdjustType == 2 && horzAdjustType == 2 && num == 0)
			{
				return;
			}
			int num2 = this.iVert;
			int num3 = this.iHorz;
			int num4 = this.iRef;
			double d = 0.0;
			double num5 = 0.0;
			double d2 = 0.0;
			double num6 = 0.0;
			if (!this.GetSectDimen(ref d, ref num5, ref d2, ref num6))
			{
				return;
			}
			double d3 = 0.0;
			double d4 = 0.0;
			double num7 = 0.0;
			double num8 = 0.0;
			this.GetSectCentroid(ref d3, ref d4, ref num7, ref num8);
			for (int i = 0; i < 2; i++)
			{
				double num9;
				double num10;
				double num11;
				double num12;
				if (i == 0)
				{
					num9 = d * 0.5;
					num10 = num5 * 0.5;
					num11 = d3 - num9;
					num12 = d4 - num10;
				}
				else
				{
					num9 = d2 * 0.5;
					num10 = num6 * 0.5;
					num11 = num7 - num9;
					num12 = num8 - num10;
				}
				// The vertical branches read the dHOff value and the horizontal branches the dVOff
				// value; SetOffset stores its arguments to match, so they come back unchanged.
				double num13 = this.dHOff_I;
				double num14 = this.dVOff_I;
				if (i == 1)
				{
					num13 = this.dHOff_J;
					num14 = this.dVOff_J;
				}
				double num15 = 0.0;
				double num16 = 0.0;
				// For h = 400, top with iVert 0 gives +200 and bottom gives −200. With iVert 1 and
				// iRef 0 the stored offset is used as is, negated for bottom. With iRef ≠ 0 it is
				// measured inward from the edge, so top with offset 50 gives 150 and bottom gives
				// −150. Flag values not matched leave 0.
				if (vertAdjustType == 1 && num2 == 0)
				{
					num16 = num9 - num11;
				}
				else if (vertAdjustType == 1 && num2 == 1)
				{
					if (num4 == 0)
					{
						num16 = num13;
					}
					else
					{
						num16 = num9 - num11 - num13;
					}
				}
				else if (vertAdjustType == 2 && num == 0)
				{
					num16 = 0.0;
				}
				else if (vertAdjustType == 2 && num == 1)
				{
					num16 = -num11;
				}
				else if (vertAdjustType == 3 && num2 == 0)
				{
					num16 = -num9 - num11;
				}
				else if (vertAdjustType == 3 && num2 == 1)
				{
					if (num4 == 0)
					{
						num16 = -num13;
					}
					else
					{
						num16 = -num11 - (num9 - num13);
					}
				}
				// Horizontal cases follow the same pattern, with left negative and right positive;
				// for a width of 150 and iHorz 0, L gives −75 and R gives +75.
				if (horzAdjustType == 1 && num3 == 0)
				{
					num15 = -num10 - num12;
				}
				else if (horzAdjustType == 1 && num3 == 1)
				{
					if (num4 == 0)
					{
						num15 = -num14;
					}
					else
					{
						num15 = -num12 - (num10 - num14);
					}
				}
				else if (horzAdjustType == 2 && num == 0)
				{
					num15 = 0.0;
				}
				else if (horzAdjustType == 2 && num == 1)
				{
					num15 = -num12;
				}
				else if (horzAdjustType == 3 && num3 == 0)
				{
					num15 = num10 - num12;
				}
				else if (horzAdjustType == 3 && num3 == 1)
				{
					if (num4 == 0)
					{
						num15 = num14;
					}
					else
					{
						num15 = num10 - num12 - num14;
					}
				}
				if (i == 0)
				{
					hi = num16;
					bi = num15;
				}
				else
				{
					hj = num16;
					bj = num15;
				}
			}
		}
	}
}
