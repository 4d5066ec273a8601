/*
 * Solves a square linear system A·x = b by splitting A into a lower factor that holds the pivots
 * and an upper factor with a unit diagonal, then running forward and back substitution. Before
 * factoring, the rows of the matrix and the right-hand side are reordered together to put nonzero
 * values on the diagonal. Rows are swapped again during factoring when a pivot falls below 1e-10.
 * All working arrays are ThreadStatic fields, so each thread has its own set. N must be set before
 * any helper runs, because every helper loops up to N.
 */
using System;
namespace BELSAZO.Common.Matrix
{

    /// <summary>
    /// Doolittle LU decomposition
    /// This class implements several math algorithms.
    /// </summary>
    public class LUDecomposition
    {
        const double tolerance = 1.0E-10;
        [ThreadStatic]
        static double[,] A = null;
        [ThreadStatic]
        static double[] X = null;
        [ThreadStatic]
        static double[] B = null;
        [ThreadStatic]
        static double[,] Lower = null;
        [ThreadStatic]
        static double[,] Upper = null;
        [ThreadStatic]
        static double[] Y = null;
        [ThreadStatic]
        static int N = 0;

        public LUDecomposition()
        {

        }

        /// <summary>
        /// To solve the given linear equation using LU decomposition
        /// </summary>
        /// <param name="matrix">Matrix contains variable coefficients</param>
        /// <param name="rhs">Right hand size vector</param>
        /// <returns>The solved values, array</returns>
        public static double[] SolveEquation(double[,] matrix, double[] rhs)
        {
            int numberOfVaribles = matrix.GetLength(1);
            int numberOfEquations = matrix.GetLength(0);

            if (numberOfVaribles != numberOfEquations)
            {
                throw new Exception("Error on solving matrix by LU decompodition!\nThe number of variables does not equal the number of equations.");
            }
            if (numberOfVaribles != rhs.Length)
            {
                throw new Exception("Error on solving matrix by LU decompodition!\nThe sizes of matrix and vector does not match each other.");
            }


            // N is set first because MakePositiveDefiniteMatrix and SwapRows read it as the row
            // length.
            N = numberOfVaribles;
            A = new double[N, N];
            B = new double[N];
            // Leaves reordered copies in A and B; the factoring below works only on those.
            MakePositiveDefiniteMatrix(matrix, rhs);
            X = new double[N];

            Lower = new double[N, N];
            Upper = new double[N, N];
            Y = new double[N];

            for (int i = 0; i < N; i++)
            {
                // A near-zero pivot swaps each later row into row i in turn and computes the row
                // again; rows from i on are not used yet, so the rows above stay valid.
                for (int r = i; r < N && (r == i || Math.Abs(Lower[i, i]) < tolerance); r++)
                {
                    // With r equal to i this swaps row i with itself, so the first pass computes
                    // the row as it stands.
                    SwapRows(A, B, i, r);
                    // Columns must run upward: Upper[i, j] for j past i divides by Lower[i, i],
                    // which this same pass sets when j equals i.
                    for (int j = 0; j < N; j++)
                    {
                        Upper[i, j] = UPPER(i, j);
                        Lower[i, j] = LOW(i, j); ;
                    }
                }
                // When no row gives a pivot of 1e-10 or more the matrix is singular; the
                // substitution would divide by zero, so the solve stops here.
                if (Math.Abs(Upper[i, i]) < tolerance || Math.Abs(Lower[i, i]) < tolerance)
                {
                    throw new Exception("Error on solving matrix by LU decompodition!\nThe diagonal of decomposed matrix equals zero.");
                }
            }
            ForwardSubstitution();
            BackSubstitution();

            // A copy is returned because X is reused by the next call on this thread.
            return (double[])X.Clone();
        }

