/*
 * A 4×4 matrix of doubles named by row and column, used with row vectors: a point becomes (x, y,
 * z, 1)·M. Translation therefore sits in _41.._43, and the product A*B applies A first, then B. A
 * default value is all zeros, so each Matrix* method resets it with Identity before filling in
 * rotation, scaling, translation or an inverse. Vec3TransformCoord applies a matrix to a point
 * with a divide by w, and the operators give element-wise and matrix arithmetic.
 */
namespace BELSAZO.Common
{
	using System;
    using BELSAZO.Common.Geometry3D;
	
	/// <summary>
	/// D3DXMATRIX¸¦ žûÀÚ
	/// </summary>
	public struct Matrix16
	{
        /// <summary>
        /// Absolute tolerance of 1e-6; MatrixInvert uses its own 1e-3 limit instead.
        /// </summary>
        public const double tolerance = 1.0E-06;
		/// <summary>
		/// A followed by row then column; each field is exposed through the _rc property with the
		/// same indices.
		/// </summary>
		private double A11;
		private double A21;
		private double A31;
		private double A41;
		
		private double A12;
		private double A22;
		private double A32;
		private double A42;
		
		private double A13;
		private double A23;
		private double A33;
		private double A43;
		
		private double A14;
		private double A24;
		private double A34;
		private double A44;

		public double _11{get{return A11;}set{A11 = value;}}
		public double _21{get{return A21;}set{A21 = value;}}
		public double _31{get{return A31;}set{A31 = value;}}
		public double _41{get{return A41;}set{A41 = value;}}

		public double _12{get{return A12;}set{A12 = value;}}
		public double _22{get{return A22;}set{A22 = value;}}
		public double _32{get{return A32;}set{A32 = value;}}
		public double _42{get{return A42;}set{A42 = value;}}

		public double _13{get{return A13;}set{A13 = value;}}
		public double _23{get{return A23;}set{A23 = value;}}
		public double _33{get{return A33;}set{A33 = value;}}
		public double _43{get{return A43;}set{A43 = value;}}

		public double _14{get{return A14;}set{A14 = value;}}
		public double _24{get{return A24;}set{A24 = value;}}
		public double _34{get{return A34;}set{A34 = value;}}
		public double _44{get{return A44;}set{A44 = value;}}

		/// <summary>
		/// Needed because new Matrix16() is all zeros, which sends every point to the origin with a
		/// zero w in Vec3TransformCoord.
		/// </summary>
		public void Identity()
		{
			A11 = 1; A12 = 0; A13 = 0; A14 = 0;
			A21 = 0; A22 = 1; A23 = 0; A24 = 0;
			A31 = 0; A32 = 0; A33 = 1; A34 = 0;
			A41 = 0; A42 = 0; A43 = 0; A44 = 1;
		}

		/// <summary>
		/// The column getters and setters cover only the upper 3×3, where rotation and scaling axes
		/// live, and leave the fourth row and column alone.
		/// </summary>
		public Vector GetColumn1st()
		{
			return new Vector(A11, A21, A31);
		}
		
		public Vector GetColumn2nd()
		{
			return new Vector( A12, A22, A32);
		}
		
		public Vector GetColumn3rd()
		{
			return new Vector(A13, A23, A33);
		}

		/// <summary>
		/// Only three entries change, so call Identity first when building a fresh matrix from
		/// three axes.
		/// </summary>
		public void SetColumn1st(Vector vector)
		{
			this._11 = vector.x;
			this._21 = vector.y;
			this._31 = vector.z;
		}

		public void SetColumn2nd(Vector vector)
		{
			this._12 = vector.x;
			this._22 = vector.y;
			this._32 = vector.z;
		}

		public void SetColumn3rd(Vector vector)
		{
			this._13 = vector.x;
			this._23 = vector.y;
			this._33 = vector.z;
		}

		/// <summary>
		/// A positive angle turns +Y toward +Z: for π/2, (0,1,0) maps to (0, cos, sin) = (0,0,1).
		/// </summary>
		public void MatrixRotationX(double radian)
		{
			this.Identity();
			this.A22 = Math.Cos(radian);
			this.A23 = Math.Sin(radian);
			this.A32 = -Math.Sin(radian);
			this.A33 = Math.Cos(radian);
		}

