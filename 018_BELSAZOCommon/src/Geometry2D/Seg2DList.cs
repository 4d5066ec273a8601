/*
 * Keeps an ordered list of 2D segments whose First, Next, Last and BeforeLast accessors return
 * Seg2D.NullSeg2D() instead of throwing when the list is too short. Rotate and Sort return new
 * lists rather than reordering this one. Outline flattens the segments into their endpoints.
 * AddList and InsertList splice another list in at the end or at a given index.
 */
using System.Collections.Generic;

namespace BELSAZO.Common.Geometry2D
{
    public class Seg2DList : List<Seg2D>
    {
        public Seg2D First
        {
            get
            {
                if (Count > 0)
                    return this[0];
                return Seg2D.NullSeg2D();
            }
        }

        /// <summary>
        /// This is the second element, not a cursor; with fewer than two segments it yields the
        /// null segment.
        /// </summary>
        public Seg2D Next
        {
            get
            {
                if (Count > 1)
                    return this[1];
                return Seg2D.NullSeg2D();
            }
        }

        public Seg2D Last
        {
            get
            {
                if (Count > 0)
                    return this[Count - 1];
                return Seg2D.NullSeg2D();
            }
        }

        /// <summary>
        /// This is the second to last element; a list of one segment yields the null segment, not
        /// that segment.
        /// </summary>
        public Seg2D BeforeLast
        {
            get
            {
                if (Count > 1)
                    return this[Count - 2];
                return Seg2D.NullSeg2D();
            }
        }

        public BELSAZO.Common.Types.Point2D_List Outline
        {
            get
            {
                BELSAZO.Common.Types.Point2D_List ptLST = new BELSAZO.Common.Types.Point2D_List();
                // Each segment contributes its start and then its end, so three segments give six
                // points and a point shared by adjacent segments appears twice.
                for (int i = 0; i < Count; i++)
                {
                    ptLST.Add(this[i].SttPoint);
                    ptLST.Add(this[i].EndPoint);
                }
                return ptLST;
            }
        }

        public Seg2DList()
        {}
        
        public Seg2DList(params Seg2D[] list)
        {
            for (int i = 0; i < list.Length; i++)
                this.Add(list[i]);
        }

        /// <summary>
        /// Elements of the ArrayList that are not Seg2D are skipped, so the result can be shorter
        /// than the input.
        /// </summary>
        public Seg2DList(System.Collections.ArrayList list)
        {
            for (int i = 0; i < list.Count; i++)
                if (list[i] is Seg2D)
                    this.Add((Seg2D)list[i]);
        }

        /// <summary>
        /// Adds each element as it stands; unlike AddList, it does not call Seg2D.Clone on them.
        /// </summary>
        public Seg2DList Clone()
        {
            Seg2DList newLines = new Seg2DList();
            foreach (Seg2D line in this)
                newLines.Add(line);
            return newLines;
        }

        public bool IsValid()
        {
            // An empty list counts as invalid even though no segment fails.
            if (this.Count == 0) return false;
            for (int i = 0; i < this.Count; i++)
                if (!this[i].IsValid())
                    return false;
            return true;
        }

        public void AddList(Seg2DList list)
        {
            if (list == null || list.Count == 0) return;
            for (int i = 0; i < list.Count; i++)
            {
                // Each incoming segment goes through Clone before it is added.
                this.Add(list[i].Clone());
            }
        }

        public void InsertList(int index, Seg2DList lines)
        {
            // Walking backward and inserting each segment at the same index keeps the block in
            // order: inserting [a, b] at 1 into [x, y] gives [x, b, y], then [x, a, b, y].
            for (int i = lines.Count - 1; i >= 0; i--)
            {
                this.Insert(index, lines[i]);
            }
        }

        public void RemoveAll()
        {
            this.Clear();
        }

        public Seg2DList Rotate(Point2D origin, double radian)
        {
            Seg2DList list = new Seg2DList();

            for (int i = 0; i < this.Count; i++)
            {
                list.Add(this[i].Rotate(origin, radian));
            }

            return list;
        }

        public Seg2DList Rotate(double radian)
        {
            // Rotates about the origin (0, 0).
            return Rotate(new Point2D(0, 0), radian);
        }

        public Seg2DList Sort()
        {
            Seg2DList sortedLine = new Seg2DList();

            if (this.Count == 0) return sortedLine;

            // Pairs each segment with its midpoint so that SortDir can order them along the first
            // segment's Direction; the segments are then read back by index in that order.
            BELSAZO.Common.Types.Point2DObjList sl = new BELSAZO.Common.Types.Point2DObjList();
            foreach (Seg2D line in this)
                sl.Add(line.MidPoint, line);
            sl.SortDir(this[0].Direction);
            for (int i = 0; i < this.Count; i++)
                sortedLine.Add((Seg2D)sl.GetObject(i));
            return sortedLine;
        }
        
    }
}
