/*
 * Holds named numeric tolerances as public constants, grouped into strict and looser variants of
 * alignment, parallel, perpendicular, planar and closed-curve limits. The squared entries are the
 * squares of their base values, for example ParallelToleranceSquared = 0.01 squared, so they can
 * be compared against squared lengths.
 */
using System;

namespace BELSAZO.Common
{
	/// <summary> Tolerance </summary>
	public class Tolerances
	{
		public const double AlignedTolerance = 0.01;
		public const double AngleDegreesTolerance = 0.1;
		/// <summary>
		/// Equals AngleDegreesTolerance, 0.1 degrees, converted to radians: 0.1 * PI / 180.
		/// </summary>
		public const double AngleRadiansTolerance = 0.0017453292519943296;
		/// <summary>
		/// This is static readonly rather than const because Math.Cos is evaluated when the type
		/// initializes. 1 - cos(0.001745) is about 1.52e-6.
		/// </summary>
		public static readonly double AngleToleranceCos = 1.0 - Math.Cos(Tolerances.AngleRadiansTolerance);
		public const double ClosedCurveTolerance = 0.001;
		public const double Epsilon = 1E-06;
		public const double FractionEpsilon = 0.0001;
		public const double LooseAlignedTolerance = 0.02;
		public const double LooseClosedCurveTolerance = 0.002;
		public const double LooseParallelTolerance = 0.02;
		public const double LoosePerpendicularTolerance = 0.02;
		public const double LoosePlanarTolerance = 0.02;
		public const double MinimumRevitLineLength = 0.03125;
		public const double ParallelTolerance = 0.01;
		public const double ParallelToleranceSquared = 0.0001;
		public const double PerpendicularTolerance = 0.01;
		public const double PlanarTolerance = 0.01;
		public const double PointDistanceTolerance = 0.001;
		public const double PointDistanceToleranceSquared = 1E-06;
		public const double ProportionalTolerance = 0.001;
		public const double SlantedColumnComponentPrecision = 0.001;
		public const double SurfaceMemberProfilePropertyTolerance = 0.0001;
		public const double UnitVectorTolerance = 0.01;
	}
}
