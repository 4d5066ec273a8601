using System;
namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// 단면 특성치 전용 클래스
	/// </summary>
	public class StdSection
	{
		private string			strSectionType;          // 단면의 종류	
		private string			strSectionName;          // 단면의 명칭
		private double[]		dSectSize;        // 단면치수

		/// <summary>
		/// Default Constructor
		/// </summary>
		public StdSection()
		{
			Initial();
			
		}
		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="data"> StdSection형 class</param>
		public StdSection( StdSection data )
		{
			// Initial() allocates the 15-entry size array before the loop writes into it.
			Initial();

			StrName  = data.StrName;
			StrType  = data.StrType;
			// Copies a fixed 15 values, so the source's ArSize must hold at least 15.
			for( int i=0; i<15; i++) ArSize[i] = data.ArSize[i];
		}

		/// <summary>
		/// 단면특성이 같은 지를 판단
		/// </summary>
		/// <param name="data"> StdSection형 class</param>
		/// <returns>bool</returns>
		public bool IsEqualSect( StdSection data )
		{
			// Equality uses the type and sizes only; a different StrName still compares equal.
			if ( StrType != data.StrType ) return false;
			// Sizes within 1e-10 of each other count as equal, so tiny rounding differences do not
			// split sections.
			for( int i=0; i<15; i++ ) if ( Math.Abs( data.ArSize[i]-ArSize[i] ) > 1.0e-10 ) return false;
            return true;
		}

		/// <summary>
		/// StdSection 클래스 초기화
		/// </summary>
		public void Initial()
		{
			ArSize = new double[15];

			for( int i = 0; i < 15; i++ )
			{
				ArSize[i] = 0.0;
			}

			StrType = string.Empty;
			StrName = string.Empty;
			
		}

		// Define Properties
		/// <summary>
		/// 단면의 종류	
		/// </summary>
		public string			StrType 
		{	get { return strSectionType; }
			set { strSectionType = value; }
		}
		/// <summary>
		/// 단면의 명칭
		/// </summary>
		public string			StrName 
		{	get { return  strSectionName; }
			set { strSectionName = value; }
		}
		/// <summary>
		/// 단면치수
		/// </summary>
		public double[]			ArSize 
		{	get { return dSectSize; }
			set { dSectSize = value; }
		}

		/// <summary>
		/// 단면치수를 문자열로 부터 입력
		/// </summary>
		/// <param name="arData">문자열 배열</param>
		public void FromString(string[] arData)
		{
			// At most 15 values are read; extra strings are ignored, and slots past the input keep
			// their old values.
			int i, n = Math.Min( 15, arData.Length );
			double tmp=0;

			for( i=0; i<n; i++ )
			{
				ArSize[i] = 0.0;
				// A string that fails to parse leaves 0.0 in its slot rather than throwing.
				if (Double.TryParse(arData[i], out tmp)) ArSize[i] = tmp;
			}
		}

		/// <summary>
		/// 길이 단위를 변경
		/// </summary>
		/// <param name="dLenRatio">길이 단위비</param>
		public void UnitConvert(double dLenRatio )
		{
			// A ratio within 1e-6 of 1 returns early and leaves the values unchanged.
			if( Math.Abs(dLenRatio-1.0) < 1.0e-6 ) return;

			// Comparison is exact and case-sensitive against upper-case names, so StrType must
			// already be upper case to match.
			if( StrType.CompareTo("Wide Flange".ToUpper())==0 )
			{
				// Each value is scaled by the ratio raised to its length dimension: 1 for lengths,
				// 2 for areas, 4 for inertias. With ratio 10, an area of 2 becomes 200 and an
				// inertia of 3 becomes 30000.
				ArSize[0] *= dLenRatio*dLenRatio; // Area
				ArSize[1] *= dLenRatio; // H
				ArSize[2] *= dLenRatio; // B
				ArSize[3] *= dLenRatio; // Hn
				ArSize[4] *= dLenRatio; // Bn

				ArSize[5] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[6] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[7] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy

				ArSize[8] *= dLenRatio*dLenRatio; // Csy or Qyb
				ArSize[9] *= dLenRatio*dLenRatio; // Csz or Qzb
			}
			else if( StrType.CompareTo("Channel".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio*dLenRatio; // Area
				ArSize[1] *= dLenRatio; // h
				ArSize[2] *= dLenRatio; // b
				ArSize[3] *= dLenRatio; // tw
				ArSize[4] *= dLenRatio; // tf

				ArSize[5] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[6] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[7] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy

				ArSize[8] *= dLenRatio; // Cs
				ArSize[9] *= dLenRatio*dLenRatio; // Qyb
				ArSize[10]*= dLenRatio*dLenRatio; // Qzb
			}
			else if( StrType.CompareTo("Angle".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio;
				ArSize[1] *= dLenRatio; // h
				ArSize[2] *= dLenRatio; // b
				ArSize[3] *= dLenRatio; // tw

				ArSize[4] *= dLenRatio*dLenRatio; // Cxx
				ArSize[5] *= dLenRatio*dLenRatio; // Cyy
			}
			else if( StrType.CompareTo("Double Angle".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio;
				ArSize[1] *= dLenRatio; // h
				ArSize[2] *= dLenRatio; // b
				ArSize[3] *= dLenRatio; // tw

				ArSize[4] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[5] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[6] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy
				ArSize[7] *= dLenRatio; // Cs

				ArSize[9] *= dLenRatio*dLenRatio; // Qyb
				ArSize[10]*= dLenRatio*dLenRatio; // Qzb
			}
			else if( StrType.CompareTo("Tee".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio*dLenRatio; // Area
				ArSize[1] *= dLenRatio; // h
				ArSize[2] *= dLenRatio; // b
				ArSize[3] *= dLenRatio; // tw
				ArSize[4] *= dLenRatio; // tf

				ArSize[5] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[6] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[7] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy

				ArSize[8] *= dLenRatio; // Cs
				ArSize[9] *= dLenRatio*dLenRatio; // Qyb
				ArSize[10]*= dLenRatio*dLenRatio; // Qzb
			}
			else if( StrType.CompareTo("Pipe".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio; // Outer Radi
				ArSize[1] *= dLenRatio; // inner radius
				ArSize[2] *= dLenRatio*dLenRatio; // Area
				ArSize[3] *= dLenRatio*dLenRatio; // shear area
			}
			else if( StrType.CompareTo("Tube".ToUpper())==0 )
			{
				ArSize[0] *= dLenRatio*dLenRatio; // Area
				ArSize[1] *= dLenRatio; // bo
				ArSize[2] *= dLenRatio; // ho
				ArSize[3] *= dLenRatio; // tw
				ArSize[4] *= dLenRatio; // tf

				ArSize[5] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[6] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[7] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy

				ArSize[8] *= dLenRatio*dLenRatio; // Qyb
				ArSize[9] *= dLenRatio*dLenRatio; // Qzb
			}
			else if( StrType.CompareTo("CIRCLE")==0 || StrType.CompareTo("RECTANGLE")==0 || StrType.CompareTo("PRISTEE")==0 )
			{
				// Fixed slots 0 to 5 are area, inertias and shear areas; every slot from 6 to the
				// end is treated as a length.
				ArSize[0] *= dLenRatio*dLenRatio; // Area

				ArSize[1] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixx
				ArSize[2] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Iyy
				ArSize[3] *= dLenRatio*dLenRatio*dLenRatio*dLenRatio; // Ixy

				ArSize[4] *= dLenRatio*dLenRatio; // Qyb
				ArSize[5] *= dLenRatio*dLenRatio; // Qzb

				for(int i=6; i<ArSize.Length; i++ ) ArSize[i] *= dLenRatio;
			}
			else
			{
				// An unknown type stops only in debug builds; in release the values stay
				// unchanged.
				System.Diagnostics.Debug.Assert(false);
			}
		}
	}
}
