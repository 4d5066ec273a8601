/*
 * Declares the managed side of a COM drawing engine: enums that carry the engine's integer
 * constants, and ComImport interfaces whose properties and methods each turn into a dispatch call
 * on the engine object. Enums cross the boundary as plain integers, so each member's value is what
 * the engine sees, and its name only matters to managed code. The interfaces link to each other:
 * vdBlocks hands out vdBlock, and vdBlock hands out vdFigure items. vdArc, vdCircle, vdColor and
 * vdActions expose plain get/set properties. No state is kept on the managed side; every read or
 * write goes to the live COM object.
 */
namespace VDrawI5
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Local copy of the engine's interop type, built into this assembly so that other assemblies
    /// can use it; the Guid must stay in sync with the engine.
    /// </summary>
    [Guid("67CCAB60-4E3C-4B4A-BB5C-76F6C7DC96F3")]
    public enum VdConstAunits
    {
        /// <summary>
        /// Values are explicit and run 0 to 4 with no gap, so reordering members is harmless, but
        /// renumbering one changes which unit the engine applies.
        /// </summary>
        au_Decdegrees = 0,
        au_Degrees = 1,
        au_Gradians = 2,
        au_Radians = 3,
        au_Surveyor = 4
    }

    /// <summary>
    /// Only 0 and 1 are named, so an integer read back from the engine outside that pair still
    /// casts to this type. A switch over it needs a default branch for such values.
    /// </summary>
    [Guid("327BEACF-1500-434E-A1FA-214E1C9E569B")]
    public enum VdConstAngDir
    {
        COUNTER_CLOCKWISE = 0,
        CLOCKWISE = 1
    }

    [Guid("4C688A01-E1FE-41E7-8014-A8F7A03B4E44")]
    public enum VdConstDimOverWrite
    {
        /// <summary>
        /// The members are not in numeric order. Sorted, the 26 values fill every integer from 1 to
        /// 26 with no gap. The enum's default value, 0, names no member, so an unassigned field of
        /// this type holds an unnamed value.
        /// </summary>
        VD_DIMOPROP_arrowSize = 2,
        VD_DIMOPROP_dimazin = 0x17,
        VD_DIMOPROP_dimclrd = 0x19,
        VD_DIMOPROP_dimdec = 13,
        VD_DIMOPROP_dimadec = 0x12,
        VD_DIMOPROP_dimtol = 0x13,
        VD_DIMOPROP_scale = 1,
        VD_DIMOPROP_dimlfac = 14,
        VD_DIMOPROP_lineIsInvisible = 15,
        VD_DIMOPROP_dimpost = 0x1a,
        VD_DIMOPROP_dimlunit = 0x10,
        VD_DIMOPROP_dimtm = 0x18,
        VD_DIMOPROP_dimtp = 20,
        VD_DIMOPROP_dimzin = 0x16,
        VD_DIMOPROP_dimaunit = 0x11,
        VD_DIMOPROP_ArrowName = 0x15,
        VD_DIMOPROP_extlinedist1 = 10,
        VD_DIMOPROP_extlinedist2 = 11,
        VD_DIMOPROP_extlineIsvisible = 12,
        VD_DIMOPROP_extlineColor = 9,
        VD_DIMOPROP_textColor = 8,
        VD_DIMOPROP_textIsHorizontal = 7,
        VD_DIMOPROP_textHorJust = 5,
        VD_DIMOPROP_textHeight = 3,
        VD_DIMOPROP_textVerJust = 6,
        VD_DIMOPROP_textDist = 4
    }

    [Guid("8D0BBF49-9A87-4AB2-ADB7-0E2AFDFC94A8")]
    public enum VdConstDimTextVerJust
    {
        /// <summary>
        /// DIMTEXT_ABOVE is declared first, but DIMTEXT_CENTER holds 0 and is therefore what
        /// default(VdConstDimTextVerJust) gives.
        /// </summary>
        DIMTEXT_ABOVE = 1,
        DIMTEXT_CENTER = 0
    }

    [Guid("7596E7A0-A3DD-49B8-8275-813A03617301")]
    public enum VdConstDimType
    {
        /// <summary>
        /// Each _Tp member equals its base member plus 0x80. For example, dim_Angular 5 plus 0x80
        /// gives dim_Angular_Tp 0x85. So value &amp; 0x7F recovers the base kind and value &amp;
        /// 0x80 tests for the variant.
        /// </summary>
        dim_Aligned = 1,
        dim_Aligned_Tp = 0x81,
        dim_Angular = 5,
        dim_Angular_Tp = 0x85,
        dim_Diameter = 3,
        dim_Diameter_Tp = 0x83,
        dim_Radial = 4,
        dim_Radial_Tp = 0x84,
        dim_Rotated = 0,
        dim_Rotated_Tp = 0x80
    }

    [Guid("C14B0350-659B-474B-AE29-FFB7442AC095")]
    public enum VdConstDrawMode
    {
        /// <summary>
        /// Most values are single bits (2, 4, 8, 0x10, 0x20, 0x40). vdc_SHADE_ON is decimal 40,
        /// which is 0x28, the same bits as vdc_SHADE | vdc_3D. With no [Flags] attribute, ToString
        /// prints any other combination as a bare number.
        /// </summary>
        vdc_3D_NODEPTH = 2,
        vdc_HIDE = 0x10,
        vdc_PLANW = 4,
        vdc_RENDER = 0x40,
        vdc_SHADE = 0x20,
        vdc_SHADE_ON = 40,
        vdc_3D = 8
    }

    [Guid("5AFCB0E8-69AE-46C0-89F3-95A9BF851FD3")]
    public enum VdConstFileVer
    {
        /// <summary>
        /// VDF and VDF501 share the value 0x1f5 (501), so they are one value under two names.
        /// Enum.GetName may return either name, and a switch cannot use both as case labels. Each
        /// VDF value's decimal form matches the digits in its name, for example 0x12d is 301 for
        /// VDF301.
        /// </summary>
        DXF9 = 2,
        DXF10 = 3,
        DXF11 = 4,
        DXF13 = 5,
        DXF14 = 6,
        DXF2000 = 7,
        DXF2004 = 8,
        DXF2007 = 9,
        DGN8 = 0x33,
        DefaultVersion = 100,
        VDF = 0x1f5,
        VDF301 = 0x12d,
        VDF302 = 0x12e,
        VDF303 = 0x12f,
        VDF304 = 0x130,
        VDF305 = 0x131,
        VDF306 = 0x132,
        VDF307 = 0x133,
        VDF308 = 0x134,
        VDF400 = 400,
        VDF401 = 0x191,
        VDF402 = 0x192,
        VDF403 = 0x193,
        VDF404 = 0x194,
        VDF405 = 0x195,
        VDF406 = 0x196,
        VDF500 = 500,
        VDF501 = 0x1f5,
        XML = 0x258
    }

    [Guid("3CB62B15-727E-40E2-BFD3-926619695343")]
    public enum VdConstFill
    {
        /// <summary>
        /// Values run 0 to 12 with no gap, and VdFillModeNone is the default value.
        /// </summary>
        VdFillModeNone = 0,
        VdFillModeSolid = 1,
        VdFillModeHatchBDiagonal = 2,
        VdFillModeHatchCross = 3,
        VdFillModeHatchDiagCross = 4,
        VdFillModeHatchFDiagonal = 5,
        VdFillModeHatchHorizontal = 6,
        VdFillModeHatchVertical = 7,
        VdFillModeImage = 8,
        VdFillModeSingleHatch = 9,
        VdFillModeDoubleHatch = 10,
        VdFillModeHatchBlock = 11,
        VdFillModeUnknown = 12
    }

    [Guid("67CC729D-805F-40E2-82CF-BE6FC3C905E7")]
    public enum VdConstHighLight
    {
        /// <summary>
        /// VdHightLightShowNormal is declared last but holds 0, so it is the default value.
        /// </summary>
        VdHightLightDot = 1,
        VdHightLightInvisible = 2,
        VdHightLightShowNormal = 0
    }

    [Guid("F56C2643-9281-45B0-8C4C-42AA15998B0C")]
    public enum VdConstHorJust
    {
        /// <summary>
        /// The values are sparse (0, 2, 6, 0x67, 0x69), so they cannot serve as array indexes or be
        /// range-checked by min and max. Compare against the named members instead.
        /// </summary>
        VdTextHorCenter = 6,
        VdTextHorLeft = 0,
        VdTextHorRight = 2,
        VdTextHorAligned = 0x67,
        VdTextHorFit = 0x69
    }

    [Guid("9B1442F6-49F8-4CCD-ABB4-FCC02DD2F5FC")]
    public enum VdConstInters
    {
        /// <summary>
        /// VdIntExtendBoth (3) carries exactly the bits of VdIntExtendThis (1) and VdIntExtendArg
        /// (2), while VdIntOnBothOperands (0) carries none.
        /// </summary>
        VdIntOnBothOperands = 0,
        VdIntExtendThis = 1,
        VdIntExtendArg = 2,
        VdIntExtendBoth = 3
    }

    [Guid("9300308D-6887-4295-96A0-05C82977CF7E")]
    public enum VdConstLWDisplay
    {
        LWDispOFF = 0,
        LWDispON = 1
    }

    [Guid("9A2FCC8A-CDF5-4DC8-B0E3-272F0C41E2D1")]
    public enum VdConstLineWeight
    {
        /// <summary>
        /// Three negative values come first, -3 to -1. Every other member's value equals the number
        /// in its name, for example LW_25 is 25. An arbitrary integer weight therefore maps to a
        /// named member only if it is one of the listed numbers.
        /// </summary>
        LW_DOCUMENTDEFAULT = -3,
        LW_BYBLOCK = -2,
        LW_BYLAYER = -1,
        LW_0 = 0,
        LW_5 = 5,
        LW_9 = 9,
        LW_13 = 13,
        LW_15 = 15,
        LW_18 = 18,
        LW_20 = 20,
        LW_25 = 25,
        LW_30 = 30,
        LW_35 = 35,
        LW_40 = 40,
        LW_50 = 50,
        LW_53 = 53,
        LW_60 = 60,
        LW_70 = 70,
        LW_80 = 80,
        LW_90 = 90,
        LW_100 = 100,
        LW_106 = 106,
        LW_120 = 120,
        LW_140 = 140,
        LW_158 = 158,
        LW_200 = 200,
        LW_211 = 211
    }

    [Guid("689543FC-9B2E-4DD0-84AA-8380CD127217")]
    public enum VdConstLunits
    {
        /// <summary>
        /// Values run 1 to 6. No member holds 0, so default(VdConstLunits) is unnamed.
        /// </summary>
        lu_Architectural = 4,
        lu_Decimal = 2,
        lu_Engineering = 3,
        lu_Fractional = 5,
        lu_Scientific = 1,
        lu_windesk = 6
    }

    [Guid("56E2423C-65CF-400D-99B0-3AEDB877273C")]
    public enum VdConstPen
    {
        /// <summary>
        /// Sorted, the values fill 0 to 5 and 100 to 123 without gaps, plus VdPenByBlock at 998 and
        /// VdPenByLayer at 999.
        /// </summary>
        VdPenByBlock = 0x3e6,
        VdPenByLayer = 0x3e7,
        VdLineTypeCENTER = 100,
        VdLineTypeCENTER2 = 0x6c,
        VdLineTypeCENTERX2 = 0x6d,
        VdPenDash = 1,
        VdLineTypeDASHDOT = 0x65,
        VdLineTypeDASHDOT2 = 110,
        VdLineTypeDASHDOTX2 = 0x6f,
        VdLineTypeDASHED = 0x66,
        VdLineTypeDASHED2 = 0x70,
        VdLineTypeDASHEDX2 = 0x71,
        VdPenDashDotDot = 4,
        VdLineTypeDIVIDE = 0x72,
        VdLineTypeDIVIDE2 = 0x73,
        VdLineTypeDIVIDEX2 = 0x74,
        VdPenDot = 2,
        VdLineTypeDOT = 0x75,
        VdLineTypeDOT2 = 0x76,
        VdLineTypeDOTX2 = 0x77,
        VdPenDashDot = 3,
        VdLineTypeBORDER = 0x69,
        VdLineTypeBORDER2 = 0x6a,
        VdLineTypeBORDERX2 = 0x6b,
        VdLineTypeHIDDEN = 0x67,
        VdLineTypeHIDDEN2 = 0x68,
        VdLineTypeHIDDENX2 = 120,
        VdPenInvisible = 5,
        VdLineTypePHANTOM = 0x79,
        VdLineTypePHANTOM2 = 0x7a,
        VdLineTypePHANTOMX2 = 0x7b,
        VdPenSolid = 0
    }

    [Guid("9BE69B06-5C70-4920-A917-25F6E448E9E5")]
    public enum VdConstPlineFlag
    {
        PlFlagOPEN = 0,
        PlFlagCLOSE = 1
    }

    [Guid("CB66D448-C085-4804-9D50-38C5BA2771C7")]
    public enum VdConstSplineFlag
    {
        /// <summary>
        /// Values 0, 1, 2 and 4 are distinct bits. With no [Flags] attribute, a combined value such
        /// as 5 prints as a number.
        /// </summary>
        SFlagSTANDARD = 0,
        SFlagFITTING = 1,
        SFlagCONTROLPOINTS = 2,
        SFlagQUADRATIC = 4
    }

    [Guid("16843E82-768B-48EE-8BC3-96E0F9ADFE8F")]
    public enum VdConstTextstyleFlag
    {
        /// <summary>
        /// BACKWARD_UPSIDEDOWN (6) is the bitwise OR of BACKWARD (2) and UPSIDEDOWN (4), and
        /// LEFTTORIGHT (0) sets neither bit.
        /// </summary>
        BACKWARD = 2,
        BACKWARD_UPSIDEDOWN = 6,
        LEFTTORIGHT = 0,
        UPSIDEDOWN = 4
    }

    [Guid("253535E5-FD69-45C9-83B3-CDD3DD499E61")]
    public enum VdConstUCSIcon
    {
        /// <summary>
        /// The values 3 and 4 are unused. Each _Origin member is its base member plus 1, for
        /// example UCSICON_Show_World 5 and UCSICON_Show_World_Origin 6.
        /// </summary>
        UCSICON_Hide = 0,
        UCSICON_Show = 1,
        UCSICON_Show_Origin = 2,
        UCSICON_Show_World = 5,
        UCSICON_Show_World_Origin = 6
    }

    [Guid("409066FB-8F40-409A-A5EC-3FE791AA3E79")]
    public enum VdConstVerJust
    {
        /// <summary>
        /// VdTextVerTop holds 0 and is the default value. The other values (8, 0x18, 100) leave
        /// gaps, so treat them as labels, not as an ordered range.
        /// </summary>
        VdTextVerBaseLine = 0x18,
        VdTextVerBottom = 8,
        VdTextVerCen = 100,
        VdTextVerTop = 0
    }

    [Guid("A171263B-3547-4CC1-8E07-91850C8D3F44")]
    public enum VdConstXPropType
    {
        /// <summary>
        /// Every value lies between 1000 (0x3e8) and 1111 (0x457), and none is 0, so
        /// default(VdConstXPropType) matches no member.
        /// </summary>
        XD_STRING = 0x3e8,
        XD_BINDATA = 0x3ec,
        XD_OBJHANDLE = 0x3ed,
        XD_POINT = 0x3f2,
        XD_WORLDPOS = 0x3f3,
        XD_WORLDDISP = 0x3f4,
        XD_WORLDDIR = 0x3f5,
        XD_REAL = 0x3f8,
        XD_DIST = 0x3f9,
        XD_SCALE = 0x3fa,
        XD_INT = 0x456,
        XD_LONG = 0x457
    }

    /// <summary>
    /// COM interop type: the Guid and DispId values must match the engine's type library,
    /// because calls are dispatched by these numbers and not by member name or declaration order.
    /// Renaming a member is harmless, but changing an id or a Guid silently binds to a different
    /// engine member.
    /// </summary>
    [Guid("7479517A-07B7-4B00-AF05-6D8E18B4E85F"), ComImport]
    public interface vdArc
    {
        /// <summary>
        /// Marshaled as a VARIANT, so the signature does not fix the contents and callers must
        /// check the runtime type before casting. vdCircle uses the same ids 20, 21 and 0x13b5 for
        /// its same-named properties.
        /// </summary>
        object CenterPoint { [return: MarshalAs(UnmanagedType.Struct)] [DispId(20)] get; [DispId(20)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }
        double Radius { [DispId(21)] get; [DispId(21)] [param: In] set; }
        VdConstFill FillMode { [DispId(0x13b5)] get; [param: In] [DispId(0x13b5)] set; }
        /// <summary>
        /// EndAngle uses id 25 and StartAngle uses id 26, whatever order the two are declared in.
        /// </summary>
        double EndAngle { [DispId(25)] get; [DispId(25)] [param: In] set; }
        double StartAngle { [DispId(26)] get; [DispId(26)] [param: In] set; }
    }

    [Guid("C126E51C-2E93-429A-8119-4E1EBDCEA133"), ComImport]
    public interface vdBlock : IEnumerable
    {
        /// <summary>
        /// This id, 0x177a, is also used by vdColor.WrapperObject. The getter returns a raw
        /// IDispatch, which managed code sees as object.
        /// </summary>
        object WrapperObject { [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(0x177a)] get; }
        vdFigure Start { [return: MarshalAs(UnmanagedType.Interface)] [DispId(1001)] get; }
        vdFigure Next { [return: MarshalAs(UnmanagedType.Interface)] [DispId(1005)] get; }
        /// <summary>
        /// Id 0 is the standard COM default-member id, so late-bound clients reach this indexer
        /// without naming it. foreach goes through the IEnumerable base instead.
        /// </summary>
        vdFigure this[[In] int Index] { [return: MarshalAs(UnmanagedType.Interface)] [DispId(0)] get; }
        string Name { [DispId(16)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr), In] [DispId(16)] set; }
        object origin { [DispId(0x11)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(0x11)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }
        int Count { [DispId(0x12)] get; }
        /// <summary>
        /// AddItem and RemoveItem return the engine's bool result, which is the only outcome these
        /// signatures report.
        /// </summary>
        [DispId(0x1b)]
        bool AddItem([MarshalAs(UnmanagedType.Interface), In] vdFigure Object);
        [DispId(0x1c)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdFigure Object);
    }

    [Guid("74BB0EC4-8E20-4857-947A-D42813105B12"), ComImport]
    public interface vdBlocks : IEnumerable
    {
        /// <summary>
        /// This Count uses id 1, while vdBlock.Count uses 0x12; dispatch ids are scoped to each
        /// interface, so one cannot be copied from another.
        /// </summary>
        vdBlock this[[In] int Index] { [return: MarshalAs(UnmanagedType.Interface)] [DispId(0)] get; }
        int Count { [DispId(1)] get; }
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        vdBlock FindName([MarshalAs(UnmanagedType.BStr), In] string Name);
        [DispId(5)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdBlock Object);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x65)]
        vdBlock Add([MarshalAs(UnmanagedType.BStr), In] string Name, [In, MarshalAs(UnmanagedType.Struct)] object BasePoint);
    }

    [Guid("38A7D12B-D3E1-43A9-95FA-7BAC7BA77283"), ComImport]
    public interface vdCircle
    {
        object CenterPoint { [return: MarshalAs(UnmanagedType.Struct)] [DispId(20)] get; [DispId(20)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }
        double Radius { [DispId(21)] get; [param: In] [DispId(21)] set; }
        VdConstFill FillMode { [DispId(0x13b5)] get; [param: In] [DispId(0x13b5)] set; }
    }

    [DefaultMember("StringValue"), Guid("AC0869EA-4938-4EA5-A3BE-9CAA3FFBC894"), ComImport]
    public interface vdColor
    {
        object WrapperObject { [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(0x177a)] get; }
        /// <summary>
        /// ColorIndex is a 16-bit short and RGB a 32-bit int, and each has its own id.
        /// </summary>
        short ColorIndex { [DispId(1)] get; [param: In] [DispId(1)] set; }
        int RGB { [DispId(5)] get; [param: In] [DispId(5)] set; }
        bool ByBlock { [DispId(6)] get; [param: In] [DispId(6)] set; }
        bool ByLayer { [DispId(7)] get; [param: In] [DispId(7)] set; }
    }

    [Guid("BF7643C2-6EFE-4F2D-BD8A-07437995A92F"), ComImport]
    public interface vdActions
    {
        /// <summary>
        /// Two independent boolean switches, ids 5 and 7; setting one does not touch the other
        /// through this interface.
        /// </summary>
        bool DisableUndoWrite { [DispId(5)] get; [DispId(5)] [param: In] set; }
        bool EnableAutoFocus { [DispId(7)] get; [DispId(7)] [param: In] set; }
    }
}
