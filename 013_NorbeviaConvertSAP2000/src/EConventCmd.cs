/*
 * Numbers the conversion commands from None at 0 to JointPattenAssin at 28. Only None has an
 * explicit value, so each later member takes the next integer. Inserting or reordering a member
 * shifts every value after it, along with the trailing numbers noted beside them.
 */
using System;

namespace Norbevia.Convert.SAP2000
{
    public enum EConventCmd
    {
        None          	    =   0,
        Unit,		
        GridLine,          		
	    Node,		            // 3	
	    FrameConnect,       	// 4		
	    AreaConnect,         	// 5
	    MatlGeneral,		// 6
	    MatlMechnical,	
	    MatlSteel,	
        MatlConc,      		// 9
	    FrameSect,       		// 10 
	    FrameSectAssign,	
	    AreaSect,	
        AreaSectAssign,		// 13 
        AreaOffSetAssign,   // 14

	    Constraint,		
	    RigidLinkGeneral,	
	    RigidLinkProp,		
        RigidConnect,		// 18
        RigidAssign,   		// 19

	    LoadCase,		    // 20
	    PointLoad,		
	    BeamPointLoad,  	
        BeamLineLoad,		// 23
	    AreaGravityLoad,	   
        AreaUniformLoad,	// 25
        AreaUniformToFrameLoad,
        AreaPressureLoad,   // 27
        JointPattenAssin,   // 28
    }
}
