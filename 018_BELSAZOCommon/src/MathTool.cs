using System;
using System.Windows.Forms;
using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common
{
	/// <summary> LGL Type 수학 tool </summary>
	public class MathTool
	{
		#region public member variables		
		public const double M_DEG_TO_RAD = System.Math.PI / 180D;

		public const double M_RAD_TO_DEG = 180 / System.Math.PI;

		/// <summary> 재료 물성 계산시 수치해석 Tolerance (재료 폭 * EPSILON = 근사실패영역) </summary>
		public const double EPSILON12 = 1e-012;
		public const double EPSILON11 = 1e-011;
		public const double EPSILON10 = 1e-010;
		public const double EPSILON9 = 1e-009;
		public const double EPSILON8 = 1e-008;
		public const double EPSILON7 = 1e-007;
		public const double EPSILON6 = 1e-006;
		public const double EPSILON5 = 1e-005;
		public const double EPSILON4 = 1e-004;
		public const double EPSILON3 = 1e-003;
		public const double EPSILON2 = 1e-002;
		public const double EPSILON1 = 0.1;
		public const double EPSILON0 = 1;

		public const double V_LGLDBL_EPSILON = EPSILON9;
		public const double V_LGL_LINE_INTERSECT_EPSILON = EPSILON5;
		#endregion
		#region constructors
		private MathTool()
		{
		}
		#endregion


		#region 공용계산식
		/// <summary>리스트형식 문자열(0001 by 10 to 50 80 to 100 by 10 등)을 실제 정수 List로 변환</summary>
		public static System.Collections.Generic.List<int> GetListByString(string idListStr)
		{
			System.Collections.Generic.List<int> retList = new System.Collections.Generic.List<int>();
			string[] arrStrs = idListStr.Split(' ');
			foreach (string rangeStr in arrStrs)
			{
				if (rangeStr.Trim().Length < 1)
					continue;

				string useStr = rangeStr;

				int intDelta = useStr.IndexOf("by");
				int delta = 1;
				// The check is > 0, not >= 0, so a token that starts with "by" is not treated as a
				// step and ends up in int.Parse.
				if (intDelta > 0)
				{
					delta = int.Parse(useStr.Substring(intDelta + 2).Trim());
					useStr = useStr.Substring(0, intDelta);
				}

				int intEnd = useStr.IndexOf("to");
				// int.MinValue means there was no "to". end > start then fails, and only the start
				// is added.
				int end = int.MinValue;
				if (intEnd > 0)
				{
					end = int.Parse(useStr.Substring(intEnd + 2).Trim());
					useStr = useStr.Substring(0, intEnd);
				}

				int start = int.Parse(useStr.Trim());

				if (end > start)
				{
					// If delta is zero or negative this loop never ends, because i never reaches
					// end.
					for (int i = start; i <= end; i += delta)
						retList.Add(i);
				}
				else
				{
					retList.Add(start);
				}
			}

			return retList;
		}

		/// <summary>정수 List를 리스트 형식의 문자열(0001 by 10 to 50 80 to 100 by 10 등)로 변환</summary>
		public static string GetListString(System.Collections.Generic.List<int> idList)
		{
			System.Collections.Specialized.StringCollection valueStrings = new System.Collections.Specialized.StringCollection();

			if (idList.Count < 1)
				return "";

			idList.Sort();

			int prevId = idList[0];
			int curId = prevId;
			for(int i = 1; i < idList.Count; i++)
			{
				if (idList[i] != curId + 1)
				{
					if (prevId == curId)
						valueStrings.Add(prevId.ToString());
					else
						valueStrings.Add(string.Format("{0}to{1}", prevId, curId));

					prevId = idList[i];
					curId  = prevId;
				}
				else
				{
					curId++;
				}
			}

			if (prevId == curId)
				valueStrings.Add(prevId.ToString());
			else
				valueStrings.Add(string.Format("{0}to{1}", prevId, curId));

			// list 형식 문자열 생성
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append(valueStrings[0]);

			for (int loop = 1; loop < valueStrings.Count; loop++)
			{
				sb.Append(" ");
				sb.Append(valueStrings[loop]);
			}

			return sb.ToString();
		}

		/// <summary>입력 폭에 대한 개수산정</summary>
		public static double GetLeg(double dSpace, double dLen)
		{
			if (dSpace < EPSILON3)
				return 0.0;

			return dLen / dSpace;
		}

		public static double GetLegArea(double dArea, double dSpace, double dLen)
		{
			// 지점폭 0일때
			if (dSpace < EPSILON3)
				return dArea;
			
			// 적용지점 길이 0일때 
			if (dLen < EPSILON3)
				return 0.0;

			return dArea * dSpace / dLen;
		}
		/// <summary>
		/// 두점과 원호의 중간면을 지나는 원의 중심. 반지름 계산 tool
		/// </summary>
		/// <param name="pnt1">원호의 첫번째 점</param>
		/// <param name="pnt2">원호의 두번째 점</param>
		/// <param name="pnt3">원호위의 점</param>
		/// <param name="cent">원의 중심</param>
		/// <param name="rad">원의 반지름</param>
		/// <returns>성공 여부</returns>
		public static bool GetArcCent(Point2D pnt1, Point2D pnt2, Point2D pnt3, out Point2D cent, out double rad)
		{
			cent = new Point2D();
			rad = 0;
			if (pnt1.y == pnt2.y && pnt2.y == pnt3.y)
				return false;

			// The slopes are compared only when neither chord is horizontal. With a horizontal
			// chord the points are collinear only when two of them coincide.
			double dTemp1 = 0, dTemp2 = 0;
			if (pnt1.y != pnt2.y && pnt2.y != pnt3.y)
			{
				dTemp1 = (pnt2.x - pnt1.x) / (pnt2.y - pnt1.y);
				dTemp2 = (pnt3.x - pnt2.x) / (pnt3.y - pnt2.y);
				if (System.Math.Abs(dTemp1 - dTemp2) < EPSILON2)
					return false;
			}
			else if ((pnt1.x == pnt2.x && pnt1.y == pnt2.y) || (pnt2.x == pnt3.x && pnt2.y == pnt3.y))
				return false;

			double dC1 = 2 * (pnt2.x - pnt1.x);
			double dC2 = 2 * (pnt2.y - pnt1.y);
			double dC3 = (pnt2.x*pnt2.x + pnt2.y*pnt2.y) - (pnt1.x*pnt1.x + pnt1.y*pnt1.y);

			double dC4 = 2 * (pnt3.x - pnt2.x);
			double dC5 = 2 * (pnt3.y - pnt2.y);
			double dC6 = (pnt3.x*pnt3.x + pnt3.y*pnt3.y) - (pnt2.x*pnt2.x + pnt2.y*pnt2.y);
			// This shared denominator is zero for collinear points. The slope test above is the
			// only guard against it.
			cent.x = (dC2*dC6 - dC5*dC3) / (dC2*dC4 - dC5*dC1);
			cent.y = (dC4*dC3 - dC1*dC6) / (dC2*dC4 - dC5*dC1);

			rad = System.Math.Sqrt((cent.x - pnt1.x)*(cent.x - pnt1.x) + (cent.y - pnt1.y)*(cent.y - pnt1.y));
			return true;
		}

		/// <summary>
		/// 직선위의 점여부 및 scale
		/// </summary>
		/// <param name="pntX">점X</param>
		/// <param name="pntY">점Y</param>
		/// <param name="pntZ">점Z</param>
		/// <param name="lineX1">직선점X1</param>
		/// <param name="lineY1">직선점Y1</param>
		/// <param name="lineZ1">직선점Z1</param>
		/// <param name="lineX2">직선점X2</param>
		/// <param name="lineY2">직선점Y2</param>
		/// <param name="lineZ2">직선점Z2</param>
		/// <param name="scale">직선위의 점으로 부터 떨어진 scale(=기준폭 x scale)</param>
		/// <returns>직선위의 점여부</returns>
		public static Boolean PointOnLine3D(
			double pntX, double pntY, double pntZ, 
			double lineX1, double lineY1, double lineZ1, double lineX2, double lineY2, double lineZ2,
			out double scale)
		{
			scale = 0;
			double scale1 = 0, scale2 = 0, scale3 = 0;
			bool X1_X2_Equal = false, Y1_Y2_Equal = false;

			// X축에 대한 비례 점검
			if (Types.Constants.Equals(lineX1, lineX2, 6))
			{
				// X1, X2가 같은 경우
				if (!Types.Constants.Equals(lineX1, pntX, 6))
					return false;

				X1_X2_Equal = true;
			}
			else
			{
				scale1 = System.Math.Round((double) (pntX - lineX1)/(lineX2 - lineX1), 1);
				if (scale1 > 1 || scale1 < 0)
					return false;
			}

			// Y축에 대한 비례 점검
			if (Types.Constants.Equals(lineY1, lineY2, 6))
			{
				// Y1, Y2가 같은 경우
				if (!Types.Constants.Equals(lineY1, pntY, 6))
					return false;
				Y1_Y2_Equal = true;
			}
			else
			{
				scale2 = System.Math.Round((double) (pntY - lineY1)/(lineY2 - lineY1), 1);
				if (scale2 > 1 || scale2 < 0 || (System.Math.Abs(scale2 - scale1) > MathTool.EPSILON10 && !X1_X2_Equal))
					return false;
			}

			// Z축에 대한 비례 점검
			if (Types.Constants.Equals(lineZ1, lineZ2, 6))
			{
				// Z1, Z2가 같은 경우
				if (!Types.Constants.Equals(lineZ1, pntZ, 6))
					return false;
			}
			else
			{
				scale3 = System.Math.Round((double) (pntZ - lineZ1)/(lineZ2 - lineZ1), 1);
				if (scale3 > 1 || scale3 < 0 || 
					(System.Math.Abs(scale3 - scale1) > MathTool.EPSILON10 && !X1_X2_Equal) ||
					(System.Math.Abs(scale3 - scale2) > MathTool.EPSILON10 && !Y1_Y2_Equal))
					return false;
			}

			// 3개 축 중 유효한 값(X1!=X2 등)으로 결과scale 도출
			if (!X1_X2_Equal)
				scale = scale1;
			else if (!Y1_Y2_Equal)
				scale = scale2;
			else
				scale = scale3;

			return true;
		}


		/// <summary>각도(Degree)를 라디안으로 변환한다.（角度をラジアンに変換する）</summary>
		/// <param name="Degree">각도(Degree)</param>
		/// <returns>각도 라디안</returns>
		public static double RAD(double Degree)
		{
			return Degree*MathTool.M_DEG_TO_RAD;
		}

		/// <summary>라디안을 각도로 변환한다.（ラジアンを角度に変換する.）</summary>
		/// <param name="Rad">각도 라디안</param>
		/// <returns>각도(Degree)</returns>
		public static double DEG(double Rad)
		{
			return Rad*MathTool.M_RAD_TO_DEG;
		}

		/// <summary>double 비교</summary>
		public static bool DoubleEquel(double value1, double value2, double tolerance)
		{
			return System.Math.Abs(value1 - value2) < tolerance;
		}

		/// <summary>angle을 정상적 범위로 맞춘다.「angleを正常的な範囲に合わせる.」</summary>
		/// <param name="angle">적용값</param>
		/// <param name="radian">true: 적용값이 라디안 이다(노말범위 0~2PI)</param>
		/// <returns>정상적 범위값</returns>
		public static double NormalizeAngle(double angle, bool radian)
		{
			double MAX_VALUE = radian ? 2 * System.Math.PI : 360.0;
		

			double uvAngle = angle;
			while (uvAngle >= MAX_VALUE)
				uvAngle -= MAX_VALUE;
			while (uvAngle < 0)
				uvAngle += MAX_VALUE;

			return uvAngle;
		}

		/// <summary>uint BitFlag 내용</summary>
		/// <param name="d">비트</param>
		/// <param name="bitPos">해당비트 위치</param>
		/// <returns>해당 비트 Flag</returns>
		public static bool GetBitFlag(uint d, int bitPos)
		{
			return (((int)d & (1 << (int)bitPos)) != 0);
		}

		/// <summary>uint BitFlag setting</summary>
		/// <param name="d">비트</param>
		/// <param name="bitPos">해당비트 위치</param>
		/// <param name="bitTrue">켬/끔</param>
		public static void SetBitFlag(ref uint d, int bitPos, bool bitTrue)
		{
			if (bitTrue) d |= (uint)(1 << (int)bitPos);
			else d &= (uint)(~(1 << (int)bitPos));
		}

		/// <summary>uint 8bit 단위 member 내용</summary>
		/// <param name="d">비트</param>
		/// <param name="byteIdx">해당byte 번호(0~3)</param>
		/// <returns>해당 byte값</returns>
		public static byte GetByte(uint d, int byteIdx)
		{
			return (byte)((d >> byteIdx * 8) & 0xFF);
		}

		/// <summary>uint 8bit 단위 member set</summary>
		/// <param name="d">비트</param>
		/// <param name="byteIdx">해당byte 번호(0~3)</param>
		/// <param name="data">해당 byte값</param>
		public static void SetByte(ref uint d, int byteIdx, int data)
		{
			d = (uint)((d) & (UInt32)(~(0xFF << (byteIdx * 8))));
			uint temp = (byte)(data);
			d = (uint)((uint)(d) | (uint)(temp << (byteIdx * 8)));
		}

		/// <summary>1m 분할시.시작마디 길이를 구한다</summary>
		/// <param name="totalLen">전체길이</param>
		/// <param name="baseTerm">분할단위</param>
		/// <param name="sttMaxTerm">시작 최대 마디길이</param>
		/// <returns>시작 마디</returns>
		public static double GetDivSttTerm(double totalLen, double baseTerm, double sttMaxTerm)
		{
			if (sttMaxTerm >= totalLen) return totalLen;
			else if (sttMaxTerm >= totalLen / 2.0) return totalLen / 2.0;

			double finRemainder = totalLen - sttMaxTerm * 2.0;
			int finDivCnt = (int)System.Math.Ceiling(finRemainder / baseTerm);

			double finTerm = (totalLen - finDivCnt * baseTerm) / 2.0;
			return finTerm;
		}
		
		/// <summary>m 값을 fr mm 형태 값으로 변환</summary>
		/// <param name="data">m base 양</param>
		/// <returns>FrM</returns>
		public static double FrM(double data)
		{
			return (data * 1000.0);
		}
		/// <summary>Fr mm 값을 m 형태 값으로 변환</summary>
		/// <param name="data">fr mm base 양</param>
		/// <returns>m</returns>
		public static double ToM(double data)
		{
			return data * EPSILON3;
		}

		/// <summary>0.000000000001 보다 작은 차이 일때 같다고 판단</summary>
		public static bool Equals(double data1, double data2)
		{
			return (System.Math.Abs(data1 - data2) < EPSILON12);
		}

		/// <summary>어떤 각도가 와도 정상 각도로 표현가능한 각도를 만들어 줌</summary>
		public static double GetRightDegree(double degree)
		{
			// 1. 360 오버 check
			if (degree >= 360.0)
				degree -= 360.0;
			// 마이너스 표기 각도
			if ((degree) < 0.0)
				degree += 360.0;

			return degree;
		}

		/// <summary>
		/// Brings the angle into [0,180) so a direction and its opposite display the same way. It
		/// is valid only for inputs in [-360, 720).
		/// </summary>
		public static double GetShowDegree(double degree)
		{
			   // 마이너스 표기 각도
			   if ((degree) < 0.0)
				   degree += 360.0;

			   // 360 오버 check
			   if (degree >= 360.0)
				   degree -= 360.0;

			   // 호광향 체크
			   if (degree >= 180.0)
				   degree -= 180.0;

			   return degree;
		}

		/// <summary>
		/// Maps an angle to a text angle that stays readable, with ±1 degree bands around 90, 181
		/// and 270. Values not covered by any branch, such as 89..89.x, 179..180, and 271 and
		/// above, are returned after only the wrap.
		/// </summary>
		public static double GetShowTextDegree(double degree)
		{
			// 마이너스 표기 각도
			if ((degree) < 0.0)
				degree += 360.0;

			// 360 오버 check
			if (degree >= 360.0)
				degree -= 360.0;

			if (degree >= 0.0 && degree < 89.0)
				return degree;

			if (System.Math.Abs(degree - 90) <= 1.0)
				degree = 0.0;
			else if (degree > 91.0 && degree < 179.0)
				degree = degree - 90;
			else if (System.Math.Abs(degree - 181) <= 1.0)
				degree = 0.0;
			else if (degree > 181.0 && degree < 269.0)
				degree = degree - 180;
			else if (System.Math.Abs(degree - 270) <= 1.0)
				degree += 90.0;

			return degree;
		}
		/// <summary>두각도간의 대소 비교(둘이 같으면 0, 첫번째각이 크면 1, 두번째가 크면 -1)</summary>
		public static int DegreeBigCompare(double firtDegree, double secondDegree)
		{
			// 마이너스 표기 각도
			if (firtDegree < 0.0)
				firtDegree += 360.0;
			if (secondDegree < 0.0)
				secondDegree += 360.0;

			// Angles within 0.01 degree count as equal. There is no wrap, so 359.995 and 0 compare
			// as unequal.
			if (System.Math.Abs(firtDegree - secondDegree) < EPSILON2)
				return 0;
			else if (firtDegree > secondDegree)
				return 1;
			else
				return -1;
		}

		/// <summary>per이 [degreeRange2부터 degreeRange1까지]에 적용되는가</summary>
		public static bool DegreeInRange(double degree, double degreeRange1, double degreeRange2)
		{
			if (degree >= 360.0)
				degree -= 360.0;
			if (degreeRange1 >= 360.0)
				degreeRange1 -= 360.0;
			if (degreeRange2 >= 360.0)
				degreeRange2 -= 360.0;

			// 마이너스 표기 각도
			if (degree < 0.0)
				degree += 360.0;
			if (degreeRange1 < 0.0)
				degreeRange1 += 360.0;
			if (degreeRange2 < 0.0)
				degreeRange2 += 360.0;

			if (degreeRange1 <= degreeRange2)
				return (degree >= degreeRange1 && degree <= degreeRange2);
			else
				return (degree >= degreeRange1 || (degree >= 0.0 && degree <= degreeRange2));
		}


		/// <summary> 정수배열의 가장 큰값</summary>
		/// <param name="iVals">iValue array</param>
		/// <returns>MaxValue</returns>
		public static int Max(params int[] iVals)
		{
			if (iVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (iVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			int iMax = int.MinValue;
			foreach(int i in iVals) if (iMax < i) iMax = i;

			return iMax;
		}

		/// <summary> 실수배열의 가장 큰값</summary>
		/// <param name="fVals">fValue array</param>
		/// <returns>MaxValue</returns>
		public static float Max(params float[] fVals)
		{
			if (fVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (fVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			float fMax = float.MinValue;
			foreach(float value in fVals)
			{
				float f = (float)value;
				if (fMax < f) fMax = f;
			}
			return fMax;
		}
		
		/// <summary> 배정도배열의 가장 큰값</summary>
		/// <param name="dVals">dValue array</param>
		/// <returns>MaxValue</returns>
		public static double Max(params double[] dVals)
		{
			if (dVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (dVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			double dMax = double.MinValue;
			foreach(double value in dVals)
			{
				double d = (double)value;
				if (dMax < d) dMax = d;
			}
			return dMax;
		}

		/// <summary> 정수배열의 가장 작은값</summary>
		/// <param name="iVals">iValue array</param>
		/// <returns>MinValue</returns>
		public static int Min(params int[] iVals)
		{
			if (iVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (iVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			int iMin = int.MaxValue;
			foreach(int i in iVals) if (iMin > i) iMin = i;

			return iMin;
		}

		/// <summary> 실수배열의 가장 작은값</summary>
		/// <param name="fVals">fValue array</param>
		/// <returns>MinValue</returns>
		public static float Min(params float[] fVals)
		{
			if (fVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (fVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			float fMin = float.MaxValue;
			foreach(float value in fVals)
			{
				float f = value;
				if (fMin > f) fMin = f;
			}
			return fMin;
		}

		/// <summary> 배정도배열의 가장 작은값</summary>
		/// <param name="dVals">dValue array</param>
		/// <returns>MinValue</returns>
		public static double Min(params double[] dVals)
		{
			if (dVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (dVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			// Starts from float.MaxValue, not double.MaxValue, so if every value is above about
			// 3.4e38 that starting value is returned.
			double dMin = float.MaxValue;
			foreach(double value in dVals)
			{
				double d = value;
				if (dMin > d) dMin = d;
			}
			return dMin;
		}

		/// <summary> Object배열의 가장 큰값: 배열의 첫 요소가 Int,Float,Double 중의 하나이어야 함.</summary>
		/// <param name="arrObjects">arrObject array</param>
		/// <returns>MaxValue</returns>
		public static object Max(object[] arrObjects)
		{
			if (arrObjects == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (arrObjects.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			if (arrObjects == null || arrObjects.Length == 0) return null;

			if (arrObjects[0].GetType() == typeof(int)) 
			{
				int iMax = int.MinValue;
				for(int i=0; i<arrObjects.Length; i++) if (iMax < (int)arrObjects[i]) iMax = (int)arrObjects[i];
				return iMax;
			} 
			else if (arrObjects[0].GetType() == typeof(float)) 
			{
				float fMax = float.MinValue;
				for(int i=0; i<arrObjects.Length; i++) if (fMax < (float)arrObjects[i]) fMax = (float)arrObjects[i];
				return fMax;
			} 
			else if (arrObjects[0].GetType() == typeof(double)) 
			{
				double dMax = double.MinValue;
				for(int i=0; i<arrObjects.Length; i++) if (dMax < (double)arrObjects[i]) dMax = (double)arrObjects[i];
				return dMax;
			}

			return null;
		}

		/// <summary> Object배열의 가장 작은값: 배열의 첫 요소가 Int,Float,Double 중의 하나이어야 함.</summary>
		/// <param name="arrObjects">arrObject array</param>
		/// <returns>MinValue</returns>
		public static object Min(object[] arrObjects)
		{
			if (arrObjects == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (arrObjects.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			if (arrObjects[0].GetType() == typeof(int)) 
			{
				int iMin = int.MaxValue;
				for(int i=0; i<arrObjects.Length; i++) if (iMin > (int)arrObjects[i]) iMin = (int)arrObjects[i];
				return iMin;
			} 
			else if (arrObjects[0].GetType() == typeof(float)) 
			{
				float fMin = float.MaxValue;
				for(int i=0; i<arrObjects.Length; i++) if (fMin > (float)arrObjects[i]) fMin = (float)arrObjects[i];
				return fMin;
			} 
			else if (arrObjects[0].GetType() == typeof(double)) 
			{
				double dMin = double.MaxValue;
				for(int i=0; i<arrObjects.Length; i++) if (dMin > (double)arrObjects[i]) dMin = (double)arrObjects[i];
				return dMin;
			}

			return null;
		}

		/// <summary>절대값이 가장 큰 double값을 리턴(ex. 5, -7, 3 에서 -7을 리턴)</summary>
		public static double MaxAbs(params double[] dVals)
		{
			if (dVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (dVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			// Starting at 0 means the first value with the largest magnitude wins. Example: 7 and
			// -7 gives 7.
			double dMax = 0.0;
			foreach(double value in dVals)
			{
				double d = value;
				if (System.Math.Abs(dMax) < System.Math.Abs(d)) dMax = d;
			}
			return dMax;
		}
		/// <summary> Object배열의 가장 큰값: 배열의 첫 요소가 Int,Float,Double 중의 하나이어야 함.</summary>
		/// <param name="arrObjects">arrObject array</param>
		/// <returns>MaxValue</returns>
		public static object Max(System.Collections.ArrayList arrObjects)
		{
			if (arrObjects == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (arrObjects.Count == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			if (arrObjects[0].GetType() == typeof(int)) 
			{
				int iMax = int.MinValue;
				for(int i=0; i<arrObjects.Count; i++) if (iMax < (int)arrObjects[i]) iMax = (int)arrObjects[i];
				return iMax;
			} 
			else if (arrObjects[0].GetType() == typeof(float)) 
			{
				float fMax = float.MinValue;
				for(int i=0; i<arrObjects.Count; i++) if (fMax < (float)arrObjects[i]) fMax = (float)arrObjects[i];
				return fMax;
			} 
			else if (arrObjects[0].GetType() == typeof(double)) 
			{
				double dMax = double.MinValue;
				for(int i=0; i<arrObjects.Count; i++) if (dMax < (double)arrObjects[i]) dMax = (double)arrObjects[i];
				return dMax;
			}

			return null;
		}

		/// <summary> 배정도배열중 절대값이 가장 작은값 리턴</summary>
		/// <param name="dVals">dValue array</param>
		/// <returns>절대값이 가장 작은값</returns>
		public static double MinAbs(params double[] dVals)
		{
			if (dVals == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (dVals.Length == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			double dMin = double.MaxValue;
			foreach(double value in dVals)
			{
				double d = value;
				if (System.Math.Abs(dMin) > System.Math.Abs(d)) dMin = d;
			}
			return dMin;
		}

		/// <summary> Object배열의 가장 작은값: 배열의 첫 요소가 Int,Float,Double 중의 하나이어야 함.</summary>
		/// <param name="arrObjects">arrObject array</param>
		/// <returns>MinValue</returns>
		public static object Min(System.Collections.ArrayList arrObjects)
		{
			if (arrObjects == null)
				throw new System.ArgumentException("Array has null.", "array");

			if (arrObjects.Count == 0)
				throw new System.ArgumentException("Array has zero elements.", "array");

			if (arrObjects[0].GetType() == typeof(int)) 
			{
				int iMin = int.MaxValue;
				for(int i=0; i<arrObjects.Count; i++) if (iMin > (int)arrObjects[i]) iMin = (int)arrObjects[i];
				return iMin;
			} 
			else if (arrObjects[0].GetType() == typeof(float)) 
			{
				float fMin = float.MaxValue;
				for(int i=0; i<arrObjects.Count; i++) if (fMin > (float)arrObjects[i]) fMin = (float)arrObjects[i];
				return fMin;
			} 
			else if (arrObjects[0].GetType() == typeof(double)) 
			{
				double dMin = double.MaxValue;
				for(int i=0; i<arrObjects.Count; i++) if (dMin > (double)arrObjects[i]) dMin = (double)arrObjects[i];
				return dMin;
			}

			return null;
		}

		/// <summary> 사사오입.
		/// 예: 100.123456를 5번째자리(N=5)에서 올리면 100.12346, 3번째자리(N=3)에서 내리면 100</summary>
		/// <param name="dVal">반올림 원본값</param>
		/// <param name="N">반올림 유효숫자 자리수</param>
		/// <returns>반올림된 값</returns>
		public static double RoundValue(double dVal, int N) 
		{
			if (dVal > double.MaxValue || dVal < double.MinValue) 
				throw new ArgumentException("dVal 超出double的范围", "RoundValue");

			double temp = System.Math.Abs(dVal);
			int signal = System.Math.Sign(dVal);
			if (N <= 0) 
			{
				temp *= System.Math.Pow(10, -(N - 1));
				double last = System.Math.Floor(temp) % 10;
				temp *= System.Math.Pow(10, -1);
				if (last >= 5) 
					temp += 1;
				temp = System.Math.Floor(temp) * System.Math.Pow(10, N);
			}
			else if (N == 1) 
			{
				temp = System.Math.Floor(temp);
			}
			else
			{
				temp *= System.Math.Pow(10, -(N - 2));
				double last = System.Math.Floor(temp) % 10;
				temp *= System.Math.Pow(10, -1);
				if (last >= 5)
					temp += 1;
				temp = System.Math.Floor(temp) * System.Math.Pow(10,(N-1));
			}

			temp *= signal;
			return temp;
		}

		/// <summary>변수 서로 치환</(/summary>
		/// <param name="x">값1</param>
		/// <param name="y">값2</param>
		public static void Swap(ref int x, ref int y)
		{
			int tmp = x;
			x = y;
			y = tmp;
		}
		/// <summary>변수 서로 치환</(/summary>
		/// <param name="x">값1</param>
		/// <param name="y">값2</param>
		public static void Swap(ref float x, ref float y)
		{
			float tmp = x;
			x = y;
			y = tmp;
		}
		/// <summary>변수 서로 치환</(/summary>
		/// <param name="x">값1</param>
		/// <param name="y">값2</param>
		public static void Swap(ref double x, ref double y)
		{
			double tmp = x;
			x = y;
			y = tmp;
		}
		/// <summary>변수 서로 치환</(/summary>
		/// <param name="x">값1</param>
		/// <param name="y">값2</param>
		public static void Swap(ref object x, ref object y)
		{
			object tmp = x;
			x = y;
			y = tmp;
		}

		/// <summary>두점간의 내삽보간[Linear Interpolation]값을 구함</summary>
		/// <param name="x1">y1에 대응하는 점의 x</param>
		/// <param name="y1">x1에 대응하는 점의 y</param>
		/// <param name="x2">y2에 대응하는 점의 x</param>
		/// <param name="y2">x2에 대응하는 점의 y</param>
		/// <param name="x0">x0의 치에 따른 y값을 구하고자 함.</param>
		/// <returns>x0에 따른 y값[x0이 x1~x2 사이에 있음이 가정됨.]</returns>
		public static double Interpolation(double x1, double y1, double x2, double y2, double x0)
		{
			// Only the x check is needed, because equal points also have equal x. The branch below
			// it never runs.
			if (x2 == x1) 
				throw new ArgumentException("Error in MathTool. 直线内插求值时的两个定点的x不能相等!");
			else if (x2 == x1 && y1 == y2) 
				throw new ArgumentException("Error in MathTool. 直线内插求值时的两个定点不能为同一点!");
			
			double x = y1 + (y2 - y1) * (x0 - x1) / (x2 - x1);
			return x;
		}

		/// <summary>인자로 들어온 점이 좌표변환의 기준점이 될, 왼쪽(혹은 아래쪽)의 점인가?</summary>
		/// <param name="pnt1">판단할 점1</param>
		/// <param name="pnt2">판단할 점2</param>
		/// <returns>판단할 점1이, 기준점이 될 왼쪽(혹은 아래쪽)의 점인가?</returns>
		public static Boolean IsLeftPoint(Geometry2D.Point2D pnt1, Geometry2D.Point2D pnt2)
		{
			if (pnt1.x < pnt2.x)
				return true;

			if (pnt1.x == pnt2.x && pnt1.y < pnt2.y)
				return true;

			return false;
		}

		/// <summary>인자로 들어온 점이 좌표변환의 기준점이 될, 왼쪽(혹은 아래쪽)의 점</summary>
		/// <param name="points">판단할 점들의 값</param>
		/// <returns>인자로 들어온 점들 중 가장 좌측(혹은 아래쪽)의 점</returns>
		public static Geometry2D.Point2D GetLeftPoint(params Geometry2D.Point2D[] points)
		{
			Geometry2D.Point2D pntLeft = points[0];
			foreach(Geometry2D.Point2D pntTmp in points)
			{
				if (pntTmp.x < pntLeft.x)
				{
					pntLeft = pntTmp;
					continue;
				}

				if (pntTmp.x == pntLeft.x && pntTmp.y < pntLeft.y)
				{
					pntLeft = pntTmp;
					continue;
				}
			} // foreach

			return pntLeft;
		}

		/// <summary>인자로 들어온 점이 좌표변환의 기준점이 될, 오른쪽(혹은 위쪽)의 점</summary>
		/// <param name="points">판단할 점들의 값</param>
		/// <returns>인자로 들어온 점들 중 우측(혹은 위쪽)의 점</returns>
		public static Geometry2D.Point2D GetRightPoint(params Geometry2D.Point2D[] points)
		{
			Geometry2D.Point2D pntRight = points[0];
			foreach(Geometry2D.Point2D pntTmp in points)
			{
				if (pntTmp.x > pntRight.x)
				{
					pntRight = pntTmp;
					continue;
				}

				if (pntTmp.x == pntRight.x && pntTmp.y > pntRight.y)
				{
					pntRight = pntTmp;
					continue;
				}
			} // foreach

			return pntRight;
		}

		/// <summary> X,Y로 표시된 좌표에서 원점에서 첫 좌표로 오는 각도 표시</summary>
		public static double Degree(double x, Double y)
		{
			double radian = System.Math.Atan2(y, x);
			double degree = radian*180/System.Math.PI;
			if (degree < 0.0)
				degree += 360.0;
			else if (degree > 360.0)
				degree -= 360.0;

			return degree;
		}
		
		/// <summary> (X1,Y1)에서 (X2,Y2)로 오는 각도 표시</summary>
		public static double Degree(double x1, double y1, double x2, double y2)
		{
			return Degree(x2 - x1, y2 - y1);
		}


		/// <summary>lgp에서 이동하여 얻은 입력값이 Hashtable로 전달되었을 때, 이 값을 토대로 polygon메쉬의 가장 바깥쪽 포인트들을 찾아내어(안쪽의 메쉬는 무시) 배열로 리턴하는 함수</summary>
		/// <param name="hashPointXs">포인트 번호</param>
		/// <param name="hashPointYs">각 포인트의 번호</param>
		/// <param name="hashMeshLeftPointIDs">메쉬 시작 포인트 번호</param>
		/// <param name="hashMeshRightPointIDs">메쉬 끝 포인트 번호</param>
		/// <returns>메쉬의 outline. outline에 포함된 point번호 리스트 배열 반환</returns>
		public static int MaxClosedPoly(
			System.Collections.Hashtable hashPointXs,
			System.Collections.Hashtable hashPointYs,
			System.Collections.Hashtable hashMeshLeftPointIDs,
			System.Collections.Hashtable hashMeshRightPointIDs,
			ref System.Collections.ArrayList arrMaxClosedPoly)
		{
			arrMaxClosedPoly.Clear();

			if (hashPointXs.Count != hashPointYs.Count || hashMeshLeftPointIDs.Count != hashMeshRightPointIDs.Count)
				return 0;

			int intPointCount = hashPointXs.Count;
			
			// 포인트별 포인트가 감싸고 있는 메쉬들을 찾아내기 위해서, HashMap<point번호, List<mesh번호> > 객체를 만듭니다.
			System.Collections.Hashtable hashMeshesAroundPoints = new System.Collections.Hashtable();
			MeshIDsAroundPoints(hashPointXs, hashPointYs, hashMeshLeftPointIDs, hashMeshRightPointIDs, ref hashMeshesAroundPoints);
			if (hashMeshesAroundPoints.Count != intPointCount)
				return 0;

			// 2개 이하 메쉬를 순환해서 많은 메쉬가 동일한 Point를 감싸는 상황을 깔끔하게 정리
			// A neighbour is checked again after its segment is pruned, so dangling chains go whole.
			System.Collections.ArrayList arrPIDs = new System.Collections.ArrayList(hashPointXs.Keys);
			for (int idx = 0; idx < arrPIDs.Count; idx++)
			{
				int PID = (int)arrPIDs[idx];
				System.Collections.ArrayList meshIDsAroundPoints = hashMeshesAroundPoints[PID] as System.Collections.ArrayList;
				// 이러한 경우는 있을수 없는 경우
				if (meshIDsAroundPoints == null || meshIDsAroundPoints.Count == 0)
					hashMeshesAroundPoints.Remove(PID);
				// point PID에 속한 mesh가 1개인 경우, 최외곽포인트가 아님. 제거
				else if (meshIDsAroundPoints.Count == 1)
				{
					int mid = (int)meshIDsAroundPoints[0];

					int w  = (int)hashMeshLeftPointIDs[mid];
					int s  = (int)hashMeshRightPointIDs[mid];
					if (w == PID)
					{
						meshIDsAroundPoints = hashMeshesAroundPoints[s] as System.Collections.ArrayList;
						meshIDsAroundPoints.Remove(mid);
						arrPIDs.Add(s);
					}
					else if (s == PID)
					{
						meshIDsAroundPoints = hashMeshesAroundPoints[w] as System.Collections.ArrayList;
						meshIDsAroundPoints.Remove(mid);
						arrPIDs.Add(w);
					}
					hashMeshesAroundPoints.Remove(PID);
				}
			}

			// 2-1. 작업을 수행하는 도중 아무 point도 감싸지 않은 mesh들이 생겼을 수 있으니, 이런 mesh들을 찾아 다시 제거
			System.Collections.ArrayList outlist = new System.Collections.ArrayList();
			foreach(System.Collections.DictionaryEntry outPoint in hashMeshesAroundPoints)
			{
				System.Collections.ArrayList meshIDsAroundPoints = outPoint.Value as System.Collections.ArrayList;
				if (meshIDsAroundPoints.Count == 0)
					outlist.Add((int)outPoint.Key);
			}
			foreach(int PID in outlist)
				hashMeshesAroundPoints.Remove(PID);

			if (hashMeshesAroundPoints.Count == 0)
				return 0;

			// 3. sorting 시작 point를 찾는다.
			int PID_FIRST = 0;
			double curX = 0, curY = 0;
			foreach(int PID in hashMeshesAroundPoints.Keys)
			{
				System.Collections.ArrayList meshIDsAroundPoints = hashMeshesAroundPoints[PID] as System.Collections.ArrayList;
				if (meshIDsAroundPoints.Count == 0 || meshIDsAroundPoints.Count == 1)
					continue;

				PID_FIRST = PID;
				curX = (double)hashPointXs[PID];
				curY = (double)hashPointYs[PID];
				break;
			}

			// The start is the point that is not right of and not above the current candidate.
			// That is a lower-left point, but only when one point beats all the others on both
			// axes.
			foreach(int PID in hashMeshesAroundPoints.Keys)
			{
				System.Collections.ArrayList meshIDsAroundPoints = hashMeshesAroundPoints[PID] as System.Collections.ArrayList;
				if (meshIDsAroundPoints.Count == 0 || meshIDsAroundPoints.Count == 1)
					continue;
				
				// 왼쪽 또는 위쪽에 있다면 갱신
				if (curX >= (double)hashPointXs[PID] && curY >= (double)hashPointYs[PID])
				{
					curX = (double)hashPointXs[PID];
					curY = (double)hashPointYs[PID];
					PID_FIRST = PID;
				}
			} // 왼쪽 또는 위쪽에 있다면 갱신


			// 4. 라인을 그리기 시작
			{
				// 4-0. 시작 idx 계산
				int PID_START = PID_FIRST;
				{
					// 4-1. 라인을 그릴 첫 메쉬를 찾는다
					System.Collections.ArrayList meshIDsOnFirstPoint = hashMeshesAroundPoints[PID_START] as System.Collections.ArrayList;
					if (meshIDsOnFirstPoint==null || meshIDsOnFirstPoint.Count == 0)
						return 0;

					int idxFirstMesh = (int)meshIDsOnFirstPoint[0];
					int w  = (int)hashMeshLeftPointIDs[idxFirstMesh];
					int s  = (int)hashMeshRightPointIDs[idxFirstMesh];
					double x1 = (double)hashPointXs[w];
					double y1 = (double)hashPointYs[w];
					double x2 = (double)hashPointXs[s];
					double y2 = (double)hashPointYs[s];

					double deg2 = 0.0;
					if (PID_START == w)
						deg2 = MathTool.Degree(x1, y1, x2, y2);
					if (PID_START == s)
						deg2 = MathTool.Degree(x2, y2, x1, y1);

					// The +90 turn makes the sort pick the segment leaving the start point in the
					// direction nearest the chosen reference, so the walk goes round the outside.
					deg2 += 90;
					if (deg2 >= 360)
						deg2 -= 360;

					// 이 Point와 수평 또는 수직을 만드는 메쉬를 찾는다
					foreach(int idxMesh in meshIDsOnFirstPoint)
					{
						w  = (int)hashMeshLeftPointIDs[idxMesh];
						s  = (int)hashMeshRightPointIDs[idxMesh];
						x1 = (double)hashPointXs[w];
						y1 = (double)hashPointYs[w];
						x2 = (double)hashPointXs[s];
						y2 = (double)hashPointYs[s];

						double deg1 = 0.0;
						if (PID_START == w)
							deg1 = MathTool.Degree(x1, y1, x2, y2);
						if (PID_START == s)
							deg1 = MathTool.Degree(x2, y2, x1, y1);

						deg1 += 90;
						if (deg1 >= 360)
							deg1 -= 360;

						// deg1 < deg2 : 현재 mesh가 deg1인데, deg2가 더 기준방향(deg0(사실은 deg2 == deg0), deg90, deg180, deg270)에 근접해 있다.
						//             즉, deg2가 deg1보다 작다는 것은, deg2에 가까워지라는 것
						if (deg2 > deg1)
						{
							deg2 = deg1;
							idxFirstMesh = idxMesh;
						}
					}

					if (idxFirstMesh == 0)
						return 0;

					// 첫 Mesh의 시점과 종점을 찾는다.
					int idxStart = PID_START == (int)hashMeshLeftPointIDs[idxFirstMesh] ? (int)hashMeshRightPointIDs[idxFirstMesh] : (int)hashMeshLeftPointIDs[idxFirstMesh];
				
					// 4-1. while - (a)첫 메쉬를 넣고 그다음 단계로 이동, (b)다음 경로를 찾아 if-else 문으로 이동하는 것 반복
					int idxTarget = idxStart;
					int idxCurMesh = idxFirstMesh;

					double degMin;
					while(true)
					{
						arrMaxClosedPoly.Add((int)idxCurMesh);
						// 다음 경로를 추적하기 위해서 meshIDs를 받아온다(point의 포인트번호는 idxTarget에 있음)
						meshIDsOnFirstPoint = hashMeshesAroundPoints[idxTarget] as System.Collections.ArrayList;
						if (meshIDsOnFirstPoint==null || meshIDsOnFirstPoint.Count == 0)
							return 0;

						// Pruning leaves no point with one segment. The walk stops only when it
						// comes back to the first segment.
						if (meshIDsOnFirstPoint.Count != 1)
						{
							w  = (int)hashMeshLeftPointIDs[idxCurMesh];
							s  = (int)hashMeshRightPointIDs[idxCurMesh];
							x1 = (double)hashPointXs[w];
							y1 = (double)hashPointYs[w];
							x2 = (double)hashPointXs[s];
							y2 = (double)hashPointYs[s];
								
							double deg_1 = 0.0;
							if (idxTarget == w)
								deg_1 = MathTool.Degree(x1, y1, x2, y2);
							if (idxTarget == s)
								deg_1 = MathTool.Degree(x2, y2, x1, y1);

							// At each joint it takes the next segment with the smallest turn
							// measured from the reverse of the incoming direction. The result is
							// <= 0 plus 360, so going back along the same segment counts as 360
							// and is used only at dead ends.
							degMin = 360;
							// 가장 '-'방향의 경로 탐색(ex. k > k+1, k > k-1)
							foreach(int idxMesh in meshIDsOnFirstPoint)
							{
								w  = (int)hashMeshLeftPointIDs[idxMesh];
								s  = (int)hashMeshRightPointIDs[idxMesh];
								x1 = (double)hashPointXs[w];
								y1 = (double)hashPointYs[w];
								x2 = (double)hashPointXs[s];
								y2 = (double)hashPointYs[s];

								deg2 = 0.0;
								if (idxTarget == w)
									deg2 = MathTool.Degree(x1, y1, x2, y2);
								if (idxTarget == s)
									deg2 = MathTool.Degree(x2, y2, x1, y1);

								deg2 -= deg_1;
								if (deg2 <= 0.0)
									deg2 += 360.0;  // 라인+180보다 낮은 degree의 파악

								if (degMin > deg2) // 최소 각도를 아~주 찾음
								{
									degMin = deg2;
									idxCurMesh = idxMesh;
								}
							}
								
							w  = (int)hashMeshLeftPointIDs[idxCurMesh];
							s  = (int)hashMeshRightPointIDs[idxCurMesh];
							// 타겟 포인트의 위치를 조정
							idxTarget = (idxTarget == w) ? s : w;
							if (idxCurMesh == idxFirstMesh)
								break;
						}
					}

					return 1;
				} // PID_START 지역
			} // 초기값지역
		}



		/// <summary>각도를 텍스트 표시용 각도로 변환</summary>
		public static double GetTextAngle(double angle)
		{
			double textangle = angle;
			if (angle > 0.0 && angle <= 45.0)
				textangle = angle;
			else if (angle > 45.0 && angle <=  135.0)
				textangle = angle - 90.0;
			else if (angle > 135.0 && angle <= 225.0)
				textangle = angle - 180.0;		
			else if (angle > 225.0 && angle <= 315.0)
				textangle = angle + 90.0;
			else if (angle > 315.0 && angle <= 360.0)
				textangle = angle;

			return textangle;		
		}



		/// <summary>PID하나가 MID 몇개로 둘러싸여 있는지 표 만듦(hashMeshesAroundPoints)</summary>
		private static void MeshIDsAroundPoints( 
			System.Collections.Hashtable hashPointXs,
			System.Collections.Hashtable hashPointYs,
			System.Collections.Hashtable hashMeshLeftPointIDs,
			System.Collections.Hashtable hashMeshRightPointIDs,
			ref System.Collections.Hashtable hashMeshesAroundPoints)
		{
			if (hashPointXs.Count == 0 || hashPointYs.Count != hashPointXs.Count)
				return;
			
			if (hashMeshLeftPointIDs.Count == 0 || hashMeshLeftPointIDs.Count != hashMeshRightPointIDs.Count)
				return;


			{
				foreach(int PID in hashPointXs.Keys)
				{
					System.Collections.ArrayList meshIDsAroundPoint = new System.Collections.ArrayList();

					// 모든 메쉬를 검토하여 PID에 속해있으면(좌우 포인트와 일치하면) pntPID에 메쉬 추가.
					foreach(int MID in hashMeshLeftPointIDs.Keys)
					{
						int PID_LEFT = (int)hashMeshLeftPointIDs[MID];
						int PID_RIGHT= (int)hashMeshRightPointIDs[MID];
						if (PID_LEFT != PID && PID_RIGHT != PID)
							continue;
					
						if (!meshIDsAroundPoint.Contains(MID))
							meshIDsAroundPoint.Add(MID);
					} // foreach(int MID in this.hashMeshLeftPointIDs.Keys)

					hashMeshesAroundPoints.Add(PID, meshIDsAroundPoint);
				} // foreach(int PID in this.hashPointXs.Keys)
			}
		} // End of MeshIDsAroundPoints



		/// <summary>
		/// Turns a Windows virtual-key code and a shift flag (1 = down, 0 = up) into a character
		/// for a US keyboard layout, and reads NumLock and CapsLock live. Returns false for keys it
		/// does not map, and ch is then left unchanged.
		/// </summary>
		public static bool ConvertVDrawKeyCode(short keyCode, short shift, ref char ch)
		{
			if (8 == keyCode ||		// Backspace
				13 == keyCode ||	// Return
				27 == keyCode ||	// Escape
				32 == keyCode)		// Space
			{
				ch = System.Convert.ToChar(keyCode);
				return true;
			}


			// NumLock이 켜져 있다면?
			if (System.Windows.Forms.Control.IsKeyLocked(System.Windows.Forms.Keys.NumLock))
			{
				if (110 == keyCode)	// .
				{
					keyCode = 46;
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				if (107 == keyCode)
				{
					keyCode = 43; // +
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				if (109 == keyCode)
				{
					keyCode = 45; // -
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				if (106 == keyCode)
				{
					keyCode = 42; // *
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				if (111 == keyCode)
				{
					keyCode = 47; // /
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
			}

			if (1== shift)
			{
				if (48 == keyCode)
				{
					ch = System.Convert.ToChar(41); // )
					return true;
				}
				else if (49 <= keyCode && keyCode <= 57)
				{
					if (50 == keyCode)
						keyCode = 64;	// @
					else if (54 == keyCode)
						keyCode = 94;	// ^
					else if (55 == keyCode)
						keyCode = 38;	// &
					else if (56 == keyCode)
						keyCode = 42;	// *
					else if (57 == keyCode)
						keyCode = 40;	// (
					else
						keyCode -= 0x10;

					ch = System.Convert.ToChar(keyCode);
					return true;
				}
			}

			else if (0== shift || shift == 0)
			{
				if (System.Windows.Forms.Control.IsKeyLocked(System.Windows.Forms.Keys.NumLock) &&
					96 <= keyCode && keyCode <= 105)
				{
					// Numpad 0..9 (96..105) minus 0x30 gives '0'..'9'.
					keyCode -= 0x30;
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (48 <= keyCode && keyCode <= 57)
				{
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
			}

			if (1== shift)
			{
				if (65 <= keyCode && keyCode <= 90)
				{
					if (System.Windows.Forms.Control.IsKeyLocked(System.Windows.Forms.Keys.CapsLock))
					{
						keyCode += 0x20;
						ch = System.Convert.ToChar(keyCode);
					}
					else
						ch = System.Convert.ToChar(keyCode);

					return true;
				}				
			}
			else if (0 == shift)
			{
				if (65 <= keyCode && keyCode <= 90)
				{
					if (!System.Windows.Forms.Control.IsKeyLocked(System.Windows.Forms.Keys.CapsLock))
					{
						keyCode += 0x20;
						ch = System.Convert.ToChar(keyCode);
					}
					else
						ch = System.Convert.ToChar(keyCode);

					return true;
				}				
			}	

			if (1== shift)
			{
				if (192 == keyCode)
				{
					keyCode = 126;	// ~
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (189 == keyCode)
				{
					keyCode = 95;	// _
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (187 == keyCode)
				{
					keyCode = 43;	// +
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (219 == keyCode)
				{
					keyCode = 123;	// {
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (221 == keyCode)
				{
					keyCode = 125;	// }
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (220 == keyCode)
				{
					keyCode = 124;	// |
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (186 == keyCode)
				{
					keyCode = 58;	// :
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (222 == keyCode)
				{
					keyCode = 34;	// "
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (188 == keyCode)
				{
					keyCode = 60;	// <
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (190 == keyCode)
				{
					keyCode = 62;	// >
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (191 == keyCode)
				{
					keyCode = 63;	// ?
					ch = System.Convert.ToChar(keyCode);
					return true;
				}

			}
			else if (0 == shift)
			{
				if (192 == keyCode)
				{
					keyCode = 96;	// `
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (189 == keyCode)
				{
					keyCode = 45;	// -
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (187 == keyCode)
				{
					keyCode = 61;	// =
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (219 == keyCode)
				{
					keyCode = 91;	// [
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (221 == keyCode)
				{
					keyCode = 93;	// ]
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (220 == keyCode)
				{
					keyCode = 92;	// \
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (186 == keyCode)
				{
					keyCode = 59;	// ;
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (222 == keyCode)
				{
					keyCode = 39;	// '
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (188 == keyCode)
				{
					keyCode = 44;	// ,
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (190 == keyCode)
				{
					keyCode = 46;	// .
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
				else if (191 == keyCode)
				{
					keyCode = 47;	// /
					ch = System.Convert.ToChar(keyCode);
					return true;
				}
			}			
			return false;
		}

		/// <summary>CNum 입력변환</summary>
		public static string GetNextAscName(string cnum)
		{
			char firCName = cnum[0];

			if (char.IsUpper(firCName))
			{
				int last = 'Z';
				if ((firCName + 1) > last)
					firCName = (char)(0x40 + (firCName + 1) - last);
				else
					++firCName;

				if (firCName == 'I' || firCName == 'O') firCName++;				
			}
			else if (char.IsLower(firCName))
			{
				int last = 'z';
				if ((firCName + 1) > last)
					firCName = (char)(0x42 + (firCName + 1) - last);
				else
					++firCName;

				if (firCName == 'i' || firCName == 'o') firCName++;
			}
			else if (char.IsDigit(firCName))
			{
				int num = System.Convert.ToInt32(cnum);
				num++;
				if (num >= 100)
					num -= 99;

				return num.ToString();
			}
			else
			{
				throw new Exception("非法字符");
			}

			return firCName.ToString();			
		}

		/// <summary>[입력변환 역순변환]CNum 입력변환</summary>
		public static string GetNextDecName(string cnum)
		{
			char firCName = cnum[0];

			if (char.IsUpper(firCName))
			{
				int first = 'A';
				if ((firCName - 1) < first)
					firCName = (char)(0x5B - (first - (firCName - 1)));
				else
					--firCName;
			}
			else if (char.IsLower(firCName))
			{
				int first = 'a';
				if ((firCName - 1) < first)
					firCName = (char)(0x7B - (first - (firCName - 1)));
				else
					--firCName;
			}
			else if (char.IsDigit(firCName))
			{
				int num = System.Convert.ToInt32(cnum);
				num--;

				return num.ToString();
			}
			else if (firCName == '-' && cnum.Length > 1)
			{
				return (System.Convert.ToInt32(cnum) - 1).ToString();
			}
			else
			{
				throw new Exception("非法字符");
			}

			return firCName.ToString();
		}
		#endregion

		/// <summary> 원형 면적 </summary>
		public static double Area_Circle(double dDia)
		{
			return System.Math.PI * dDia * dDia / 4;
		}

		#region 정렬방식
		/// <summary> 더블리스트의 키를 우선하여 정렬</summary>
		public static void SortingDoubleList(Types.DoubleList dList, ref System.Collections.IList keyList)
		{
			for(int i=0; i<dList.Count; i++)
			{
				for(int j=dList.Count-1; j>=i+1; j--)
				{
					double n     = (double)dList[j];
					double n_    = (double)dList[j - 1];
					object keyO  = keyList[j];
					object key_O = keyList[j - 1];

					if (n < n_)
					{
						dList[j]           = n_;
						dList[j - 1]       = n;
						keyList[j]         = key_O;
						keyList[j - 1]     = keyO;
					}
				}
			}
		}

		/// <summary> 더블리스트의 키를 우선하여 역순정렬</summary>
		public static void ReverseSortingDoubleList(Types.DoubleList dList, ref System.Collections.IList keyList)
		{
			for(int i=0; i<dList.Count; i++)
			{
				for(int j=dList.Count-1; j>=i+1; j--)
				{
					double n     = (double)dList[j];
					double n_    = (double)dList[j - 1];
					object keyO  = keyList[j];
					object key_O = keyList[j - 1];

					if (n > n_)
					{
						dList[j]           = n_;
						dList[j - 1]       = n;
						keyList[j]         = key_O;
						keyList[j - 1]     = keyO;
					}
				}
			}
		}
		#endregion
	}
}
