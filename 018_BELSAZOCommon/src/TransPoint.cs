/*
 * Converts between point types and boxed double arrays. A single point becomes a double[3] of x, y
 * and z, and such arrays are read back into doubles, Point2D or Point3D. Point lists are read from
 * N×2 or N×3 rectangular arrays, Point2D_List is written to an N×3 double[,], and row arrays are
 * flattened into one double[] of x, y, z triples.
 */
using System;
using System.Drawing;
using BELSAZO.Common.Types;
using BELSAZO.Common.Geometry3D;
using BELSAZO.Common.Geometry2D;

namespace BELSAZO.Common
{
	#region Description: TransPoint
	// Function List
	// Double Array ( X, Y, Z ) => VARIANT
	// VARIANT => Double Array ( X, Y, Z ) 
	// BELSAZO.Common.Geometry3D.Point3D => VARIANT
	// VARIANT => BELSAZO.Common.Geometry3D.Point3D
	// BELSAZO.Common.Geometry2D.Point2D => VARIANT
	// VARIANT => BELSAZO.Common.Geometry2D.Point2D
	// BELSAZO.Common.Types.Point2D_List => VARIANT
	// VARIANT => BELSAZO.Common.Types.Point2D_List
	// VARIANT => BELSAZO.Common.Geometry3D.Point3DList
	// DrawingPoint => VARIANT
	#endregion Description

	public class TransPoint
    {
    	#region TransPoint
    	
    	public static object GetPtToObject(double x, double y, double z)
		{
			double[] myNums = new double[3];
			myNums[0] = x;  
			myNums[1] = y;
			myNums[2] = z;  

			return (object)myNums;
		
		}

		public static object GetPtToObject(double x, double y)
		{
            // 2D points get z = 0, so every single-point object holds three entries.
            return GetPtToObject(x, y, 0);
		}

        public static object GetPtToObject(Point3D pt)
		{
            return GetPtToObject(pt.x, pt.y, pt.z);
		}

        public static object GetPtToObject(Point2D pt)
		{
            return GetPtToObject(pt.x, pt.y);
		}

        public static object GetPtToObject(Point pt)
		{
            // The integer X and Y of System.Drawing.Point are widened to double.
            return GetPtToObject(pt.X, pt.Y, 0);
		}

		public static double[] GetObjectToPt(object Point)
		{
			// Point must be an array. foreach unboxes each element as double, so elements of any
			// other type, such as boxed ints, throw InvalidCastException.
			System.Array _point		= Point as System.Array;
			DoubleList _resultPoint = new DoubleList();

			foreach(double v in _point)
			{
				_resultPoint.Add(v, true);
			}
			return _resultPoint.ConvertToDoubleArray();
		}

        public static Point2D GetObjectToPoint2D(object Point)
		{
			double[] tempPoints = GetObjectToPt(Point);
            // Only the first two entries are used. An array shorter than that throws.
            return new Point2D(tempPoints[0], tempPoints[1]);
		}		

        public static Point3D GetObjectToPoint3D(object Point)
		{
			double[] tempPoints = GetObjectToPt(Point);
            // Needs at least three entries.
            return new Point3D(tempPoints[0], tempPoints[1], tempPoints[2]);
		}
		public static Point2D_List GetObjectToPoint2DList(object Point)
		{
            Point2D_List value = new Point2D_List();
			System.Array _point		= Point as System.Array;
			// Rows run along dimension 0, and GetValue(i, 0) needs a two-dimensional array. A flat
			// double[] such as the one GetPtToObject returns throws here.
			int arraySize = _point.GetLength(0);
			for(int i=0; i<arraySize; i++)
			{
				double rx = (double)_point.GetValue(i,0);
				double ry = (double)_point.GetValue(i,1);
				Point2D pt = new Point2D(rx, ry);
				value.Add(pt);
			}
			
			return value;
		}
        public static object GetPoint2DListToObject(Point2D_List PointList)
        {
            // A null or empty list gives null, not an empty array.
            if (PointList == null || PointList.Count == 0)
                return null;
            int lsize = PointList.Count;
            // The N×3 layout with a zero z column is the one GetObjectToPoint3DList reads back.
            double[,] tempValue = new double[lsize, 3];
            for (int i = 0; i < lsize; i++)
            {
                tempValue[i, 0] = PointList[i].x;
                tempValue[i, 1] = PointList[i].y;
                tempValue[i, 2] = 0.0;
            }
            return (object)tempValue; 
        }
		
        public static Point3DList GetObjectToPoint3DList(object Point)
		{
            Point3DList value = new Point3DList();
			System.Array _point		= Point as System.Array;
			int arraySize = _point.GetLength(0);
			for(int i=0; i<arraySize; i++)
			{
				double rx = (double)_point.GetValue(i,0);
				double ry = (double)_point.GetValue(i,1);
				double rz = (double)_point.GetValue(i,2);
                Point3D pt = new Point3D(rx, ry, rz);
				value.Add(pt);
			}
			
			return value;
		}

		public static object GetArrayPt2DToObject(double[,] PtArrays)
		{
			// Only N×2 input is accepted; any other width returns null. The z column is padded
			// with zeros, and the result is flattened by GetArrayPt3DToObject.
			if(PtArrays.GetLength(1) != 2)
				return null;

			int arrSize = PtArrays.GetLength(0);
			double[,]retArrs = new double[arrSize,3];
			for(int i=0; i<arrSize; i++)
			{
				for(int j=0; j<3; j++)
				{
					if(j == 2)
						retArrs[i,j] = 0.0;
					else
						retArrs[i,j] = PtArrays[i,j];
				}
			}
			return GetArrayPt3DToObject(retArrs);
		}

		public static object GetArrayPt3DToObject(double[,] PtArrays)
		{
			int arrSize1 = PtArrays.GetLength(0);
			int arrSize2 = PtArrays.GetLength(1);
			// Each row takes at least three slots. Example: two rows of (x, y, z) flatten to [x0,
			// y0, z0, x1, y1, z1]. With more than three columns every column is kept.
			int rowSize = Math.Max(arrSize2, 3);
			double[] tempValue = new double[arrSize1*rowSize];
			for(int i=0; i<arrSize1; i++)
			{
				for(int j=0; j<arrSize2; j++)
				{
					tempValue[i*rowSize+j] = PtArrays[i,j];
				}
				// With fewer than three columns each row is padded to x, y, z with zeros.
				if(arrSize2 < 3)
				{
					tempValue[i*rowSize+2] = 0.0;
				}
			}
			
			return (object)tempValue; 
		}


    	#endregion TransPoint
    }
}
