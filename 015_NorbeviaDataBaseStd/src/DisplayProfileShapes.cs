/*
 * Keeps a lookup table from each profile-shape value to a ProfileShape entry that carries its
 * display text, and answers name lookups from it. The table starts empty, so InitList must run
 * before GetDisplayName can return anything but the fallback text, and before GetDisplayShapeList
 * yields any entries. Because the table is a SortedList keyed by the enum, entries are ordered by
 * the enum's underlying values, not by the order in which InitList adds them.
 */
using System.Collections;

namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Display profile shapes class
    /// </summary>
    public class DisplayProfileShapes
    {
        /// <summary>
        /// Each key is an EProfileShape and can appear only once, since SortedList.Add throws on a
        /// key that is already present.
        /// </summary>
        private SortedList m_aProfileShapes = new SortedList();

        /// <summary>
        /// Get display name of a profile shape
        /// </summary>
        /// <param name="eShape">Profile shape</param>
        /// <returns>Display name of EProfileShape</returns>
        public string GetDisplayName(EProfileShape eShape)
        {
            // Fallback returned when the shape has no entry, for example Undefined, which InitList
            // never adds, or any shape before InitList has run.
            string strDisplayName = "Undefined";
            // The SortedList indexer returns null for a missing key instead of throwing, and the
            // as-cast turns a value of another type into null, so both cases end at the fallback.
            ProfileShape oProShape = m_aProfileShapes[eShape] as ProfileShape;
            if (oProShape != null)
            {
                strDisplayName = oProShape.DisplayName;
            }
            return strDisplayName;
        }

        /// <summary>
        /// Get list of profile shapes
        /// </summary>
        /// <returns>List of profile shapes</returns>
        public SortedList GetDisplayShapeList()
        {
            // Returns the live table, not a copy: a caller that adds or removes entries changes
            // what GetDisplayName finds, and a later InitList discards those changes.
            return m_aProfileShapes;
        }

        /// <summary>
        /// Initialise display list
        /// </summary>
        /// <returns>True if successful</returns>
        public bool InitList()
        {
            // Clearing first lets InitList run again without Add throwing on keys that are already
            // present.
            m_aProfileShapes.Clear();
            // The entries are added in reverse alphabetical order, but the SortedList reorders
            // them by enum value, so moving these lines does not change the order of enumeration;
            // adding the same shape twice would throw ArgumentException.
            m_aProfileShapes.Add(EProfileShape.WW, new ProfileShape(EProfileShape.WW, "WW"));
            m_aProfileShapes.Add(EProfileShape.WT, new ProfileShape(EProfileShape.WT, "WT"));
            m_aProfileShapes.Add(EProfileShape.W, new ProfileShape(EProfileShape.W, "W"));
            m_aProfileShapes.Add(EProfileShape.UP, new ProfileShape(EProfileShape.UP, "UP"));
            m_aProfileShapes.Add(EProfileShape.UCT, new ProfileShape(EProfileShape.UCT, "UCT"));
            m_aProfileShapes.Add(EProfileShape.UC, new ProfileShape(EProfileShape.UC, "UC"));
            m_aProfileShapes.Add(EProfileShape.UBT, new ProfileShape(EProfileShape.UBT, "UBT"));
            m_aProfileShapes.Add(EProfileShape.UB, new ProfileShape(EProfileShape.UB, "UB"));
            m_aProfileShapes.Add(EProfileShape.Tube, new ProfileShape(EProfileShape.Tube, "Tube"));
            m_aProfileShapes.Add(EProfileShape.Double_Tee, new ProfileShape(EProfileShape.Double_Tee, "Double Tee"));
            m_aProfileShapes.Add(EProfileShape.Invert_Tee, new ProfileShape(EProfileShape.Invert_Tee, "Invert Tee"));
            m_aProfileShapes.Add(EProfileShape.Tee, new ProfileShape(EProfileShape.Tee, "Tee"));
            m_aProfileShapes.Add(EProfileShape.ST, new ProfileShape(EProfileShape.ST, "ST"));
            m_aProfileShapes.Add(EProfileShape.S, new ProfileShape(EProfileShape.S, "S"));
            m_aProfileShapes.Add(EProfileShape.RoundBar, new ProfileShape(EProfileShape.RoundBar, "Round Bar"));
            m_aProfileShapes.Add(EProfileShape.Square, new ProfileShape(EProfileShape.Square, "Square"));
            m_aProfileShapes.Add(EProfileShape.Rectangular, new ProfileShape(EProfileShape.Rectangular, "Rectangular"));
            m_aProfileShapes.Add(EProfileShape.Trapezoidal, new ProfileShape(EProfileShape.Trapezoidal, "Trapezoidal"));
            m_aProfileShapes.Add(EProfileShape.Plate, new ProfileShape(EProfileShape.Plate, "Plate"));
            m_aProfileShapes.Add(EProfileShape.Pipe, new ProfileShape(EProfileShape.Pipe, "Pipe"));
            m_aProfileShapes.Add(EProfileShape.MT, new ProfileShape(EProfileShape.MT, "MT"));
            m_aProfileShapes.Add(EProfileShape.M, new ProfileShape(EProfileShape.M, "M"));
            m_aProfileShapes.Add(EProfileShape.Joist_LH, new ProfileShape(EProfileShape.Joist_LH, "LH Joist"));
            m_aProfileShapes.Add(EProfileShape.Joist_K_Bar, new ProfileShape(EProfileShape.Joist_K_Bar, "K Joist (Bar Web)"));
            m_aProfileShapes.Add(EProfileShape.Joist_K_Angle, new ProfileShape(EProfileShape.Joist_K_Angle, "K Joist (Anlge Web)"));
            m_aProfileShapes.Add(EProfileShape.Joist_DLH, new ProfileShape(EProfileShape.Joist_DLH, "DLH Joist"));
            m_aProfileShapes.Add(EProfileShape.JO, new ProfileShape(EProfileShape.JO, "JO"));
            m_aProfileShapes.Add(EProfileShape.I, new ProfileShape(EProfileShape.I, "I"));
            m_aProfileShapes.Add(EProfileShape.HSS_Round, new ProfileShape(EProfileShape.HSS_Round, "HSS Round"));
            m_aProfileShapes.Add(EProfileShape.HSS_Rect, new ProfileShape(EProfileShape.HSS_Rect, "HSS"));
            m_aProfileShapes.Add(EProfileShape.HP, new ProfileShape(EProfileShape.HP, "HP"));
            m_aProfileShapes.Add(EProfileShape.Circular, new ProfileShape(EProfileShape.Circular, "Circular"));
            m_aProfileShapes.Add(EProfileShape.Channel_MC, new ProfileShape(EProfileShape.Channel_MC, "MC Channel"));
            m_aProfileShapes.Add(EProfileShape.Channel, new ProfileShape(EProfileShape.Channel, "C Channel"));
            m_aProfileShapes.Add(EProfileShape.Cellular, new ProfileShape(EProfileShape.Cellular, "Cellular"));
            m_aProfileShapes.Add(EProfileShape.Castellated, new ProfileShape(EProfileShape.Castellated, "Castellated"));
            m_aProfileShapes.Add(EProfileShape.B, new ProfileShape(EProfileShape.B, "B"));
            m_aProfileShapes.Add(EProfileShape.Angle_Double, new ProfileShape(EProfileShape.Angle_Double, "Double Angle"));
            m_aProfileShapes.Add(EProfileShape.Angle, new ProfileShape(EProfileShape.Angle, "Angle"));
            // Nothing in the method reports failure: an exception from Add propagates to the
            // caller instead of turning into false.
            return true;
        }
    }
}
