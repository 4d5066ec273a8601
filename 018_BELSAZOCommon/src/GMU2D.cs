/*
 * Static 2D helpers: zero tests that delegate to the tolerance checks in Constants, vector length
 * and normalization, the angle between two vectors, and a common multiple found by listing
 * multiples. mm_M and M_mm are public, writable scale factors of 0.001 and 1000.
 */
using System;
using System.Collections.Generic;
using BELSAZO.Common.Geometry2D;
using BELSAZO.Common.Types;


namespace BELSAZO.Common
{
	/// <summary>
	/// Summary description for GMU2D.
	/// 이곳에는 2차원 도형을 다루기 위한 모든 유틸리티성 코드들이 들어갑니다.
	/// </summary>
	public class GMU2D
	{
		public static double mm_M = 0.001;
		public static double M_mm = 1000;

		//Value들이 Zero Value인지를 판단합니다.
		public static bool IsZero( double Val )
		{
			return Types.Constants.EqualWithinLowTolerance( Val, 0.0 );
		}
		
		public static bool IsZero( double Val, double tol)
		{
			return Types.Constants.EqualWithinTolerance( Val, 0.0, tol );
		}

		//두 점의 길이를 구할때 사용합니다.
		public static double VLength( double x , double y )
		{
			double val = x * x + y * y;
			
			val = System.Math.Sqrt( val );
			
			return val;	
		}
		//Vector를 정규화할때 사용합니다.
		public static bool MakeUnitV( ref double x , ref double y )
		{
			// Only an exactly zero length returns false and leaves x and y unchanged. Very short
			// non-zero vectors are still divided. Example: (3, 4) becomes (0.6, 0.8).
			double tempLen = VLength( x , y );
			if( tempLen != 0 )
			{	
				x = x / tempLen;
				y = y / tempLen;
				return true;
			}
			return false;
		}

        //벡터사이의 각을 구할때 사용합니다.	

		
		public static bool VAngle2D( Point2D SVector , Point2D AVector , ref double Angle )
		{
			// The sum of the component products, divided by the product of the lengths, is passed
			// to Acos as the cosine. Near-zero vectors return false and leave Angle untouched.
			// UserDefineMath.Acos turns rounding overshoot past ±1 into 0 or π instead of NaN. The
			// angle is in radians, 0 to π, with no sign.
			double x = SVector.x * AVector.x;
			double y = SVector.y * AVector.y;
			
			double val = x + y;

			double SLen = VLength( SVector.x , SVector.y );

			double ALen = VLength( AVector.x , AVector.y );
			
			if( IsZero( SLen ) )
				return false;

			if( IsZero( ALen ) )
				return false;

			double LLen = SLen * ALen;
			
			double tmpVal = val / LLen;

			Angle = UserDefineMath.Acos(tmpVal);
			return true;
		}

		/// <summary>
		/// The running result is combined with each next value. All multiples of the running result
		/// up to the product are listed, and then the first multiple of the current value found in
		/// that list is taken. Example: [4, 6] gives product 24, multiples 4, 8, …, 24, and 12 as
		/// the first multiple of 6 in the list. One element returns itself, and an empty list
		/// throws at index 0.
		/// </summary>
		public static int GetCommonMultiple(List<int> valueList)
		{
			int minValue = valueList[0];
			int retValue = minValue;
			if(valueList.Count < 2)
				return retValue;
			for(int i=1; i < valueList.Count; i++)
			{
				minValue = retValue;
				int curValue = valueList[i];
				int mulValue = minValue*curValue; 
				retValue = mulValue;
				
				List<int> curList = new List<int>();
				
				int maxMultiple = mulValue/minValue;
				for(int m=1; m <= maxMultiple; m++)
				{
					int temp = minValue * m;
					curList.Add(temp);
				}
				maxMultiple = mulValue/curValue;
				for(int m=1; m <= maxMultiple; m++)
				{
					int temp = curValue * m;
					if(curList.Contains(temp))
					{
						retValue = temp;
						break;
					}
				}
			}
			return retValue;
		}
	}
}
