using System;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// Tolerance comparisons of doubles. The default tolerance is Tolerances.Epsilon (1e-6); the
	/// "low" tolerance is the looser Tolerances.FractionEpsilon (1e-4).
	/// </summary>
	public static class Constants
	{
		public static bool Equals(double a, double b)
		{
			return EqualWithinTolerance(a, b, Tolerances.Epsilon);
		}

		/// <summary>
		/// Equal to the given number of decimal digits: |a-b| below 10^-digits.
		/// </summary>
		public static bool Equals(double a, double b, int digits)
		{
			return EqualWithinTolerance(a, b, Math.Pow(10.0, -digits));
		}

		public static bool EqualsZero(double a)
		{
			return Equals(a, 0.0);
		}

		/// <summary>
		/// a ≤ b, where a above b by less than the tolerance still counts.
		/// </summary>
		public static bool EqualLessthan(double a, double b)
		{
			return a < b + Tolerances.Epsilon;
		}

		public static bool EqualWithinTolerance(double a, double b, double tol)
		{
			return MathTool.DoubleEquel(a, b, tol);
		}

		public static bool EqualWithinLowTolerance(double a, double b)
		{
			return EqualWithinTolerance(a, b, Tolerances.FractionEpsilon);
		}
	}
}