        private static void MakePositiveDefiniteMatrix(double[,] matrix, double[] rhs)
        {
            double[,] originM = (double[,])matrix.Clone();
            double[] originVec = (double[])rhs.Clone();
            // Makes up to N attempts: each pass checks every diagonal entry, and a failed pass
            // rotates the original rows before the next one.
            for (int i = 0; i < N; i++)
            {
                bool isNotZero = true;
                for (int j = 0; j < N; j++)
                {
                    if (Math.Abs(matrix[j, j]) < tolerance)
                    {
                        isNotZero = false;
                        for (int row = 0; row < N; row++)
                        {
                            if (Math.Abs(matrix[row, j]) > tolerance)
                            {
                                // Swapping rows row and j puts old matrix[j, row] on diagonal
                                // position row and old matrix[row, j] on position j. For a row
                                // above j the first value must be nonzero too, or the swap would
                                // empty a diagonal already checked.
                                if (row < j)
                                {
                                    if (Math.Abs(matrix[j, row]) > tolerance)
                                    {
                                        isNotZero = true;
                                        SwapRows(matrix, rhs, row, j);
                                        break;
                                    }
                                }
                                else
                                {
                                    isNotZero = true;
                                    SwapRows(matrix, rhs, row, j);
                                    break;
                                }
                            }
                        }
                    }
                    if (!isNotZero)
                    {
                        // Rotates the original rows up by one: for r0 r1 r2, swapping 0 with 2
                        // gives r2 r1 r0, and then swapping 0 with 1 gives r1 r2 r0. Each rotation
                        // builds on the previous attempt's order.
                        SwapRows(originM, originVec, 0, N - 1);
                        for (int k = 0; k < N - 2; k++)
                        {
                            SwapRows(originM, originVec, k, k + 1);
                        }
                        matrix = (double[,])originM.Clone();
                        rhs = (double[])originVec.Clone();
                        break;
                    }
                }
                if (isNotZero)
                    break;
            }
            // If every attempt fails, A holds the last rotated order and the pivot check in
            // SolveEquation decides.
            A = (double[,])matrix.Clone();
            B = (double[])rhs.Clone();
        }

        private static void SwapRows(double[,] matrix, double[] rhs, int iFrom, int iTo)
        {
            // Swaps the matching rhs entries too, so the reordered system has the same solution.
            double temp = 0;
            for (int i = 0; i < N; i++)
            {
                temp = matrix[iTo, i];
                matrix[iTo, i] = matrix[iFrom, i];
                matrix[iFrom, i] = temp;
            }
            temp = rhs[iTo];
            rhs[iTo] = rhs[iFrom];
            rhs[iFrom] = temp;
        }

        /// <summary>
        /// Upper entry: 1 on the diagonal, 0 below it, otherwise A[i, j] minus the products from
        /// earlier rows, divided by Lower[i, i]. For A = [[2, 1], [4, 3]], Upper[0, 1] = 1 / 2 =
        /// 0.5.
        /// </summary>
        private static double UPPER(int i, int j)
        {
            if (i == j)
                return 1;
            if (i > j)
                return 0;
            if (i == 0)
                return A[i, j] / A[i, i];
            double sum = 0;
            for (int k = 0; k < i; k++)
                sum = sum + Lower[i, k] * Upper[k, j];

            return (A[i, j] - sum) / Lower[i, i];
        }

        /// <summary>
        /// Arguments arrive as (row, column). Column 0 takes A's value, entries right of the
        /// diagonal are 0, and the rest subtract Lower·Upper products over earlier columns. In the
        /// example, Lower[1, 0] = 4 and Lower[1, 1] = 3 − 4·0.5 = 1.
        /// </summary>
        private static double LOW(int j, int i)
        {
            if (i == 0)
                return A[j, i];
            if (i > j)
                return 0;
            double sum;
            if (j == i)
            {
                sum = 0;
                for (int k = 0; k < i; k++)
                    sum = sum + Lower[i, k] * Upper[k, i];
                return A[i, i] - sum;
            }
            sum = 0;
            for (int k = 0; k < i; k++)
                sum = sum + Lower[j, k] * Upper[k, i];
            return A[j, i] - sum;
        }

        /// <summary>
        /// To implement forward substitution
        /// </summary>
        private static void ForwardSubstitution()
        {
            // Solves Lower·Y = B from the top row down, each row using the Y values already found.
            for (int i = 0; i < N; i++)
            {
                double sum = 0;
                if (i == 0)
                    Y[0] = B[0] / Lower[0, 0];
                else
                {
                    for (int k = 0; k < i; k++)
                        sum = sum + Lower[i, k] * Y[k];
                    Y[i] = (B[i] - sum) / Lower[i, i];
                }
            }
        }

        /// <summary>
        /// To implement backward substitution
        /// </summary>
        private static void BackSubstitution()
        {
            // Solves Upper·X = Y from the bottom up over columns i + 1 to N − 1, dividing by a
            // diagonal of 1. With B = [3, 7] in the example, Y = [1.5, 1] and X = [1, 1].
            for (int i = N - 1; i >= 0; i--)
            {
                if (i == (N - 1))
                    X[i] = Y[i] / Upper[i, i];
                else
                {
                    double sum = 0;
                    for (int k = i; k < (N - 1); k++)
                        sum = sum + Upper[i, k + 1] * X[k + 1];
                    X[i] = (Y[i] - sum) / Upper[i, i];
                }
            }
        }


    }
}
