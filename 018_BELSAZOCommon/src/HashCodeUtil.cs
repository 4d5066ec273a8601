/*
 * Hash combiners for chained use that start from SEED. Each one multiplies the seed by a fixed odd
 * constant and adds a term for the value. Doubles are rounded to three decimals first, so 1.0001
 * and 1.0002 hash alike. Longs fold their high half into the low half.
 */
using System;

namespace BELSAZO.Common
{
	/// <summary>
	/// Summary description for HashCodeUtil.
	/// </summary>
	public class HashCodeUtil
	{
		public static int SEED
		{
			get
			{return _seed;}
		}

		static int fODD_PRIME_NUMBER  = 524187;

		private static int FirstTerm(int aSeed)
		{
			return fODD_PRIME_NUMBER * aSeed;
		}

		static int _seed = 23;

		public static int Hash(int aSeed, bool val)
		{
			return FirstTerm(aSeed) + (val ? 1 : 0);
		}

		public static int Hash(int aSeed, int aInt)
		{
			// Example: Hash(SEED, 5) is 524187 * 23 + 5 = 12056306. Larger results wrap on
			// overflow in the default unchecked context.
			return FirstTerm(aSeed) + aInt;
		}
		public static int Hash(int aSeed, long aLong)
		{
			long unsigned = (aLong > 0) ? aLong >> 32 : (aLong >> 32) + 1;
			return FirstTerm(aSeed) + (int)(aLong ^ unsigned);
		}
		public static int Hash(int aSeed, double aDouble)
		{
			double tmpDouble;
			int precision = 3;
			tmpDouble = Math.Round(aDouble, precision);
			return Hash(aSeed, BitConverter.DoubleToInt64Bits(tmpDouble));
		}
	}
}
