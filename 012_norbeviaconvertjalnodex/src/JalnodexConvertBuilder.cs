/*
 * Serves as one shared factory, reached through INST, that turns a command constant into a new
 * converter and appends the fixed scalar blocks of the model text to a StringBuilder owned by the
 * caller. Each Build method writes one block, a heading line followed by data lines, and every
 * block but *ENDDATA ends with a blank line. The methods keep no state between calls, so the
 * caller sets the block order, with BuildJalnodexEnd last.
 */
using System;
using System.Globalization;
using System.Text;
using norbevia.util;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Makes the converter of each command and writes the scalar blocks (header, project, design
    /// controls, end) in the layout JalnodexConvertService reads them back with.
    /// </summary>
    public class JalnodexConvertBuilder
    {
        /// <summary>
        /// This field stays null until INST is first read, and the private constructor leaves INST
        /// as the only way to get an instance.
        /// </summary>
        private static JalnodexConvertBuilder instance;

        public static JalnodexConvertBuilder INST
        {
            get
            {
                // The instance is made on first use, and the same one is returned afterwards.
                if (instance == null)
                {
                    instance = new JalnodexConvertBuilder();
                }
                return instance;
            }
        }

        private JalnodexConvertBuilder()
        {
        }

        /// <summary>
        /// A new converter for cmd, with the block's description and a comment line naming its
        /// fields. Throws for a command that has no converter.
        /// </summary>
        public INorbeviaConverter Create(string cmd)
        {
            // Case labels need compile-time constants, so the JalnodexCommand members used here
            // are constant strings. Each call builds a new converter rather than returning a
            // shared one.
            switch (cmd)
            {
                case JalnodexCommand.GRIDLINECMD:
                    // The third argument is a comment line, starting with ";", that names the
                    // block's fields.
                    return new GridLineConverter(cmd, "Grid Lines", "; NAME=NAME, X=x1, x2, ..., Y=y1, y2, ...");
                case JalnodexCommand.NODECMD:
                    return new NodeConverter(cmd, "Nodes", "; iNO, X, Y, Z");
                case JalnodexCommand.ELEMENTCMD:
                    return new ElementConverter(cmd, "Elements", "; iEL, TYPE, iMAT, iPRO, iN1, iN2, ANGLE|iN3, iN4, iSUB[, iWID]");
                case JalnodexCommand.MATERIALCMD:
                    return new MaterialConverter(cmd, "Material", "; iMAT, TYPE, MNAME, SPHEAT, HEATCO, PLAST, TUNIT, bMASS, DAMPRATIO, 1, CODE, , DB | 2, ELAST, POISN, THERMAL, DEN, MASS");
                case JalnodexCommand.SECTIONCMD:
                    return new SectionConverter(cmd, "Section", "; iSEC, TYPE, SNAME, OFFSET, iCENT, iREF, iHORZ, HUSER_I, HUSER_J, iVERT, VUSER_I, VUSER_J, bSD, SHAPE, 1, CODE, NAME | 2, D1, ..., D10");
                case JalnodexCommand.THICKNESSCMD:
                    return new ThicknessConverter(cmd, "Thickness", "; iTHK, TYPE, bSAME, THIK-IN, THIK-OUT, bOFFSET, OFFTYPE, VALUE");
                case JalnodexCommand.CONSTRAINTCMD:
                    return new ConstraintConverter(cmd, "Supports", "; NODE, CONST(Dx,Dy,Dz,Rx,Ry,Rz), GROUP");
                case JalnodexCommand.SPRINGCMD:
                    return new SpringConverter(cmd, "Point Spring Supports", "; NODE, TYPE, SDx, SDy, SDz, SRx, SRy, SRz, GROUP");
                case JalnodexCommand.FRAMERLSCMD:
                    // A "\n;" in the text starts a second comment line, so this field list spans
                    // two comment lines.
                    return new FrameRLSConverter(cmd, "Beam End Release", "; ELEM, bVALUE, FLAG-i, Fxi, Fyi, Fzi, Mxi, Myi, Mzi\n;       FLAG-j, Fxj, Fyj, Fzj, Mxj, Myj, Mzj, GROUP");
                case JalnodexCommand.RIGIDLINKCMD:
                    return new RigidlinkConverter(cmd, "Rigid Link", "; M-NODE, DOF, S-NODE LIST, GROUP");
                case JalnodexCommand.STLDCASECMD:
                    return new STLDCaseConverter(cmd, "Static Load Cases", "; LCNAME, LCTYPE, DESC");
                case JalnodexCommand.STORYCMD:
                    return new StoryConverter(cmd, "Story", "; NAME, LEVEL, bFLDIAP, ...");
                case JalnodexCommand.CASELOADCMD:
                    // This converter gets an empty field line. CaseLoadConverter.GetSubConver
                    // calls Create again for each case's load commands, and those converters carry
                    // their own field lines.
                    return new CaseLoadConverter(cmd, "Loads of a Static Load Case", "");
                case JalnodexCommand.CONLOADCMD:
                    return new ConLoadConverter(cmd, "Nodal Loads", "; NODE, FX, FY, FZ, MX, MY, MZ, GROUP");
                case JalnodexCommand.BEAMLOADCMD:
                    return new BeamLoadConverter(cmd, "Element Beam Loads", "; ELEM, CMD, TYPE, DIR, bPROJ, D1, P1, D2, P2, D3, P3, D4, P4, DESC, GROUP");
                case JalnodexCommand.PRESSURECMD:
                    return new PressureConverter(cmd, "Pressure Loads", "; ELEM, CMD, ETYP, [LTYP], ...");
                case JalnodexCommand.FLOADTYPECMD:
                    return new FloorLoadTypeConverter(cmd, "Define Floor Load Type", "; NAME, DESC\n; LCNAME1, FLOAD1, bSBU1, ..., LCNAME4, FLOAD4, bSBU4");
                case JalnodexCommand.FLOORLOADCMD:
                    return new FloorLoadConverter(cmd, "Assign Floor Loads", "; LTNAME, iDIST, ANGLE, iSBEAM, SBANG, SBUW, DIR, bPROJ, DESC, bEX, bAL, GROUP, NODE1, ...");
                case JalnodexCommand.LOADCOMBCMD:
                    return new LoadCombConverter(cmd, "Combinations", "; NAME=NAME, KIND, ACTIVE, bES, iTYPE, DESC, 0, 0\n; ANAL1, LCNAME1, FACT1, ...");
                case JalnodexCommand.MEMBERCMD:
                    return new MemberConverter(cmd, "Member", "; iELEM, bREVERSE, iELEM1, iELEM2, ...");
                case JalnodexCommand.MEMBERTYPECMD:
                    return new MemberTypeConverter(cmd, "Member Type", "; TYPE, SUBTYPE, iELEM1, iELEM2, ...");
                case JalnodexCommand.SPLDCMD:
                    return new SPLDConverter(cmd, "Response Spectrum Load Cases", "; NAME=NAME, DIR, ANGLE, SCALE, PMFT, bDAMP, bECC, INTERP, DESC");
                case JalnodexCommand.SFUNCCMD:
                    return new SFuncConverter(cmd, "Spectrum Functions", "; FUNC=NAME, TYPE, METHOD, SCALEMAX, GRAV, DR, DESC");
                case JalnodexCommand.WINDLOADCMD:
                    return new WindConverter(cmd, "Wind Loads", "; CODE, DESC\n; RC, BWP, TOPO, WPCX, WPCY, LPCX, LPCY, DAMP, ...");
                case JalnodexCommand.OFFSETCMD:
                    return new OffsetConverter(cmd, "Beam End Offset", "; ELEM, TYPE, RxI, RyI, RzI, RxJ, RyJ, RzJ");
                case JalnodexCommand.EQRESISTCMD:
                    return new EarthResGradeConverter(cmd, "Aseismic Classes", "; ELEM, CONC-CLASS, STEEL-CLASS, SRC-CLASS");
                case JalnodexCommand.LOADTOMASS:
                    // LoadToMassConverter is built from the command alone, with no description or
                    // field text passed.
                    return new LoadToMassConverter(cmd);
                case JalnodexCommand.LOADGROUP:
                    return new LoadGroupConverter(cmd, "Load Group", "; NAME");
            }
            // Reached only when no case matches, which includes a null cmd; the parameter name
            // given is "cmd".
            throw new ArgumentException("No converter for " + cmd, "cmd");
        }

        /// <summary>
        /// Writes the version the blocks below are laid out for (thickness without its third
        /// field, SRC material's second set at field 13: below 8.5.5) and the units.
        /// </summary>
        public void BuildJalnodexHead(ref StringBuilder modelBuilder, string strForce, string strLength)
        {
            // The version text comes from AppPathService.DefaultJalnodexVersion, not from a
            // parameter.
            modelBuilder.AppendFormat("*VERSION\n   {0}\n\n", AppPathService.DefaultJalnodexVersion);
            // Force and length units come from the caller, while heat is fixed at KJ and
            // temperature at C. For example, ("KN", "M") gives the data line "   KN, M, KJ, C".
            modelBuilder.AppendFormat("*UNIT    ; Unit System\n; FORCE, LENGTH, HEAT, TEMPER\n   {0}, {1}, KJ, C\n\n", strForce, strLength);
        }

        public void BuildProjectInfo(ref StringBuilder modelBuilder, string strName, string strRevision)
        {
            // Name and revision are written as given after PROJECT= and REVISION=, one per line.
            modelBuilder.AppendFormat("*PROJINFO    ; Project information\n   PROJECT={0}\n   REVISION={1}\n\n", strName, strRevision);
        }

        /// <summary>
        /// Field 6 is the initial temperature.
        /// </summary>
        public void BuildStrucType(ref StringBuilder modelBuilder, double dInitTemperature)
        {
            // InvariantCulture keeps "." as the decimal point, so dInitTemperature 20.5 gives
            // "0,1,1,NO,YES,9.806,20.5,NO,NO".
            modelBuilder.AppendFormat(CultureInfo.InvariantCulture,
                "*STRUCTYPE    ; Structure Type\n   0,1,1,NO,YES,9.806,{0},NO,NO\n\n", dInitTemperature);
        }

        public void BuildPanelZone(bool bPanelZone, ref StringBuilder modelBuilder)
        {
            // The flag becomes YES or NO on the single data line.
            modelBuilder.AppendFormat("*PANEL-ZONE    ; Panel Zone Effects\n   {0}\n\n", bPanelZone ? "YES" : "NO");
        }

        /// <summary>
        /// The final temperature of the case, on the *SYSTEMPER line itself.
        /// </summary>
        public void BuildTemperLoad(ref StringBuilder modelBuilder, string strCaseName, double dTemperature)
        {
            // For example, ("T1", 15.5) writes "*USE-STLD, T1" and then "*SYSTEMPER, 15.5", with
            // InvariantCulture so the decimal point stays ".".
            modelBuilder.AppendFormat(CultureInfo.InvariantCulture,
                "*USE-STLD, {0}\n*SYSTEMPER, {1}\n\n", strCaseName, dTemperature);
        }

        /// <summary>
        /// CODE line (moment adjustment in field 4), then the aseismic class (YES line) when
        /// earthquake is computed, else the safety class (NO line).
        /// </summary>
        public void BuildConcreteDesignCtrl(string strCode, bool bEarthquake, int nAseismicClass, int nSafeClass, double dMomentAdjust, ref StringBuilder modelBuilder)
        {
            // dMomentAdjust is formatted with InvariantCulture. With bEarthquake true,
            // nAseismicClass 2 and nSafeClass 1, the second line is "YES, 0, 0, 2, 0"; with
            // bEarthquake false, it is "NO, 0, 0, 1, 0".
            modelBuilder.AppendFormat(CultureInfo.InvariantCulture,
                "*DGN-CONC    ; Concrete Design Code\n   CODE={0}, NO, NO, NO, {1}, NO\n   {2}, 0, 0, {3}, 0\n\n",
                strCode, dMomentAdjust, bEarthquake ? "YES" : "NO", bEarthquake ? nAseismicClass : nSafeClass);
        }

        public void BuildSteelDesignCtrl(string strCode, bool bIgnoreTransverse, bool bEarthquake, int nAseismicClass, int nSafeClass, ref StringBuilder modelBuilder)
        {
            // No culture is passed because only strings and ints are written. For example,
            // bIgnoreTransverse true, bEarthquake false and nSafeClass 3 give "CODE=code, YES" and
            // then "NO, 3".
            modelBuilder.AppendFormat("*DGN-STEEL    ; Steel Design Code\n   CODE={0}, {1}\n   {2}, {3}\n\n",
                strCode, bIgnoreTransverse ? "YES" : "NO", bEarthquake ? "YES" : "NO", bEarthquake ? nAseismicClass : nSafeClass);
        }

        /// <summary>
        /// The SRC block has one line; its class is the aseismic one and is read only with YES.
        /// </summary>
        public void BuildSRCDesignCtrl(string strCode, bool bEarthquake, int nAseismicClass, int nSafeClass, ref StringBuilder modelBuilder)
        {
            // Unlike the concrete and steel blocks, the code has no CODE= prefix. bEarthquake
            // false with nSafeClass 1 gives "code, 0, NO, 1".
            modelBuilder.AppendFormat("*DGN-SRC    ; SRC Design Code\n   {0}, 0, {1}, {2}\n\n",
                strCode, bEarthquake ? "YES" : "NO", bEarthquake ? nAseismicClass : nSafeClass);
        }

        public void BuildJalnodexEnd(ref StringBuilder modelBuilder)
        {
            // Unlike every other block, no blank line follows this one.
            modelBuilder.Append("*ENDDATA\n");
        }
    }
}
