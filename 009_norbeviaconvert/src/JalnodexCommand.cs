/*
 * Holds the command keywords that name record pools. RefRecordService reads every public constant
 * here by reflection, so each one becomes a pool key and a command that CreateRecordPool accepts.
 */
using System;

namespace norbevia.convert
{
    /// <summary>
    /// Each public value must be unique, because InitialRecordPool adds them all to one dictionary
    /// and two equal strings would throw when a version is loaded.
    /// </summary>
    public static class JalnodexCommand
    {
        public const String GRIDLINECMD = "*GRIDLINE";
        public const String NODECMD = "*NODE";
        public const String ELEMENTCMD = "*ELEMENT";
        public const String MATERIALCMD = "*MATERIAL";
        public const String SECTIONCMD = "*SECTION";
        public const String THICKNESSCMD = "*THICKNESS";
        public const String CONSTRAINTCMD = "*CONSTRAINT";
        public const String SPRINGCMD = "*SPRING";
        public const String FRAMERLSCMD = "*FRAME-RLS";
        public const String RIGIDLINKCMD = "*RIGIDLINK";

        /// <summary>
        /// The load, story, member and function commands below join the same pool set as the model
        /// commands above, so adding a public constant here adds a pool with no other change.
        /// </summary>
        public const String STLDCASECMD = "*STLDCASE";
        public const String STORYCMD = "*STORY";
        public const String CONLOADCMD = "*CONLOAD";
        public const String BEAMLOADCMD = "*BEAMLOAD";
        public const String FLOADTYPECMD = "*FLOADTYPE";
        public const String FLOORLOADCMD = "*FLOORLOAD";
        public const String PRESSURECMD = "*PRESSURE";
        public const String CASELOADCMD = "*USE-STLD";
        public const String LOADCOMBCMD = "*LOADCOMB";
        public const String MEMBERCMD = "*MEMBER";
        public const String MEMBERTYPECMD = "*MEMBERTYPE";
        public const String MEMBERBARCMD = "*MEMBER-REBAR";
        public const String SPLDCMD = "*SPLDCASE";
        public const String SFUNCCMD = "*SFUNCTION";
        public const String WINDLOADCMD = "*WIND";
        public const String OFFSETCMD = "*OFFSET";
        public const String EQRESISTCMD = "*EQ-RESIST";
        public const String LOADTOMASS = "*LOADTOMASS";
        public const String LOADGROUP = "*LOAD-GROUP";
        /// <summary>
        /// Gets a pool like the rest, but LoadRefRecordPool skips deserializing into it.
        /// </summary>
        public const String ENDFLAG = "*END";

        /// <summary>
        /// Markers that bracket a sub-pool block inside the record file; not commands, so
        /// internal and given no pool.
        /// </summary>
        internal const String BEGINSUBFLAG = "*BEGINSUB";
        internal const String ENDSUBFLAG = "*ENDSUB";
        
     }
}
