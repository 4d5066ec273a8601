/*
 * Declares shared enumerations: a nine-point section offset grid, cast-unit kinds, combinable
 * update flags and six load directions.
 */
using System;
using System.Windows.Forms;
using Tekla.Structures.Geometry3d;
using TSM = Tekla.Structures.Model;
using TSDO = Tekla.Structures.Model.UI;
using TSA = Tekla.Structures.Analysis;


namespace TSCommon.Object
{
    public enum T_SectOffset
    { 
        /// <summary>
        /// Values run 1 to 9, row by row from top-left, so none is zero.
        /// </summary>
        LEFT_TOP = 1,
        CENTER_TOP,
        RIGHT_TOP,
        LEFT_CENTER,
        CENTER_CENTER,
        RIGHT_CENTER,
        LEFT_BOTTOM,
		CENTER_BOTTOM,
		RIGHT_BOTTOM,
    }

    public enum CastUnitTypeEnum
    {
        PRECAST, // 预制品
        CAST_IN_PLACE // 现浇品
    }

    public enum UPDateEnum
    {
        /// <summary>
        /// Each flag is a distinct power of two, so flags combine by OR; SECT plus MATL gives 6.
        /// </summary>
        UPDATA_NONE = 0,
        UPDATA_NEW = 1,
        UPDATA_SECT = 2,
        UPDATA_MATL = 4,
        UPDATA_RELEASE = 8,
        UPDATA_BETAANGLE = 16,

        // Names the write-back code tests; each is one of the flags above.
        CREATE = UPDATA_NEW,
        SEC = UPDATA_SECT,
        MAT = UPDATA_MATL,
        ROTATION = UPDATA_BETAANGLE,
        /// <summary>
        /// These three share value 8, so testing any one also matches the others.
        /// </summary>
        BARTYPE = UPDATA_RELEASE,
        STARTCONNECT = UPDATA_RELEASE,
        ENDCONNECT = UPDATA_RELEASE
    }

    public enum AnalysisDecomposedLoadDirectionEnum
    {
        /// <summary>
        /// Translations take 1 to 3 and rotations 4 to 6.
        /// </summary>
        X = 1,
        Y = 2,
        Z = 3,
        RX = 4,
        RY = 5,
        RZ = 6
    }
}
