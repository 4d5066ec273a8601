/*
 * Describes a structural node with an ID, a Number, a TSPoint position created at construction and
 * a Supports list of ints.
 */
using System;
using Tekla.Structures.Analysis;
using System.Collections.Generic;
using TSCommon.TSBasePool;
using TSCommon.Geometry3d;

namespace TSCommon.Object
{
    public class Node : ObjectData
    {
        public Node()
        {

            this.Pos = new TSPoint();
            // Six zero entries are preloaded so Supports[0] to Supports[5] can be read or assigned
            // at once; the setter accepts any list, so a replacement may have another length or be
            // null.
            this.supports = new List<int>();
            this.supports.Add(0);
            this.supports.Add(0);
            this.supports.Add(0);
            this.supports.Add(0);
            this.supports.Add(0);
            this.supports.Add(0);

        }

        private List<int> supports;
        public List<int> Supports
        {
            get { return supports; }
            set { supports = value; }
        }
        public TSPoint Pos
        {
            get; set;
        }

        public int ID
        {
            get;
            set;
        }

        public int Number  //in Tekla
        {
            get;
            set;
        }
    }
}
