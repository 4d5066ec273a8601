/*
 * Describes an opening in a wall element: the element ID, two distances, a height and a width. All
 * are fixed by the constructor and exposed through read-only properties.
 */
namespace Norbevia.DataBase.Jalnodex
{
    public class WallOpening : IJalnodexObject
    {
        #region Private
        int                 _elemID = 0;
        double              _distX  = 0;
        double              _distY  = 0;
        double              _height = 0;
        double              _width  = 0;

        #endregion
        #region Public
        /// <summary>
        /// No setters exist, so a changed opening needs a new object.
        /// </summary>
        public int          ElemID      { get { return _elemID; } }

	    public double       DistXR                  { get { return _distX;      } }   
        public double       DistYR                  { get { return _distY;      } }
        public double       HeightR                 { get { return _height;     } }
        public double       WidthR                  { get { return _width;      } }

        public WallOpening(int elemID, double distX, double distY, double height, double width)
		{
            // ID starts at 0; the element number is kept apart in ElemID.
            ID = 0;
            _elemID = elemID;
            _distX  = distX ;
            _distY  = distY ;
            _height = height;
            _width  = width ;
            this.Status = MemberStatus.Original;
        }
        #endregion

    } // end of class
} // end of namespace
