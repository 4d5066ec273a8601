using System;


namespace vdVersionInfo
{
    ///<summary>Contains the com assemlby GUIDs</summary>
	internal static class Constants
    {
        private const string Major = "6";
        private const string Minor = "6028";
        private const string RevisionMajor = "1";
        private const string RevisionBuild = "1";

        /// <summary>
        /// Composed from the four parts above, giving "6.6028.1.1"; edit those parts rather than
        /// this line.
        /// </summary>
        internal const String Standard = Major + "." + Minor + "." + RevisionMajor + "." + RevisionBuild;

        /// <summary>
        /// Written as literals sharing build 6028 with Standard; they do not follow edits to Minor,
        /// so keep them in step by hand.
        /// </summary>
        internal const String Converter = "3.6028.1.1";
        internal const String Converter4 = "4.6028.1.1";
        internal const String build = "6028";


        /// <summary>
        /// Component identifiers of the toolkit's libraries in GUID text form; each must stay
        /// exactly as written and distinct from the others.
        /// </summary>
        internal const string GUID_VECTRODRAW_ACTIONS_LIB = "963BC29C-6F91-433a-88ED-59F08D1C7141";
		internal const string GUID_VECTRODRAW_GEOMETRY_LIB = "97F70494-3355-4d25-8A9B-26E5CD846E50";
		internal const string GUID_VECTRODRAW_RENDER_LIB = "977F5B5D-8198-4f41-B2CB-25B742DF61ED";
		internal const string GUID_VECTRODRAW_SERIALIZE_LIB = "729F1920-2308-4618-BB59-AA1B14342BE3";
		internal const string GUID_VECTRODRAW_PROFESSIONAL_LIB = "CFF8A530-61BE-4416-8EB3-047160921536";
        internal const string GUID_VECTRODRAW_VDRAWPRO5_LIB = "A30F13D7-6CF3-4a55-B871-C5450A3EB5AE";
        internal const string GUID_VECTRODRAW_VDPROCONTROL_LIB = "9999A075-5AF6-4E1C-8942-FBF0FFFEC282";
		internal const string GUID_VECTRODRAW_VDCOMMANDLINE_LIB = "bc0af5af-4600-4e90-910c-adda88e55613";
		internal const string GUID_VECTRODRAW_VDSCROLLABLE_LIB = "146d8567-ab40-4a82-8fbb-ac2e92448ff5";
		internal const string GUID_VECTRODRAW_VDROPERTYGRID_LIB = "3aeb0489-57c7-44ca-8728-1b0e590a7cad";
        internal const string GUID_VECTRODRAW_VDRAY_LIB = "88f8ac51-c77d-43f0-a815-df89f35962fb";
	}
}
