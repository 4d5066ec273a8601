/*
 * Keeps an ordered list of node numbers; copying builds a new list, so node edits on the copy
 * leave the source unchanged.
 */
using System.Collections.Generic;

namespace Norbevia.DataBase.Std
{
    public class ElemtShellLink : StdObject
    {
        public ElemtShellLink()
            :base()
        {
            ArNodes = new List<int>();
        }

        public ElemtShellLink(ElemtShellLink data)
            : base(data)
        {            
            ArNodes = new List<int>(data.ArNodes);
        }

        private List<int> _ArNodes;
        public List<int> ArNodes
        {
            get { return _ArNodes; }
            set { _ArNodes = value; }
        }
    }
}
