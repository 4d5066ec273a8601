/*
 * Lists the kinds of records an ETABS conversion can deal with: units, stories, grid, geometry,
 * materials, sections and their assignments, constraints, rigid links, load cases and loads, with
 * None first.
 */
using System;

namespace Norbevia.Convert.Etabs
{
    public enum EConventCmd
    {
        None,
        Unit,
        Story,
        GridLine,
        Node,
        FrameConnect,
        AreaConnect,
        MatlGeneral,
        MatlMechnical,
        MatlSteel,
        MatlConc,
        FrameSect,
        FrameSectAssign,
        AreaSect,
        AreaSectAssign,
        AreaOffSetAssign,
        Constraint,
        RigidLinkGeneral,
        RigidLinkProp,
        RigidConnect,
        RigidAssign,
        LoadCase,
        PointLoad,
        BeamLoad,
        AreaLoad,
    }
}
