/*
 * Holds the size of a concrete cross-section on top of the ID, name, material and shape kept by
 * Section, and decides whether two such sections have the same dimensions. The four dimensions are
 * plain stored values. DoDimensionsMatch reads the Shape inherited from Section to choose which of
 * them to compare, so Shape has to be set before the check can report a match. Both constructors
 * fix the material as concrete, while the shape stays Undefined until a caller sets it.
 */
using System;

namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Concrete section class
    /// </summary>
    public class ConcreteSection : Section
    {
        /// <summary>
        /// Dimensions default to 0 and accept any value, negatives included; nothing ties them to
        /// the shape except the comparisons in DoDimensionsMatch.
        /// </summary>
        private double m_dDepth;
        private double m_dDiam_Width;
        private double m_dSlabDepth;
        private double m_dStemWidth;

        /// <summary>
        /// Constructor
        /// </summary>
        public ConcreteSection()
        {
            // Section's parameterless constructor runs first and leaves the material Undefined, so
            // this line replaces it; the shape stays Undefined and the name null.
            m_eMatType = EMaterialType.Concrete;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="lSectionID">Section ID</param>
        /// <param name="strName">Section name</param>
        public ConcreteSection(long lSectionID, string strName)
            : base(lSectionID, EMaterialType.Concrete, strName)
        {
        }

        /// <summary>
        /// Check if dimensions (Excluding area and IYY) match
        /// </summary>
        /// <param name="oConcSection">Section to check</param>
        /// <returns>True if same sizes</returns>
        public bool DoDimensionsMatch(ConcreteSection oConcSection)
        {
            // Absolute tolerance in the same units as the dimensions, tested with a strict
            // less-than: widths 300.0 and 300.0009 differ by 0.0009 and match, while 300.0 and
            // 300.002 do not.
            double dPrecision = 0.001;
            // Starts false and is set true only by a case whose comparisons all pass, so differing
            // shapes, a shape with an empty case or the default branch all give false, even for
            // two identical sections.
            bool bMatch = false;
            // The argument must not be null, since its Shape is read before anything else;
            // sections of different shapes never match.
            if (oConcSection.Shape == Shape)
            {
                // Only Circular, Square, Rectangular, Tee and Invert_Tee compare anything; every
                // other shape breaks out with bMatch still false.
                switch (Shape)
                {
                    case EProfileShape.Angle:
                        break;
                    case EProfileShape.B:
                        break;
                    case EProfileShape.Castellated:
                        break;
                    case EProfileShape.Cellular:
                        break;
                    case EProfileShape.Channel:
                        break;
                    case EProfileShape.Channel_MC:
                        break;
                    case EProfileShape.Circular:
                        // A circle is fixed by its diameter alone, so only Diam_Width is compared
                        // here and in the Square case, and Depth is ignored even when it differs.
                        if (Math.Abs(oConcSection.Diam_Width - Diam_Width) < dPrecision)
                        {
                            bMatch = true;
                        }
                        break;
                    case EProfileShape.Double_Tee:
                        break;
                    case EProfileShape.HP:
                        break;
                    case EProfileShape.HSS_Round:
                        break;
                    case EProfileShape.HSS_Rect:
                        break;
                    case EProfileShape.I:
                        break;
                    case EProfileShape.Invert_Tee:
                        // Tee and Invert_Tee apply the same four checks, and all four must fall
                        // within tolerance: a stem width differing by 0.0005 still matches, one
                        // differing by 0.01 does not.
                        if (Math.Abs(oConcSection.Diam_Width - Diam_Width) < dPrecision &&
                            Math.Abs(oConcSection.Depth - Depth) < dPrecision &&
                            Math.Abs(oConcSection.StemWidth - StemWidth) < dPrecision &&
                            Math.Abs(oConcSection.SlabDepth - SlabDepth) < dPrecision)
                        {
                            bMatch = true;
                        }
                        break;
                    case EProfileShape.JO:
                        break;
                    case EProfileShape.Joist_DLH:
                        break;
                    case EProfileShape.Joist_K_Angle:
                        break;
                    case EProfileShape.Joist_K_Bar:
                        break;
                    case EProfileShape.Joist_LH:
                        break;
                    case EProfileShape.M:
                        break;
                    case EProfileShape.MT:
                        break;
                    case EProfileShape.Pipe:
                        break;
                    case EProfileShape.Plate:
                        break;
                    case EProfileShape.RoundBar:
                        break;
                    case EProfileShape.Rectangular:
                        // Width and depth must both agree, while StemWidth and SlabDepth are
                        // ignored for this shape.
                        if (Math.Abs(oConcSection.Diam_Width - Diam_Width) < dPrecision &&
                            Math.Abs(oConcSection.Depth - Depth) < dPrecision)
                        {
                            bMatch = true;
                        }
                        break;
                    case EProfileShape.S:
                        break;
                    case EProfileShape.ST:
                        break;
                    case EProfileShape.Square:
                        if (Math.Abs(oConcSection.Diam_Width - Diam_Width) < dPrecision)
                        {
                            bMatch = true;
                        }
                        break;
                    case EProfileShape.Tee:
                        if (Math.Abs(oConcSection.Diam_Width - Diam_Width) < dPrecision &&
                            Math.Abs(oConcSection.Depth - Depth) < dPrecision &&
                            Math.Abs(oConcSection.StemWidth - StemWidth) < dPrecision &&
                            Math.Abs(oConcSection.SlabDepth - SlabDepth) < dPrecision)
                        {
                            bMatch = true;
                        }
                        break;
                    case EProfileShape.Trapezoidal:
                        break;
                    case EProfileShape.Tube:
                        break;
                    case EProfileShape.UB:
                        break;
                    case EProfileShape.UBT:
                        break;
                    case EProfileShape.UC:
                        break;
                    case EProfileShape.UCT:
                        break;
                    case EProfileShape.UP:
                        break;
                    case EProfileShape.W:
                        break;
                    case EProfileShape.WT:
                        break;
                    case EProfileShape.WW:
                        break;
                    // Covers Undefined, Angle_Double and any other shape without its own case,
                    // returning false.
                    default:
                        break;
                }
            }
            return bMatch;
        }

        /// <summary>
        /// Depth (Total depth)
        /// </summary>
        public double Depth
        {
            get { return m_dDepth; }
            set { m_dDepth = value; }
        }

        /// <summary>
        /// Diameter (Circular), Width (Square, rectangular, tee), OD (Pipe, tube), 
        /// Major width (double angle shape)
        /// </summary>
        public double Diam_Width
        {
            get { return m_dDiam_Width; }
            set { m_dDiam_Width = value; }
        }

        /// <summary>
        /// Slab depth (Tee)
        /// </summary>
        public double SlabDepth
        {
            get { return m_dSlabDepth; }
            set { m_dSlabDepth = value; }
        }

        /// <summary>
        /// Stem width (Tee)
        /// </summary>
        public double StemWidth
        {
            get { return m_dStemWidth; }
            set { m_dStemWidth = value; }
        }
    }
}
