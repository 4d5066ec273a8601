/*
 * Stores four thickness values for the elements in lstObj; the copy constructor allocates a new
 * four-entry array and copies into it, so the copy's values can change without touching the
 * source.
 */
namespace Norbevia.DataBase.Std
{
    public class ElemThickNess : StdObject
    {
        public ElemThickNess()
            : base()
        {
            lstObj = new StdObjectList();
            ArThikNess = new double[4];
        }

        public ElemThickNess(ElemThickNess data)
            : base(data)
        {
            lstObj = new StdObjectList(data.lstObj);
            ArThikNess = new double[4];
            // Only the first four entries are copied, and the source array must have at least
            // four.
            for (int i = 0; i < 4; i++)
            {
                ArThikNess[i] = data.ArThikNess[i];
            }
        }
        
        private double[] _ArThikNess;
        public double[] ArThikNess
        {
            get { return _ArThikNess; }
            set { _ArThikNess = value; }
        }

        private StdObjectList _lstObj;
        public StdObjectList lstObj
        {
            get { return _lstObj; }
            set { _lstObj = value; }
        }
    }
}