		/// <summary>
		/// A positive angle turns +Z toward +X: for π/2, (0,0,1) maps to (A31, 0, A33) = (1,0,0).
		/// </summary>
		public void MatrixRotationY(double radian)
		{
			this.Identity();
			this.A11 = Math.Cos(radian);
			this.A13 = - Math.Sin(radian);
			this.A31 = Math.Sin(radian);
			this.A33 = Math.Cos(radian);
		}

		/// <summary>
		/// A positive angle turns +X toward +Y: for π/2, (1,0,0) maps to (cos, sin, 0) = (0,1,0).
		/// </summary>
		public void MatrixRotationZ(double radian)
		{
			this.Identity();
			this.A11 = Math.Cos(radian);
			this.A12 = Math.Sin(radian);
			this.A21 = - Math.Sin(radian);
			this.A22 = Math.Cos(radian);
		}
        /// <summary>
        /// Rotation by Angle radians about the axis V through the origin, using the axis–angle
        /// formula laid out for row vectors. With V = (0,0,1), the entries reduce to exactly those
        /// of MatrixRotationZ.
        /// </summary>
        public void MatrixRotationAxis(Vector V, double Angle)
        {
            this.Identity();

            // A zero axis has no direction, so the identity set above is kept.
            if (V.Equals(new Vector(0, 0, 0)))
                return;

            //ŸÖœÊ º¯È¯
            V = V.Normalize;

            double sinAngle;
            double cosAngle;
            double oneMinusCosAngle;
            double v11, v12, v13;
            sinAngle = Math.Sin(Angle);
            cosAngle = Math.Cos(Angle);
            oneMinusCosAngle = 1.0f - cosAngle;

            v11 = V.x;
            v12 = V.y;
            v13 = V.z;
            //matrix value setting
            this.A11 = oneMinusCosAngle * v11 * v11 + cosAngle;
            // Each off-diagonal entry adds a symmetric (1 − cos)·vi·vj part and a sin part whose
            // sign flips across the diagonal. Swapping those signs would rotate the other way.
            this.A12 = oneMinusCosAngle * v12 * v11 + sinAngle * v13;
            this.A13 = oneMinusCosAngle * v13 * v11 - sinAngle * v12;
            this.A14 = 0;

            this.A21 = oneMinusCosAngle * v11 * v12 - sinAngle * v13;
            this.A22 = oneMinusCosAngle * v12 * v12 + cosAngle;
            this.A23 = oneMinusCosAngle * v13 * v12 + sinAngle * v11;
            this.A24 = 0;

            this.A31 = oneMinusCosAngle * v11 * v13 + sinAngle * v12;
            this.A32 = oneMinusCosAngle * v12 * v13 - sinAngle * v11;
            this.A33 = oneMinusCosAngle * v13 * v13 + cosAngle;
            this.A34 = 0;

            // The fourth row and column stay those of the identity, so there is no translation.
            this.A41 = 0.0f;
            this.A42 = 0.0f;
            this.A43 = 0.0f;
            this.A44 = 1.0f;
        }

