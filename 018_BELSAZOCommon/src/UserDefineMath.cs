/*
 * Arccosine and arcsine that clamp input outside [-1, 1] to the nearest end instead of returning
 * NaN, plus angle helpers that clamp a value to [-1, 1] before Math.Acos. All results are in
 * radians.
 */
using System;

namespace BELSAZO.Common
{

	/// <summary>
	/// Summary description for UserDefineMath.
	/// </summary>
	public class UserDefineMath
	{
		public static double Acos(double cosV)
		{		
            double answer=0;

            if(Double.IsNaN(Math.Acos(cosV)))
            {
                // Example: 1.0000001 gives Math.Acos(1) = 0 and -1.2 gives π. A NaN input fails
                // cosV > 0, so it also gives π.
                answer = cosV > 0 ? Math.Acos(1) : Math.Acos(-1);
            }
            else
            {

                answer = Math.Acos(cosV);
             
            }
			
			return answer;
		}
		
		public static double Asin( double sinV)
		{
            double answer=0;

            if(Double.IsNaN(Math.Asin(sinV)))
            {
                // Values above 1 give π/2, values below -1 give -π/2, and NaN gives -π/2.
                answer = sinV > 0 ? Math.Asin(1) : Math.Asin(-1);
            }
            else
            {                
                 answer=Math.Asin(sinV);                
            }
		
			return answer;
		}

        public static double GetAngle(Geometry3D.Vector a, Geometry3D.Vector b)
        {
            // The result is Math.Acos of a * b after clamping, 0 to π. Clamping only absorbs
            // overshoot; it does not rescale the value.
            double c = (a * b);
            if(c > 1) 
                c = 1;
            if(c < -1) 
                c = -1;

            return Math.Acos(c);
        }
        public static double GetAngle(double value)
        {
            if (value > 1)
                value = 1;
            if (value < -1)
                value = -1;

            return Math.Acos(value);
        }
	}
}
