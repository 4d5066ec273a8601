namespace VDrawI5 {
    using System;
    using System.Reflection;
    using System.Runtime.InteropServices;

    /// <summary>
    /// [ComImport] with only a Guid declares this as an existing COM interface; the Guid must match
    /// the interface the control registers, or casting a returned object to this type fails.
    /// </summary>
    [GuidAttribute("225AD6A6-FAEE-4499-9A2C-CBFCB8298DB4")][ComImport]
    public interface vdDimension {
        /// <summary>
        /// Calls go through IDispatch by DispId, so each id must stay exactly as the control
        /// defines it; reordering members does not matter, but changing an id calls a different
        /// member.
        /// </summary>
        [DispId(11)]
        void Invalidate();

        /// <summary>
        /// Get/Set contains the definition coordinate system of the primitive, in double values [x,y,z]
        /// </summary>
        object DefPoint1 {
            // MarshalAs Struct marshals the value as a VARIANT, so a point crosses COM as a boxed
            // array of doubles rather than a typed .NET structure.
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(20)]
            get;
            // Getter and setter share the same DispId because late-bound COM addresses a property
            // by one id and picks get or put by the call kind; splitting them would break the
            // mapping.
            [DispId(20)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Get/Set Contains the definition coordinate system of the primitive, in double values [x,y,z]
        /// </summary>
        object DefPoint2 {
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(21)]
            get;
            [DispId(21)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Get/Set For dimension offset (the offset of the dimensioning text from the dimensioning line)
        /// </summary>
        object TextPosition {
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(22)]
            get;
            [DispId(22)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Get/Set For the offset of the dimensioning line from DefPoint1 and DefPoint2
        /// </summary>
        object LinePosition {
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(23)]
            get;
            [DispId(23)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Get/Set the name of dimension style(VdDimstyle)
        /// </summary>
        string StyleName {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(24)]
            get;
            [DispId(24)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Get/Set the dimension text
        /// </summary>
        string dimText {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(25)]
            get;
            [DispId(25)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Get/Set the type of dimension
        /// </summary>
        [DispId(26)]
        VdConstDimType dimType {
            // The DispId sits on the property itself here, so the getter and setter inherit it;
            // this is equivalent to the per-accessor form used for the point properties.
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Get/Set the dimension rotation
        /// </summary>
        [DispId(27)]
        double Rotation {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// The dimension style the dimension is drawn with.
        /// </summary>
        vdDimstyle Style {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Get the dimension length
        /// (Read Only)
        /// </summary>
        [DispId(28)]
        double DimLength {
            // There is no setter, so the length can only change through the definition points or
            // the dimension type.
            get;
        }

        /// <summary>
        /// Gets a value that overwrites for the specified variable
        /// </summary>
        /// <param name="idtype">The value to overwrite</param>
        /// <returns>The value that overwrites</returns>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(3702)]
        object GetDimOverWriteValue([In] VdConstDimOverWrite idtype);

        /// <summary>
        /// Sets a value that overwrites for the specified variable
        /// </summary>
        /// <param name="idtype">The value to overwrite</param>
        /// <param name="nvalue">The new value</param>
        ///<example>
        ///  <code>
        /////...initializations
        ///Dim ext As vdDimension
        ///'//...initializations
        /// ext.SetDimOverWriteValue(VdConstDimOverWrite.VdDimOverWrite_DIMLDRBLK, "Open30")
        ///'//...
        /// </code>
        ///</example>
        [DispId(3703)]
        void SetDimOverWriteValue([In] VdConstDimOverWrite idtype, [In][MarshalAs(UnmanagedType.Struct)] object nvalue);

        /// <summary>
        /// Gets or sets the third point that defines a dimension
        /// </summary>
        object DefPoint3 {
            // The third and fourth points use ids far from the first two, so they must not be
            // renumbered to follow on from them.
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(4058)]
            get;
            [DispId(4058)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Gets or sets the fourth point that defines a dimension
        /// </summary>
        object DefPoint4 {
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(4059)]
            get;
            [DispId(4059)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

    }

    /// <summary>
    /// A separate Guid identifies the style interface; dimensions refer to a style only by name
    /// through StyleName, not by holding this object.
    /// </summary>
    [GuidAttribute("351BDD26-1A32-4462-9A7A-C4BE407F4F63")][ComImport]
    public interface vdDimstyle {
        /// <summary>
        /// Style changes made through the setters below may need Update before dimensions drawn
        /// with this style show them.
        /// </summary>
        [DispId(12)]
        void Update();

        /// <summary>
        /// Get/Set Determines whether a style is deleted
        /// true    -&gt; The dimension style is deleted
        /// false   -&gt; The dimension style is not deleted
        /// </summary>
        bool Deleted {
            // Deleted is a flag on the style object, which is distinct from taking it out of the
            // collection with RemoveItem.
            [DispId(4096)]
            get;
            [DispId(4096)]
            [param: In]
            set;
        }

        /// <summary>
        /// Gets or sets the name of the dimension style
        /// </summary>
        string StyleName {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(16)]
            get;
            [DispId(16)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Gets or sets the size of dimension arrowheads as a multiple of the dimension text height
        /// </summary>
        [DispId(19)]
        double ArrowSize {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets or sets the text style for dimension text
        /// </summary>
        [DispId(20)]
        string TextStyle {
            // TextStyle sets MarshalAs on its accessors but takes its DispId from the property, so
            // both accessors use id 20.
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Gets or sets the Height of dimensioning text
        /// </summary>
        [DispId(21)]
        double TextHeight {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets or sets the text offset from the text offset line. This text must be 0 or more
        /// </summary>
        [DispId(22)]
        double TextDist {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets or sets the fit dimension text inside dimension line or to move along the dimension line to a new location
        /// </summary>
        [DispId(23)]
        short TextHorJust {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets or sets the alignment for dimension text along the vertical axis
        /// </summary>
        [DispId(24)]
        VdConstDimTextVerJust TextVerJust {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets the color of the text
        /// </summary>
        [DispId(26)]
        vdColor TextColor {
            // The color properties have no setter; callers change a color by modifying the
            // returned vdColor object, not by assigning a new one.
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Gets the color of the extended line
        /// </summary>
        [DispId(27)]
        vdColor ExtLineColor {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Gets/Sets the distance of the the extended line from defpoint1
        /// </summary>
        [DispId(28)]
        double ExtLineDist1 {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets/Sets the distance of the the extended line from defpoint2
        /// </summary>
        [DispId(29)]
        double ExtLineDist2 {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets/Sets the visibility of the extended line
        /// </summary>
        [DispId(30)]
        bool ExtLineVisible {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Number of decimals
        /// </summary>
        [DispId(32)]
        short DecimalPrecision {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets/Sets the Linear Scale Factor of the lenght
        /// </summary>
        [DispId(33)]
        double LinearScaleFactor {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Determines whether the dimension line is invisible
        /// </summary>
        [DispId(3791)]
        bool LineIsInvisible {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Determines the angle units
        /// </summary>
        [DispId(3792)]
        VdConstAunits DimAunit {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Number of decimals for angles
        /// </summary>
        [DispId(3793)]
        short DimAdec {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Determines the units of the dimension
        /// </summary>
        [DispId(3794)]
        VdConstLunits DimLunit {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Enable dimension tolerances
        /// </summary>
        [DispId(3799)]
        bool DimTol {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Plus tolerance for dimension tolerance value specifies
        /// </summary>
        [DispId(3701)]
        double DimTp {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Minus tolerance for dimension tolerance values
        /// </summary>
        [DispId(3710)]
        double DimTm {
            get;
            [param: In]
            set;
        }

        /// <summary>
        /// Gets the color of the dimension line
        /// </summary>
        [DispId(5044)]
        vdColor DimLineColor {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

    }

    /// <summary>
    /// DefaultMember Item lets late-bound callers index the collection without naming a member, and
    /// IEnumerable lets foreach walk it through the COM enumerator.
    /// </summary>
    [DefaultMemberAttribute("Item")][GuidAttribute("0B5A0DF9-B1BA-41CA-8CEE-95706A7FA354")][ComImport]
    public interface vdDimstyles : System.Collections.IEnumerable {
        /// <summary>
        /// Gets the start dimension style
        /// </summary>
        [DispId(1001)]
        vdDimstyle Start {
            // Start, Last, Next and Previous form a cursor-style walk; Next and Previous take no
            // argument, so they move relative to a position held inside the collection.
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Gets the last dimension style
        /// </summary>
        [DispId(1002)]
        vdDimstyle Last {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Gets the next dimstyle
        /// </summary>
        [DispId(1005)]
        vdDimstyle Next {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Gets the previous dimension style
        /// </summary>
        [DispId(1006)]
        vdDimstyle Previous {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Adds a new dimension style
        /// </summary>
        /// <param name="Name">The name of the dimension style</param>
        /// <returns>The dimension style, if it is successfully created, otherwise it returns null</returns>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(2)]
        vdDimstyle Add([In][MarshalAs(UnmanagedType.BStr)] string Name);

        /// <summary>
        /// Returns a dimension style by name
        /// </summary>
        /// <param name="Name">The name of the dimension style</param>
        /// <returns>The dimension style</returns>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        vdDimstyle FindName([In][MarshalAs(UnmanagedType.BStr)] string Name);

        /// <summary>
        /// RemoveItem takes the style object itself, so a caller holding only a name must fetch the
        /// style with FindName first.
        /// </summary>
        [DispId(5)]
        bool RemoveItem([In][MarshalAs(UnmanagedType.Interface)] vdDimstyle Object);
    }
}