		/// <summary>
		/// Writes the inverse of a into this and returns true for affine input; on false, this is
		/// left as the identity. The 3×3 is inverted as adjugate over determinant, and the
		/// translation row becomes −t·R⁻¹. Example: MatrixTranslate(2,3,4) gives det 1, an identity
		/// 3×3 and translation (−2,−3,−4).
		/// </summary>
		public bool MatrixInvert(Matrix16 a)
		{
			this.Identity();
			// These checks accept only _44 near 1 and _14, _24, _34 near 0, so a matrix with a
			// projective part is refused.
			if (Math.Abs(a._44 - 1.0f) > 1.0E-3f)
			{
				return false;
			}

			if (Math.Abs(a._14) > 1.0E-3f || Math.Abs(a._24) > 1.0E-3f || Math.Abs(a._34) > 1.0E-3f)
			{
				return false;
			}

			double det_1;

			// Determinant of the upper 3×3, expanded along its first row. The caller must supply a
			// matrix where it is nonzero, since the return value reflects only the affine checks.
			double det = a._11 * (a._22 * a._33 - a._23 * a._32) - a._12 * (a._21 * a._33 - a._23 * a._31) + a._13 * (a._21 * a._32 - a._22 * a._31);

			det_1 = 1 / det;
			this.A11 = (a._22 * a._33 - a._23 * a._32) * det_1;
			this.A12 = -(a._12 * a._33 - a._13 * a._32) * det_1;
			this.A13 = (a._12 * a._23 - a._13 * a._22) * det_1;

			this.A21 = -(a._21 * a._33 - a._23 * a._31) * det_1;
			this.A22 = (a._11 * a._33 - a._13 * a._31) * det_1;
			this.A23 = -(a._11 * a._23 - a._13 * a._21) * det_1;

			this.A31 = (a._21 * a._32 - a._22 * a._31) * det_1;
			this.A32 = -(a._11 * a._32 - a._12 * a._31) * det_1;
			this.A33 = (a._11 * a._22 - a._12 * a._21) * det_1;

			// These lines read the inverse entries just written, so they must stay after the 3×3
			// block.
			this.A41 = -(a._41 * A11 + a._42 * A21 + a._43 * A31);
			this.A42 = -(a._41 * A12 + a._42 * A22 + a._43 * A32);
			this.A43 = -(a._41 * A13 + a._42 * A23 + a._43 * A33);

			this.A44 = 1.0f;

			return true;
		}

		/// <summary>
		/// Multiplies (x, y, z, 1) by M and divides by the resulting w, which is 1 for an affine
		/// matrix. Example: MatrixTranslate(1,2,3) maps (1,1,1) to (2,3,4).
		/// </summary>
		public static Point3D Vec3TransformCoord(Point3D V, Matrix16 M)
		{
			Point3D gResult = new Point3D();
			double gD = 1;
			gResult.x = V.x * M._11 + V.y * M._21 + V.z * M._31 + gD * M._41;
			gResult.y = V.x * M._12 + V.y * M._22 + V.z * M._32 + gD * M._42;
			gResult.z = V.x * M._13 + V.y * M._23 + V.z * M._33 + gD * M._43;
			gD = V.x * M._14 + V.y * M._24 + V.z * M._34 + gD * M._44;
			// 1 / -gD * -x equals x / gD; a zero w gives non-finite coordinates.
			gResult.x = 1 / -gD * -gResult.x;
			gResult.y = 1 / -gD * -gResult.y;
			gResult.z = 1 / -gD * -gResult.z;
			return gResult;
		}

        /// <summary>
        /// Multiply a matrix by a scale.
        /// </summary>
        /// <param name="mat1">The matrix.</param>
        /// <param name="scale">The scale.</param>
        /// <returns>The resulting matrix.</returns>
        public static Matrix16 operator *(Matrix16 mat1, double scale)
        {
            // _44 is scaled too. Vec3TransformCoord divides that w back out, so M*s moves points
            // as M does for any nonzero s, while MatrixInvert refuses it unless s is near 1.
            return new Matrix16
            {
                _11 = mat1._11 * scale,
                _12 = mat1._12 * scale,
                _13 = mat1._13 * scale,
                _14 = mat1._14 * scale,
                _21 = mat1._21 * scale,
                _22 = mat1._22 * scale,
                _23 = mat1._23 * scale,
                _24 = mat1._24 * scale,
                _31 = mat1._31 * scale,
                _32 = mat1._32 * scale,
                _33 = mat1._33 * scale,
                _34 = mat1._34 * scale,
                _41 = mat1._41 * scale,
                _42 = mat1._42 * scale,
                _43 = mat1._43 * scale,
                _44 = mat1._44 * scale,
            };
        }

