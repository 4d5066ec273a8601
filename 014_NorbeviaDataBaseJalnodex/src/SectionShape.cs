/*
 * Collects section shape codes as public string constants on one class, in groups named REG, SRC,
 * COMA and COMB, so callers refer to a shape by a named constant instead of spelling its code
 * inline. Because they are const, assemblies that use them embed the string values at build time.
 */
namespace Norbevia.DataBase.Jalnodex
{
	/// <summary>
	/// 단면형상에 대한 클래스
	/// </summary>
	public class SectionShape
	{
		/// <summary>
		/// REG group, 20 codes.
		/// </summary>
		public const string D_SECT_SHAPE_REG_H		= "H";
		public const string D_SECT_SHAPE_REG_B		= "B";
		public const string D_SECT_SHAPE_REG_P		= "P";
		public const string D_SECT_SHAPE_REG_C		= "C";
		public const string D_SECT_SHAPE_REG_T		= "T";
		public const string D_SECT_SHAPE_REG_L		= "L";
		public const string D_SECT_SHAPE_REG_CR		= "CR";
		public const string D_SECT_SHAPE_REG_CC		= "CC";
		public const string D_SECT_SHAPE_REG_2L		= "2L";
		public const string D_SECT_SHAPE_REG_2C		= "2C";
		public const string D_SECT_SHAPE_REG_SB		= "SB";
		public const string D_SECT_SHAPE_REG_SR		= "SR";
		public const string D_SECT_SHAPE_REG_CP_T	= "CP_T";
		public const string D_SECT_SHAPE_REG_URIB   = "URIB";
		public const string D_SECT_SHAPE_REG_OCT    = "OCT";
		public const string D_SECT_SHAPE_REG_SOCT   = "SOCT";
		public const string D_SECT_SHAPE_REG_TRK    = "TRK";
		public const string D_SECT_SHAPE_REG_STRK   = "STRK";
		public const string D_SECT_SHAPE_REG_HTRK   = "HTRK";
		public const string D_SECT_SHAPE_REG_CL     = "CL";

		/// <summary>
		/// SRC group, 25 codes. Six of them ("SB", "H", "T", "B", "P", "SR") hold the same strings
		/// as REG constants, so a stored value alone does not tell which group it came from.
		/// </summary>
		public const string D_SECT_SHAPE_SRC_RIB	= "RHB";
		public const string D_SECT_SHAPE_SRC_CIB	= "CHB";
		public const string D_SECT_SHAPE_SRC_RBO	= "RBO";
		public const string D_SECT_SHAPE_SRC_CBO	= "CBO";
		public const string D_SECT_SHAPE_SRC_RHT	= "RHT";
		public const string D_SECT_SHAPE_SRC_RPO	= "RPO";
		public const string D_SECT_SHAPE_SRC_CPO	= "CPO";
		public const string D_SECT_SHAPE_SRC_RBC	= "RBC";
		public const string D_SECT_SHAPE_SRC_CBC	= "CBC";
		public const string D_SECT_SHAPE_SRC_RPC	= "RPC";
		public const string D_SECT_SHAPE_SRC_CPC	= "CPC";
		public const string D_SECT_SHAPE_SRC_SRCB	= "SRCB";
		public const string D_SECT_SHAPE_SRC_SRCP	= "SRCP";
		public const string D_SECT_SHAPE_SRC_SRCBS	= "SRCBS";
		public const string D_SECT_SHAPE_SRC_SRCPS	= "SRCPS";
		public const string D_SECT_SHAPE_SRC_SB		= "SB";
		public const string D_SECT_SHAPE_SRC_H		= "H";
		public const string D_SECT_SHAPE_SRC_T		= "T";
		public const string D_SECT_SHAPE_SRC_B		= "B";
		public const string D_SECT_SHAPE_SRC_P		= "P";
		public const string D_SECT_SHAPE_SRC_SR		= "SR";		
		public const string D_SECT_SHAPE_SRC_RCB	= "RCB";		
		public const string D_SECT_SHAPE_SRC_EBC	= "EBC";		
		public const string D_SECT_SHAPE_SRC_EPC	= "EPC";		
		public const string D_SECT_SHAPE_SRC_RH2T	= "RH2T";

		/// <summary>
		/// COMA group, 8 codes.
		/// </summary>
		public const string D_SECT_SHAPE_COMA_2H	= "2H";
		public const string D_SECT_SHAPE_COMA_HC1	= "HC1";
		public const string D_SECT_SHAPE_COMA_HC2	= "HC2";
		public const string D_SECT_SHAPE_COMA_HT	= "HT";
		public const string D_SECT_SHAPE_COMA_2T1	= "2T1";
		public const string D_SECT_SHAPE_COMA_2T2	= "2T2";
		public const string D_SECT_SHAPE_COMA_H2T	= "H2T";
		public const string D_SECT_SHAPE_COMA_WOH	= "WOH";		
		
		/// <summary>
		/// COMB group, six codes in all when D_SECT_SHAPE_COMB_HP below is counted.
		/// </summary>
		public const string D_SECT_SHAPE_COMB_2CW1	= "2CW1";
		public const string D_SECT_SHAPE_COMB_2CW2	= "2CW2";
		public const string D_SECT_SHAPE_COMB_1CW1	= "1CW1";
		public const string D_SECT_SHAPE_COMB_1CW2	= "1CW2";
		public const string D_SECT_SHAPE_COMB_4L	= "4L";

		public const string D_SECT_SHAPE_COMB_HP	= "HP";
	}
}
