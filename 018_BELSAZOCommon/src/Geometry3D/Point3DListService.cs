/*
 * Sorts Point3D objects in place by one coordinate, chosen by the string "X", "Y" or "Z". The
 * order is ascending when Incdirection is true and descending when it is false. The Point3DList
 * overload passes the ArrayList from its PointList property to the ArrayList overload, and the two
 * delegate types match the two overloads.
 */
namespace BELSAZO.Common.Geometry3D
{
    using System;
    using System.Collections;

    /// <summary>
    /// Point3D Ŭ·¡½º°¡ µî·ÏµÈ ArrayList, PointList¸¦ Á¤·ÄÇÏ´Â Å¬·¡½ºÀÌ´Ù.
    /// °ø°³ ÇÔ¼öÀÇ ÀÎÀÚ·Î´Â ArrayList³ª, Point3DList°¡ µé¾î°¡µ¥ ³»ºÎÀûÀ¸·Î´Â ArrayList·Î ClassMapÀ» ÅëÇÑ
    /// »ç¿ëÀÚ Á¤ÀÇ Å¬·¡½º·ÎÀÇ Á¢±Ù ±ÝÁö °Ê¿äÇÏ±â ¶§¹®ÀÌ´Ù.
    /// </summary>
    public class Point3DListService
    {
        /// <summary>
        /// Bubble sort: each outer pass walks from the end down to i + 1, swapping out-of-order
        /// neighbours, so position i gets the smallest or largest remaining value. Strict
        /// comparisons leave equal coordinates in place, and any other Direction string, including
        /// lowercase, swaps nothing. Example, ascending X over [3,1,2]: pass 0 gives [1,3,2], pass
        /// 1 gives [1,2,3].
        /// </summary>
        public void Sort(ArrayList PointList, string Direction, bool Incdirection)
        {
            bool gFlag = true, gTemp, gRetFlag;
            int gSize = PointList.Count;
            Point3D gChild = new Point3D();
            Point3D gChildPrev = new Point3D();

            for (int i = 0; i < gSize; i++)
            {
                for (int j = gSize - 1; j >= (i + 1); j--)
                {
                    gChild = (Point3D)PointList[j];
                    gChildPrev = (Point3D)PointList[j-1];
                    switch (Direction)
                    {
                        case "X":
                            gTemp = Incdirection;
                            if (gTemp == false)
                                gRetFlag = gChild.x > gChildPrev.x;
                            else
                                gRetFlag = gChild.x < gChildPrev.x;

                            // gFlag is always true, so this swaps whenever the comparison above
                            // holds.
                            if(gRetFlag == gFlag)
                            {
                                PointList[j-1] = gChild;
                                PointList[j] = gChildPrev;
                            }
                            break;
                        case "Y":
                            gTemp = Incdirection;
                            if (gTemp == false)
                                gRetFlag = gChild.y > gChildPrev.y;
                            else
                                gRetFlag = gChild.y < gChildPrev.y;

                            if (gRetFlag == gFlag)
                            {
                                PointList[j-1] = gChild;
                                PointList[j] = gChildPrev;
                            }
                            break;
                        case "Z":
                            gTemp = Incdirection;
                            if (gTemp == false)
                                gRetFlag = gChild.z > gChildPrev.z;
                            else
                                gRetFlag = gChild.z < gChildPrev.z;

                            if (gRetFlag == gFlag)
                            {
                                PointList[j-1] = gChild;
                                PointList[j] = gChildPrev;
                            }
                            break;
                    }
                }
            }
        }

        public delegate void SortArrayListDelegate(ArrayList PointList, string direction, bool option);
        /// <summary>
        /// Sorts the ArrayList that PointList returns, in place; the ArrayList created first is
        /// replaced by the assignment.
        /// </summary>
        public void Sort(Point3DList PointList, string Direction, bool Incdirection)
        {
            ArrayList features = new ArrayList();
            features = PointList.PointList;
            this.Sort(features, Direction, Incdirection);
        }
        public delegate void SortPointListDelegate(Point3DList PointList, string direction, bool option);

    }
}