        /// <summary>
        /// Divide a matrix by a scale.
        /// </summary>
        /// <param name="mat1">The matrix.</param>
        /// <param name="scale">The scale.</param>
        /// <returns>The resulting matrix.</returns>
        public static Matrix16 operator /(Matrix16 mat1, double scale)
        {
            return new Matrix16 
            {
                _11 = mat1._11 / scale,
                _12 = mat1._12 / scale,
                _13 = mat1._13 / scale,
                _14 = mat1._14 / scale,
                _21 = mat1._21 / scale,
                _22 = mat1._22 / scale,
                _23 = mat1._23 / scale,
                _24 = mat1._24 / scale,
                _31 = mat1._31 / scale,
                _32 = mat1._32 / scale,
                _33 = mat1._33 / scale,
                _34 = mat1._34 / scale,
                _41 = mat1._41 / scale,
                _42 = mat1._42 / scale,
                _43 = mat1._43 / scale,
                _44 = mat1._44 / scale,
            };
        }

        /// <summary>
        /// Returns the sum of two matrices.
        /// </summary>
        /// <param name="mat1">Source matrix.</param>
        /// <param name="mat2">Source matrix.</param>
        /// <returns>The summed matrix.</returns>
        public static Matrix16 operator +(Matrix16 mat1, Matrix16 mat2)
        {
            // Element-wise sum, including _44, so two affine matrices add to _44 = 2, which
            // MatrixInvert refuses.
            return new Matrix16 
            {
                _11 = mat1._11 + mat2._11,
                _12 = mat1._12 + mat2._12,
                _13 = mat1._13 + mat2._13,
                _14 = mat1._14 + mat2._14,
                _21 = mat1._21 + mat2._21,
                _22 = mat1._22 + mat2._22,
                _23 = mat1._23 + mat2._23,
                _24 = mat1._24 + mat2._24,
                _31 = mat1._31 + mat2._31,
                _32 = mat1._32 + mat2._32,
                _33 = mat1._33 + mat2._33,
                _34 = mat1._34 + mat2._34,
                _41 = mat1._41 + mat2._41,
                _42 = mat1._42 + mat2._42,
                _43 = mat1._43 + mat2._43,
                _44 = mat1._44 + mat2._44,
            };
        }

        /// <summary>
        /// Returns the difference between two matrices.
        /// </summary>
        /// <param name="mat1">Source matrix.</param>
        /// <param name="mat2">Source matrix.</param>
        /// <returns>The difference between the two source matrices.</returns>
        public static Matrix16 operator -(Matrix16 mat1, Matrix16 mat2)
        {
            return new Matrix16
            {
                _11 = mat1._11 - mat2._11,
                _12 = mat1._12 - mat2._12,
                _13 = mat1._13 - mat2._13,
                _14 = mat1._14 - mat2._14,
                _21 = mat1._21 - mat2._21,
                _22 = mat1._22 - mat2._22,
                _23 = mat1._23 - mat2._23,
                _24 = mat1._24 - mat2._24,
                _31 = mat1._31 - mat2._31,
                _32 = mat1._32 - mat2._32,
                _33 = mat1._33 - mat2._33,
                _34 = mat1._34 - mat2._34,
                _41 = mat1._41 - mat2._41,
                _42 = mat1._42 - mat2._42,
                _43 = mat1._43 - mat2._43,
                _44 = mat1._44 - mat2._44,
            };
        }

