/*
 * Holds six release flags, an IsStart flag that defaults to true, and the selection of elements
 * they apply to in lstObj. ToString encodes the flags as six characters of 0 and 1. Both
 * constructors go through Initial, so each object gets its own flag array before any values are
 * copied.
 */
namespace Norbevia.DataBase.Std
{
    public class ElemFRLS : StdObject
    {
        public ElemFRLS()
        {
            Initial();
        }

        public ElemFRLS(ElemFRLS data)
            : base(data)
        {
            Initial();

            lstObj = new StdObjectList(data.lstObj);

            // Copies values into the array Initial just created, so the copy never shares a flag
            // array with its source; the source must hold at least six flags.
            for (int i = 0; i < 6; i++)
            {
                IsRelease[i] = data.IsRelease[i];
            }
            IsStart = data.IsStart;
        }

        public void Initial()
        {
            IsStart = true;
            IsRelease = new bool[6];

            lstObj = new StdObjectList();

            for (int i = 0; i < 6; i++)
            {
                IsRelease[i] = false;
            }
        }

        /// <summary>
        /// Compares only the six flags, ignoring IsStart, the element list and the ID.
        /// </summary>
        public bool IsReleaseSame(ElemFRLS data)
        {
            for (int i = 0; i < 6; i++)
            {
                if (this.IsRelease[i] != data.IsRelease[i]) return false;
            }

            return true;
        }

        public override string ToString()
        {
            string strRet = "";
            // Index 0 becomes the first character: releases at indexes 0 and 4 give "100010".
            for (int i = 0; i < 6; i++)
            {
                if (!IsRelease[i]) strRet += "0";
                else strRet += "1";
            }

            return strRet;
        }

        private bool[] _IsRelease;
        public bool[] IsRelease
        {
            get { return _IsRelease; }
            set { _IsRelease = value; }
        }

        private bool _IsStart;
        public bool IsStart
        {
            get { return _IsStart; }
            set { _IsStart = value; }
        }

        private StdObjectList _lstObj;
        public StdObjectList lstObj
        {
            get { return _lstObj; }
            set { _lstObj = value; }
        }
    }
}
