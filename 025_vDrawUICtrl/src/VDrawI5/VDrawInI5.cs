/*
 * Declares the COM interfaces through which .NET code works with the drawing engine's selections,
 * texts, text styles, utility calls, extended properties and point lists. Each interface is
 * ComImport with a fixed GUID, so an engine object is cast to it and the runtime queries the
 * object for that interface. Points, corners, bounds and other loosely typed values cross the
 * boundary as VARIANTs (UnmanagedType.Struct on object), and strings cross as BSTRs. The
 * collections implement IEnumerable for foreach and also offer Start and Next getters. Filtered
 * selections come from CreateFilter, whose result FilterSelect consumes.
 */
namespace VDrawI5
{
    using System;
    using System.Reflection;
    using System.Runtime.InteropServices;

    /// <summary>
    /// A named set of figures that can be walked with foreach or with the Start and Next getters.
    /// Figures are added and removed one at a time, or chosen through Select.
    /// </summary>
    [ComImport, Guid("EA89E37E-A8B3-48AD-8EE6-82D6B098C53F"), DefaultMember("Item")]
    public interface vdSelection : System.Collections.IEnumerable
    {

        /// <summary>
        /// Start and Next are getters, not fields, so each read is a call into the COM object.
        /// Start uses dispatch id 1001 and Next uses 1005, the same pair that vdTextstyles and
        /// vdXProperties use.
        /// </summary>
        vdFigure Start
        {
            [DispId(1001)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        vdFigure Next
        {
            [DispId(1005)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        /// <summary>
        /// AddItem and RemoveItem share their dispatch ids 4 and 5 with other collections here, and
        /// each returns a bool to the caller.
        /// </summary>
        [DispId(4)]
        bool AddItem([MarshalAs(UnmanagedType.Interface), In] vdFigure Object);


        [DispId(5)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdFigure Object);


        string Name
        {
            [DispId(100)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(100)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        [DispId(101)]
        void RemoveAll();


        /// <summary>
        /// Mode and both corners are passed as VARIANTs. The corners are marked Optional, so C#
        /// callers may leave them out and the missing value is passed in their place.
        /// </summary>
        [DispId(106)]
        void Select([MarshalAs(UnmanagedType.Struct), In] object Mode, [MarshalAs(UnmanagedType.Struct), In, Optional] object FirstCorner, [MarshalAs(UnmanagedType.Struct), In, Optional] object OtherCorner);


        /// <summary>
        /// The bounds come back as a VARIANT, so the caller must cast or unpack the returned object
        /// itself.
        /// </summary>
        [DispId(107)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetBoundExtends();
    }

    /// <summary>
    /// Holds the named selections, and is indexed by an integer through dispatch id 0, the COM
    /// default member. Count has a getter only, so callers cannot set it.
    /// </summary>
    [ComImport, Guid("2A9F82F7-3295-4940-8B79-29CC3CEB51AA")]
    public interface vdSelections : System.Collections.IEnumerable
    {

        vdSelection this[[In] int Index]
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        int Count
        {
            [DispId(1)]
            get;
        }


        /// <summary>
        /// Add and FindName both take a BSTR name and return a vdSelection interface.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdSelection Add([MarshalAs(UnmanagedType.BStr), In] string Name);


        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdSelection FindName([MarshalAs(UnmanagedType.BStr), In] string Name);


        [DispId(5)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdSelection Object);


        [DispId(100)]
        void FreeAll();


        /// <summary>
        /// Takes a name and a filter object made by CreateFilter, and returns the resulting
        /// selection.
        /// </summary>
        [DispId(101)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdSelection FilterSelect([MarshalAs(UnmanagedType.BStr), In] string Name, [In, MarshalAs(UnmanagedType.Interface)] vdFilterObject filter);


        /// <summary>
        /// Types and Layers are passed as VARIANTs, so the caller may supply whatever value shapes
        /// the engine accepts.
        /// </summary>
        [DispId(0xfe3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdFilterObject CreateFilter([MarshalAs(UnmanagedType.Struct), In] object Types, [MarshalAs(UnmanagedType.Struct), In] object Layers);
    }

    /// <summary>
    /// A single-line text entity. Position, height, rotation, style name, string, justification and
    /// width factor are all read and written through paired get and set accessors that share one
    /// dispatch id each.
    /// </summary>
    [ComImport, Guid("AA2F8F3E-97CB-43D5-B9CA-62E1F1050428")]
    public interface vdText
    {

        /// <summary>
        /// The insertion point is a VARIANT in both directions, so values read from it must be cast
        /// or unpacked before use.
        /// </summary>
        object InsertionPoint
        {
            [DispId(20)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [DispId(20)]
            [param: MarshalAs(UnmanagedType.Struct), In]
            set;
        }


        double Height
        {
            [DispId(0x15)]
            get;
            [DispId(0x15)]
            [param: In]
            set;
        }


        double Rotation
        {
            [DispId(0x16)]
            get;
            [DispId(0x16)]
            [param: In]
            set;
        }


        string StyleName
        {
            [DispId(0x17)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0x17)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        string TextString
        {
            [DispId(0x18)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0x18)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        VdConstVerJust VerJustify
        {
            [DispId(0x19)]
            get;
            [DispId(0x19)]
            [param: In]
            set;
        }


        /// <summary>
        /// VdConstHorJust values are not contiguous (left 0, right 2, center 6, aligned 0x67, fit
        /// 0x69), so they cannot be stepped through as a range of integers.
        /// </summary>
        VdConstHorJust HorJustify
        {
            [DispId(0x1a)]
            get;
            [DispId(0x1a)]
            [param: In]
            set;
        }


        /// <summary>
        /// Returns the text's box as a VARIANT.
        /// </summary>
        [DispId(0x1b)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetTextBox();

        /// <summary>
        /// Uses dispatch id 0xec7, the same id as vdTextstyle.WidthFactor.
        /// </summary>
        double WidthFactor
        {
            [DispId(0xec7)]
            get;
            [DispId(0xec7)]
            [param: In]
            set;
        }
    }

    /// <summary>
    /// A text style record that holds font files, name, height, flags and width factor. Deleted can
    /// be both read and set.
    /// </summary>
    [ComImport, Guid("789CECF1-072B-4E1D-8968-CEE861EE9FE2")]
    public interface vdTextstyle
    {

        /// <summary>
        /// Marshalled as IDispatch, so the returned object can only be used through late binding or
        /// a cast to a known interface.
        /// </summary>
        object WrapperObject
        {
            [DispId(0x177a)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }


        bool Deleted
        {
            [DispId(0x1000)]
            get;
            [DispId(0x1000)]
            [param: In]
            set;
        }


        string FontFile
        {
            [DispId(15)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(15)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        string StyleName
        {
            [DispId(0x10)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0x10)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        double Height
        {
            [DispId(0x11)]
            get;
            [DispId(0x11)]
            [param: In]
            set;
        }


        short Extra
        {
            [DispId(0x13)]
            get;
            [DispId(0x13)]
            [param: In]
            set;
        }


        string BigFontFile
        {
            [DispId(0xec5)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0xec5)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        VdConstTextstyleFlag flag
        {
            [DispId(0xec6)]
            get;
            [DispId(0xec6)]
            [param: In]
            set;
        }


        double WidthFactor
        {
            [DispId(0xec7)]
            get;
            [DispId(0xec7)]
            [param: In]
            set;
        }
    }

    /// <summary>
    /// Collection of text styles. Start and Next use dispatch ids 0x3e9 and 0x3ed, the same values
    /// (1001 and 1005) that vdSelection uses.
    /// </summary>
    [ComImport, Guid("B3EDBFA6-3565-4574-9611-BBE615D819E8"), DefaultMember("Item")]
    public interface vdTextstyles : System.Collections.IEnumerable
    {

        vdTextstyle Start
        {
            [DispId(0x3e9)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        vdTextstyle Next
        {
            [DispId(0x3ed)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdTextstyle Add([MarshalAs(UnmanagedType.BStr), In] string Name);


        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdTextstyle FindName([MarshalAs(UnmanagedType.BStr), In] string Name);


        [DispId(5)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdTextstyle Object);
    }

    /// <summary>
    /// Engine helpers for interactive picking, colour, line type and line weight dialogs,
    /// coordinate conversion, unit formatting and geometry.
    /// </summary>
    [ComImport, Guid("F141BCF5-BD11-42D6-B98D-1F0C7226F0B2")]
    public interface vdUtility
    {

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetLine([MarshalAs(UnmanagedType.Struct), In] object referencePoint);


        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetPoint();


        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetCorner([MarshalAs(UnmanagedType.Struct), In] object referencePoint);


        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetDist([MarshalAs(UnmanagedType.Struct), In] object referencePoint);


        /// <summary>
        /// PickPoint is passed both in and out, so the caller's variable may hold a different
        /// VARIANT after the call returns.
        /// </summary>
        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdFigure GetEntity([MarshalAs(UnmanagedType.Struct), In, Out] ref object PickPoint);


        [DispId(10)]
        short GetColorDlg([In] short EnableExtraButtons, [In] short colorNo, [MarshalAs(UnmanagedType.BStr), In] string ButtonCaption);


        /// <summary>
        /// WorldToCCS and CCSToWorld convert the point or object in place through the ref VARIANT
        /// and return nothing.
        /// </summary>
        [DispId(12)]
        void WorldToCCS([MarshalAs(UnmanagedType.Struct), In, Out] ref object PointOrObject);


        [DispId(13)]
        void CCSToWorld([MarshalAs(UnmanagedType.Struct), In, Out] ref object PointOrObject);


        /// <summary>
        /// The text comes back through the ref BSTR, and the bool result is returned separately
        /// from it.
        /// </summary>
        [DispId(14)]
        bool GetString([MarshalAs(UnmanagedType.BStr), In, Out] ref string String);


        [DispId(20)]
        double geomAngle([MarshalAs(UnmanagedType.Struct), In] object p1, [MarshalAs(UnmanagedType.Struct), In] object p2);


        [DispId(25)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdxyzlist OffsetPoints([MarshalAs(UnmanagedType.Interface), In] vdxyzlist PointsArray, [MarshalAs(UnmanagedType.Struct), In] object SideToOffset, [In] double OffsetDistance);


        [DispId(0x23)]
        VdConstLineWeight GetLineWeightDlg([In] VdConstLineWeight defaultValue);


        /// <summary>
        /// The linear conversions pair a VdConstLunits unit with a precision. The angular ones
        /// below also take a base and a Direction.
        /// </summary>
        [DispId(0xed3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LReal2StringUnits([In] double Value, [In] VdConstLunits unit, [In] int precision);


        [DispId(0xed4)]
        double LStringUnits2Real([MarshalAs(UnmanagedType.BStr), In] string StringValue, [In] VdConstLunits unit, [In] int precision);


        [DispId(0xed5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string AReal2StringUnits([In] double Value, [In] VdConstAunits unit, [In] int precision, [In] double @base, [In] int Direction);


        [DispId(0xed6)]
        double AStringUnits2Real([MarshalAs(UnmanagedType.BStr), In] string StringValue, [In] VdConstAunits unit, [In] int precision, [In] double @base, [In] int Direction);


        [DispId(0xfc8)]
        int GetLineTypeDlg([In] int defaultValue, [In] bool addLayerLType);


        /// <summary>
        /// Joins the figures of a selection into a single vdPolyline. When the caller omits
        /// equality, it defaults to about 1e-6.
        /// </summary>
        [DispId(0x13af)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdPolyline JoinSelection([MarshalAs(UnmanagedType.Interface), In] vdSelection SelectionSet, [In] double equality = 9.999999974752427E-07);


        [DispId(0x13d0)]
        double geomRadToDegrees([In] double inval);
    }

    /// <summary>
    /// Collection of named extended properties. They are created through AddXProperty, looked up
    /// with FindName and cleared with EraseAll.
    /// </summary>
    [ComImport, Guid("B0829AEB-1263-4074-B5BE-14A8A7A09383"), DefaultMember("Item")]
    public interface vdXProperties : System.Collections.IEnumerable
    {

        vdXProperty Start
        {
            [DispId(0x3e9)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        vdXProperty Next
        {
            [DispId(0x3ed)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }


        [DispId(5)]
        bool RemoveItem([MarshalAs(UnmanagedType.Interface), In] vdXProperty Object);


        [DispId(100)]
        void EraseAll();


        /// <summary>
        /// Value is passed as a VARIANT together with a VdConstXPropType.
        /// </summary>
        [DispId(0x65)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdXProperty AddXProperty([MarshalAs(UnmanagedType.BStr), In] string Name, [In] VdConstXPropType Type, [MarshalAs(UnmanagedType.Struct), In] object Value);


        [DispId(0x67)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdXProperty FindName([MarshalAs(UnmanagedType.BStr), In] string Name);
    }

    /// <summary>
    /// Name uses dispatch id 0, the COM default member, which matches DefaultMember("Name").
    /// </summary>
    [ComImport, Guid("BF034D52-5E8A-4972-97E8-BA70AB7B5C65"), DefaultMember("Name")]
    public interface vdXProperty
    {

        string Name
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0)]
            [param: MarshalAs(UnmanagedType.BStr), In]
            set;
        }


        object Value
        {
            [DispId(1)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [DispId(1)]
            [param: MarshalAs(UnmanagedType.Struct), In]
            set;
        }


        VdConstXPropType Type
        {
            [DispId(2)]
            get;
            [DispId(2)]
            [param: In]
            set;
        }
    }

    /// <summary>
    /// A single point whose x, y and z are each read and set through their own dispatch id.
    /// </summary>
    [ComImport, Guid("47795E3C-D752-4DDA-B05E-A56197356789")]
    public interface vdxyz
    {

        double x
        {
            [DispId(1)]
            get;
            [DispId(1)]
            [param: In]
            set;
        }


        double y
        {
            [DispId(2)]
            get;
            [DispId(2)]
            [param: In]
            set;
        }


        double z
        {
            [DispId(3)]
            get;
            [DispId(3)]
            [param: In]
            set;
        }
    }

    /// <summary>
    /// An indexed list of points that can also be walked with foreach. The indexer is settable as
    /// well as gettable.
    /// </summary>
    [ComImport, Guid("0452E7C0-A9DC-4479-9966-94072FA6359E")]
    public interface vdxyzlist : System.Collections.IEnumerable
    {

        vdxyz this[[In] int Index]
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(0)]
            [param: MarshalAs(UnmanagedType.Interface), In]
            set;
        }

        /// <summary>
        /// Unlike vdSelections.Count, this Count has a setter as well as a getter.
        /// </summary>
        int Count
        {
            [DispId(1)]
            get;
            [DispId(1)]
            [param: In]
            set;
        }


        /// <summary>
        /// Every coordinate defaults to 0.0, so calling Add() with no arguments passes the point
        /// (0, 0, 0).
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        vdxyz Add([In] double x = 0.0, [In] double y = 0.0, [In] double z = 0.0);
    }
}