	/// <summary>
	/// Multiply two matrices.
	/// </summary>
	/// <param name="mat1">Source matrix.</param>
	/// <param name="mat2">Source matrix.</param>
	/// <returns>The result of the multiplication.</returns>
	public static Matrix16 operator *(Matrix16 mat1, Matrix16 mat2)
	{
        // Each entry is row i of mat1 dotted with column j of mat2. Example: MatrixRotationZ(π/2)
        // * MatrixTranslate(1,0,0) maps (1,0,0) to (0,1,0), then to (1,1,0).
        return new Matrix16
        {

            _11 = (mat1._11 * mat2._11) + (mat1._12 * mat2._21) + (mat1._13 * mat2._31) + (mat1._14 * mat2._41),

            _12 = (mat1._11 * mat2._12) + (mat1._12 * mat2._22) + (mat1._13 * mat2._32) + (mat1._14 * mat2._42),

            _13 = (mat1._11 * mat2._13) + (mat1._12 * mat2._23) + (mat1._13 * mat2._33) + (mat1._14 * mat2._43),

            _14 = (mat1._11 * mat2._14) + (mat1._12 * mat2._24) + (mat1._13 * mat2._34) + (mat1._14 * mat2._44),

            // Second row
            _21 = (mat1._21 * mat2._11) + (mat1._22 * mat2._21) + (mat1._23 * mat2._31) + (mat1._24 * mat2._41),

            _22 = (mat1._21 * mat2._12) + (mat1._22 * mat2._22) + (mat1._23 * mat2._32) + (mat1._24 * mat2._42),

            _23 = (mat1._21 * mat2._13) + (mat1._22 * mat2._23) + (mat1._23 * mat2._33) + (mat1._24 * mat2._43),

            _24 = (mat1._21 * mat2._14) + (mat1._22 * mat2._24) + (mat1._23 * mat2._34) + (mat1._24 * mat2._44),

            // Third row
            _31 = (mat1._31 * mat2._11) + (mat1._32 * mat2._21) + (mat1._33 * mat2._31) + (mat1._34 * mat2._41),

            _32 = (mat1._31 * mat2._12) + (mat1._32 * mat2._22) + (mat1._33 * mat2._32) + (mat1._34 * mat2._42),

            _33 = (mat1._31 * mat2._13) + (mat1._32 * mat2._23) + (mat1._33 * mat2._33) + (mat1._34 * mat2._43),

            _34 = (mat1._31 * mat2._14) + (mat1._32 * mat2._24) + (mat1._33 * mat2._34) + (mat1._34 * mat2._44),

            // Fourth row
            _41 = (mat1._41 * mat2._11) + (mat1._42 * mat2._21) + (mat1._43 * mat2._31) + (mat1._44 * mat2._41),

            _42 = (mat1._41 * mat2._12) + (mat1._42 * mat2._22) + (mat1._43 * mat2._32) + (mat1._44 * mat2._42),

            _43 = (mat1._41 * mat2._13) + (mat1._42 * mat2._23) + (mat1._43 * mat2._33) + (mat1._44 * mat2._43),

            _44 = (mat1._41 * mat2._14) + (mat1._42 * mat2._24) + (mat1._43 * mat2._34) + (mat1._44 * mat2._44)
        };
	}

        /// <summary>
        /// Negates the entries inside a matrix.
        /// </summary>
        /// <param name="mat1">The matrix.</param>
        /// <returns>The resulting matrix.</returns>
        public static Matrix16 operator -(Matrix16 mat1)
        {
            Matrix16 result = new Matrix16
            {
                _11 = -mat1._11,
                _12 = -mat1._12,
                _13 = -mat1._13,
                _14 = -mat1._14,

                _21 = -mat1._21,
                _22 = -mat1._22,
                _23 = -mat1._23,
                _24 = -mat1._24,

                _31 = -mat1._31,
                _32 = -mat1._32,
                _33 = -mat1._33,
                _34 = -mat1._34,

                _41 = -mat1._41,
                _42 = -mat1._42,
                _43 = -mat1._43,
                _44 = -mat1._44,
            };

            return result;
        }

        /// <summary>
        /// Resets this, sets the diagonal and returns a copy of the struct, so the call changes the
        /// variable it is made on and also yields the matrix.
        /// </summary>
        public Matrix16 MatrixScaling(double scaleX, double scaleY, double scaleZ)
        {
            this.Identity();

            _11 = scaleX;
            _22 = scaleY;
            _33 = scaleZ;

            return this;
        }

        /// <summary>
        /// The offsets go in the fourth row because points are multiplied as row vectors.
        /// </summary>
        public Matrix16 MatrixTranslate(double translateX, double translateY, double translateZ)
        {
            this.Identity();

            _41 = translateX;
            _42 = translateY;
            _43 = translateZ;

            return this;
        }
    }

}
