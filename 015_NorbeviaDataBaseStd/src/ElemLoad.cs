/*
 * Describes a load on a selection of elements: a load case number, a type string, a direction
 * string, and four distance values paired with four load values by index. Initial sets the
 * defaults and allocates fresh arrays, and the copy constructor runs it before copying, so a copy
 * never shares arrays or key lists with its source.
 */
namespace Norbevia.DataBase.Std
{
    public class ElemLoad : StdObject
    {
        public ElemLoad()
        {
            Initial();
        }

        public ElemLoad(ElemLoad data)
            : base(data)
        {
            Initial();

            this.LoadCase = data.LoadCase;
            this.LoadType = data.LoadType;
            this.LoadDir = data.LoadDir;

            lstObj = new StdObjectList(data.lstObj);

            // Dist[i] pairs with Load[i]; the source arrays need at least four entries, and
            // entries beyond the fourth are not copied.
            for (int i = 0; i < 4; i++)
            {
                Dist[i] = data.Dist[i];
                Load[i] = data.Load[i];
            }
        }

        public void Initial()
        {
            this.LoadCase = 0;
            Dist = new double[4];
            Load = new double[4];

            // Defaults are case 0, type "UNI" and direction "Z", with every distance and load at
            // 0.
            this.LoadType = "UNI";
            LoadDir = "Z";

            lstObj = new StdObjectList();
        }

        private StdObjectList _lstObj;
        public StdObjectList lstObj
        {
            get { return _lstObj; }
            set { _lstObj = value; }
        }

        private string _LoadDir;
        public string LoadDir
        {
            get { return _LoadDir; }
            set { _LoadDir = value; }
        }

        private int _LoadCase;
        public int LoadCase
        {
            get { return _LoadCase; }
            set { _LoadCase = value; }
        }

        private string _LoadType;
        public string LoadType
        {
            get { return _LoadType; }
            set { _LoadType = value; }
        }

        private double[] _Dist;
        public double[] Dist
        {
            get { return _Dist; }
            set { _Dist = value; }
        }

        private double[] _Load;
        public double[] Load
        {
            get { return _Load; }
            set { _Load = value; }
        }
    }
}
