/*
 * Provides small static helpers for 3D vectors given as separate components or as Point3D. They
 * cover a fixed zero tolerance, the vector length, normalising in place and the unsigned angle
 * between two vectors. VAngle3D uses VLength and IsZero to reject zero-length inputs before
 * dividing.
 */
using System;

namespace BELSAZO.Common.Geometry3D
{
	public class GMU
	{
		public static bool IsZero(double Val)
		{
			// The band is inclusive: exactly ±1e-9 still counts as zero.
			if (Val <= 1e-9 && Val >= -1e-9)
			{
				return true;
			}
			else
			{
				return false;
			}
		}
		public static double VLength(double x, double y, double z)
		{
			// function is a vectorLength;
			double leng;

			leng = (x) * (x) + (y) * (y) + (z) * (z);
			leng = Math.Sqrt(leng);
			return leng;
		}
		public static bool MakeUnitV(ref double x, ref double y, ref double z)
		{
			double lleng;
		  
			lleng = GMU.VLength(x,y,z);
			// Only an exact zero length is rejected; in that case the components are left
			// unchanged and false is returned.
			if (lleng != 0.0)
			{
				x = x / lleng;
				y = y / lleng;
				z = z / lleng;
				return true;
			}
			else
			{
				return false;
			}
		}
		public static bool VAngle3D(Point3D SVector, Point3D AVector, ref double Angle)
		{
			double TMPDotS = SVector.x * AVector.x;
			double TMPDotF = SVector.y * AVector.y;
			double TMPDotT = SVector.z * AVector.z;
			double DotValue = TMPDotS + TMPDotF + TMPDotT;
			double LengthOfS, LengthOfF;

			LengthOfS = VLength(SVector.x, SVector.y, SVector.z);
			LengthOfF = VLength(AVector.x, AVector.y, AVector.z);

			// These To checks are to prevent the fatal error caused 
			// by the zero vector...
			if (IsZero(LengthOfS) == true)
			{
				// A length within 1e-9 of zero returns false and leaves Angle untouched, so
				// callers must check the result.
				return false;
			}

			if (IsZero(LengthOfF) == true)
			{
				return false;
			}

			// Start the calculation...
			double Denominator = LengthOfS * LengthOfF;
			// Cosine of the angle from the dot product over the product of both lengths; the angle
			// carries no sign, so callers that need a direction must add it themselves.
			double CosThetaVal = DotValue / Denominator;

			Angle = UserDefineMath.Acos(CosThetaVal);

			return true;
		}

	}
}
