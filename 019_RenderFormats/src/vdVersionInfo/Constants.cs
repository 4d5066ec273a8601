namespace vdVersionInfo
{
    using System;
    

    /// <summary>
    /// Version strings and library identifiers shared by the component libraries; all are
    /// compile-time constants, so they are copied into each assembly that uses them and changes
    /// need a rebuild of those assemblies.
    /// </summary>
    internal static class Constants
    {
        const string Major = "6";
        /// <summary>
        /// Minor, the revision parts and build are shared by every version string below, so
        /// changing one here moves all of them together.
        /// </summary>
        const string Minor = "6028";        
        const string RevisionMajor = "1";
        const string RevisionBuild = "1";       

        /// <summary>
        /// Built from the four parts, for example "6" + "." + "6028" + "." + "1" + "." + "1" gives
        /// "6.6028.1.1".
        /// </summary>
        internal const string Standard = Major + "." + Minor + "." + RevisionMajor + "." + RevisionBuild;
        /// <summary>
        /// Same as Standard but with major part 3, giving "3.6028.1.1".
        /// </summary>
        internal const string Converter = "3" + "." + Minor + "." + RevisionMajor + "." + RevisionBuild;
        /// <summary>
        /// Same pattern with major part 4, giving "4.6028.1.1".
        /// </summary>
        internal const string Converter4 = "4" + "." + Minor + "." + RevisionMajor + "." + RevisionBuild;
        /// <summary>
        /// The build value is the minor number alone, "6028".
        /// </summary>
        internal const string build = Minor;

        /// <summary>
        /// The global constant for mivitro actions libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_ACTIONS_LIB = "963BC29C-6F91-433a-88ED-59F08D1C7141";
        /// <summary>
        /// The global constant for geometry libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_GEOMETRY_LIB = "97F70494-3355-4d25-8A9B-26E5CD846E50";
        /// <summary>
        /// The global constant for render libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_RENDER_LIB = "977F5B5D-8198-4f41-B2CB-25B742DF61ED";
        /// <summary>
        /// The global constant for serialization libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_SERIALIZE_LIB = "729F1920-2308-4618-BB59-AA1B14342BE3";
        /// <summary>
        /// The global constant for professional libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_PROFESSIONAL_LIB = "CFF8A530-61BE-4416-8EB3-047160921536";
        /// <summary>
        /// The global constant for vdraw pro 5 controls libary..
        /// </summary>
        internal const string GUID_VECTRODRAW_VDRAWPRO5_LIB = "A30F13D7-6CF3-4a55-B871-C5450A3EB5AE";
        /// <summary>
        /// The global constant for vdpro control libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_VDPROCONTROL_LIB = "9999A075-5AF6-4E1C-8942-FBF0FFFEC282";
        /// <summary>
        /// The global constant for vdcommandline libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_VDCOMMANDLINE_LIB = "bc0af5af-4600-4e90-910c-adda88e55613";
        /// <summary>
        /// The global constant for vdscrollable libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_VDSCROLLABLE_LIB = "146d8567-ab40-4a82-8fbb-ac2e92448ff5";
        /// <summary>
        /// The global constant for vdpropertygrid libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_VDROPERTYGRID_LIB = "3aeb0489-57c7-44ca-8728-1b0e590a7cad";
        /// <summary>
        /// The global constant for vdRay libary.
        /// </summary>
        internal const string GUID_VECTRODRAW_VDRAY_LIB = "88f8ac51-c77d-43f0-a815-df89f35962fb";
    }
}
