/*
 * Names a group of objects and keeps its member selection in ObjList, along with a free-form type
 * string; the copy constructor duplicates the selection, so edits to one group's key list do not
 * reach the other.
 */
namespace Norbevia.DataBase.Std
{
    public class ElemGroup : StdObject
    {
        public ElemGroup()
            : base()
        {
            // The default name begins with an underscore, the prefix that
            // StdObjectList.ReadMemblist reads as a group reference.
            strName = "_ELEMENT";
            ObjList = new StdObjectList();
            strType = "";
        }

        public ElemGroup(ElemGroup data)
            : base(data)
        {
            strName = data.strName;
            ObjList = new StdObjectList(data.ObjList);
            strType = data.strType;
        }

        private string _strName;
        public string strName
        {
            get { return _strName; }
            set { _strName = value; }
        }

        private StdObjectList _ObjList;
        public StdObjectList ObjList
        {
            get { return _ObjList; }
            set { _ObjList = value; }
        }
        private string _strType;
        public string strType
        {
            get { return _strType; }
            set { _strType = value; }
        }
    }
}
