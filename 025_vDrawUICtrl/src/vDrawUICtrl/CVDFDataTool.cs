/*
 * Converts between the point class, string lists and the loosely typed object values the drawing
 * interface exchanges. A single point becomes a double[3] of X, Y, Z, a point list becomes a
 * double[n,3] array with one row per point, and a string list becomes a string[]; the reverse
 * methods read those same shapes back. The selector uses these to build filter and corner
 * arguments, and the mouse handler uses them to pass click positions.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.VectorObjects;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.ActionUtilities;
using MiviTro.Professional.ActionUtilities.ManagementUtilities;
using MiviTro.Professional.Dialogs;
using MiviTro.Professional.Utilities;
using MiviTro.Serialize;
using MiviTro.FileIO;
using MiviTro.Professional.Constants;
using MiviTro.Professional.Control;
using MiviTro.Geometry.gHatch;
using MiviTro.Generics;
using MiviTro.Professional.vdBuilders;
using MiviTro.Professional.ModelReferenceCheckers;
using MiviTro.Professional.vdBlockControlEditor;
using MiviTro.Render;
using System.Drawing;


namespace vDrawUICtrl
{
    /// <summary>
    /// 数据转换工具类，在坐标点、字符数组与绘图接口使用的object类型之间转换。
    /// </summary>
    public class CVDFDataTool
    {
        /// <summary>
        /// 输入坐标转object
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="z"></param>
        /// <returns></returns>
        public static object PointToObject(double x, double y, double z)
        {
            // Indexes 0, 1 and 2 hold X, Y and Z, the same order ObjectToPoint reads back.
            double[] fTemp = new double[3];
            fTemp[0] = x; fTemp[1] = y; fTemp[2] = z;
            return fTemp;
        }

        /// <summary>
        /// point转object
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static object PointToObject(CVDFPoint pt)
        {
            if (pt == null)
            {
                return null;
            }
            double[] fTemp = new double[3];
            fTemp[0] = pt.Pos_X; fTemp[1] = pt.Pos_Y; fTemp[2] = pt.Pos_Z;
            return fTemp;
        }

        /// <summary>
        /// 定点数组转object，object是vDRaw规定的终极数据交换类型，object obj = new int[,]{{11,22},{200,331}}，is a valid object.
        /// </summary>
        /// <param name="lstPt"></param>
        /// <returns></returns>
        public static object PointsToObject(List<CVDFPoint> lstPt)
        {
            if (lstPt == null)
            {
                return null;
            }
            int nCount = lstPt.Count;
            // An empty list yields a 0×3 array rather than null; only a null list yields null.
            double[,] fTemp = new double[nCount, 3];
            for (int i = 0; i < nCount; i++)
            {
                CVDFPoint pt = lstPt[i];
                fTemp[i, 0] = pt.Pos_X; fTemp[i, 1] = pt.Pos_Y; fTemp[i, 2] = pt.Pos_Z;
            }
            return fTemp;
        }

        /// <summary>
        /// object转point数组
        /// </summary>
        /// <param name="lstPT"></param>
        /// <returns></returns>
        public static List<CVDFPoint> ObjectToPoints(object lstPT)
        {
            List<CVDFPoint> lstPtRet = new List<CVDFPoint>();
            if (lstPT == null)
            {
                return lstPtRet;
            }
            // A non-null argument that is not a double[,] makes this cast throw
            // InvalidCastException.
            double[,] fTemp = (double[,])lstPT;
            // Length counts every element, so dividing by three gives the row count of an n×3
            // array: a 2×3 array has Length 6 and gives 2 points.
            int LenT = fTemp.Length / 3;
            for (int i = 0; i < LenT; i++)
            {
                CVDFPoint pt = new CVDFPoint();
                pt.Pos_X = fTemp[i, 0];
                pt.Pos_Y = fTemp[i, 1];
                pt.Pos_Z = fTemp[i, 2];
                lstPtRet.Add(pt);
            }
            return lstPtRet;
        }

        /// <summary>
        /// 字符数组转object
        /// </summary>
        public static object StringToObject(List<string> arType)
        {
            // Both null and an empty list give null, which MakeSelect passes on as no layer or
            // figure-type restriction.
            if (arType == null || arType.Count < 1)
            {
                return null;
            }
            else
            {
                return arType.ToArray(); ;
            }
        }

        /// <summary>
        /// object转point
        /// </summary>
        /// <param name="Point"></param>
        /// <returns></returns>
        public static void ObjectToPoint(object Point, ref CVDFPoint pt)
        {
            // The point is passed by ref so that a null reference can be replaced with a new
            // instance, which the caller then receives.
            if (pt == null)
            {
                pt = new CVDFPoint();
            }
            if (Point == null)
            {
                pt.Initial();
                return;
            }
            double[] fTemp = Point as double[];
            // A value that is not a double[] or has fewer than three entries leaves pt as it was,
            // whereas a null value resets it; if pt was null on entry, the caller gets the fresh
            // point created above.
            if (fTemp == null || fTemp.Length < 3)
            {
                return;
            }
            pt.Pos_X = fTemp[0]; pt.Pos_Y = fTemp[1]; pt.Pos_Z = fTemp[2];
        }

        /// <summary>
        /// 将交互时获取的坐标点参数转换为字符命令方式接口的坐标点参数。
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static object CmdPtPara(CVDFPoint pt)
        {
            if (pt == null)
            {
                // Without a point, the literal string "USER" is passed in place of coordinates;
                // otherwise the result is the double[3] from PointToObject.
                return "USER";
            }
            return PointToObject(pt);
        }
    }
}
