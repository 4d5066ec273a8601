/*
 * Holds what is needed to draw one circle: a center, a radius, a flag, a boundary point list, and
 * a Line list read as consecutive start/end pairs. Move and the copy constructor build new sets
 * from moved or cloned parts. The Top, Bottom, Left and Right helpers return either all start
 * points or all end points of Line, chosen by comparing only the first pair.
 */
namespace BELSAZO.Common.Geometry3D
{
    public class CircleDrawingSet
    {
        /// <summary>
        /// Stored as pairs: even indexes are start points and odd indexes are end points, which
        /// GetStartPointsInLine and GetEndPointsInLine rely on.
        /// </summary>
        public Point3DList Line;
        public Point3D Center;
        public double Radius;
        public bool IsLine;
        public Point3DList Boundary;

        public CircleDrawingSet()
        {
            Line = new Point3DList();
            Center = new Point3D();
            Radius = 0;
            IsLine = true;

            Boundary = new Point3DList();
        }

        public CircleDrawingSet(CircleDrawingSet arg)
        {
            // Line, Center and Boundary are taken through their Clone methods; Radius and IsLine
            // are plain values.
            Line = arg.Line.Clone();
            Center = arg.Center.Clone();
            Radius = arg.Radius;
            IsLine = arg.IsLine;

            Boundary = arg.Boundary.Clone();
        }

        public CircleDrawingSet Clone()
        {
            return new CircleDrawingSet(this);
        }

        public CircleDrawingSet Move(Vector vector)
        {
            // Builds a fresh set instead of changing this one; Radius and IsLine carry over
            // unchanged.
            CircleDrawingSet clone = new CircleDrawingSet();

            clone.Line = Line.Move(vector);
            clone.Center= Center.Moved(vector,1);

            clone.Boundary = Boundary.Move(vector);

            clone.Radius = Radius;
            clone.IsLine = IsLine;

            return clone;
        }

        public Point3DList GetTopPointsInLine()
        {
            if (Line.Count == 0) return new Point3DList();
            Point3DList pntList;
            // Only the first start point and first end point are compared, and the whole matching
            // list is returned. If the first start has y 5 and the first end has y 2, every start
            // point comes back. On equal y the end points are returned.
            Point3D pnt1 = GetStartPointsInLine().First;
            if (pnt1.y > GetEndPointsInLine().First.y)
                pntList = GetStartPointsInLine();
            else
                pntList = GetEndPointsInLine();
            return pntList.Clone();
        }

        public Point3DList GetBottomPointsInLine()
        {
            if (Line.Count == 0) return new Point3DList();
            Point3DList pntList;
            Point3D pnt1 = GetStartPointsInLine().First;
            // Same test with the comparison flipped; equal y again returns the end points.
            if (pnt1.y < GetEndPointsInLine().First.y)
                pntList = GetStartPointsInLine();
            else
                pntList = GetEndPointsInLine();
            return pntList.Clone();
        }

        public Point3DList GetLeftPointsInLine()
        {
            if (Line.Count == 0) return new Point3DList();
            Point3DList pntList;
            Point3D pnt1 = GetStartPointsInLine().First;
            // The smaller x of the first pair selects its side; equal x falls to the end points.
            if (pnt1.x < GetEndPointsInLine().First.x)
                pntList = GetStartPointsInLine();
            else
                pntList = GetEndPointsInLine();
            return pntList.Clone();
        }

        public Point3DList GetRightPointsInLine()
        {
            if (Line.Count == 0) return new Point3DList();
            Point3DList pntList;
            Point3D pnt1 = GetStartPointsInLine().First;
            if (pnt1.x > GetEndPointsInLine().First.x)
                pntList = GetStartPointsInLine();
            else
                pntList = GetEndPointsInLine();
            return pntList.Clone();
        }
        
        public Point3DList GetStartPointsInLine()
        {
            Point3DList pntList = new Point3DList();
            for (int i = 0; i < Line.Count; i++)
            {
                // Even indexes 0, 2, 4 are the starts of each pair; GetEndPointsInLine takes the
                // odd ones.
                if (i % 2 == 0)
                {
                    pntList.Add(Line[i]);
                }
            }
            return pntList.Clone();
        }
        
        public Point3DList GetEndPointsInLine()
        {
            Point3DList pntList = new Point3DList();
            for (int i = 0; i < Line.Count; i++)
            {
                if (i % 2 == 1)
                {
                    pntList.Add(Line[i]);
                }
            }
            return pntList.Clone();
        }
    }
}
