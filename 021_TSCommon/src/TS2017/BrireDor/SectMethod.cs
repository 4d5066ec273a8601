/*
 * Converts analysis bar cross-sections into TSCommon Section records and turns such records back
 * into Tekla profile strings. CreateSectionForMember takes the first subsection of a bar's start
 * profile, picks a type code and fills the SizeI slots. For double-tapered, non-standard and TC/LC
 * profiles it parses the profile name instead, through the ProfileController parsers.
 * ProfileToTekla first looks the section name up in a map loaded lazily from a conversion file
 * beside the application, and builds a string from the type code and SizeI only when that lookup
 * misses. The slot order written by the first method is the order the second reads, so the two
 * must change together.
 */
namespace TS2017.BrireDor
{
    using System;
    using System.Collections.Generic;
    using System.Reflection;
    using System.IO;
    using System.Globalization;
    using System.Windows.Forms;
    using Tekla.Structures.Analysis;

    using TSCommon;
    using Tekla.Structures.Model;

    /// <summary>
    /// The cached conversion map is the class's only state; every member is static.
    /// </summary>
    public static class SectMethod
    {
        #region 멤버들

        /// <summary>
        /// Backing store for mapToTeklaBySectionCode, keyed by the second column of the conversion
        /// file and holding the first. It stays null until the property is first read, then is kept
        /// for the life of the process even if loading failed.
        /// </summary>
        private static System.Collections.Generic.Dictionary<string, string> _mapToTeklaBySectionCode;
        #endregion

        #region 메소드

        /// <summary>
        /// subSection으로부터 Subsection Type 문자열을 가져옵니다. 예) "SB"
        /// </summary>
        /// <param name="subSection"></param>
        /// <returns></returns>
        private static string GetSubsectionType(AnalysisCrossSection profile, AnalysisSubSection subSection )
        {
            // GEN is the fallback code, returned for unlisted subsection types and whenever
            // reading the subsection throws.
            string subSectionType = "GEN";

            try
            {
                // Same type-to-code table as CreateSectionForMember, without reading any
                // dimensions; DoubleTee and HSection both give H, and LLSection and LRSection
                // share 2L.
                switch (subSection.Type)
                {
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Box:
                        subSectionType = "SB";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Circle:
                        subSectionType = "T";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.DblTapered:
                        subSectionType = "UDT";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.DoubleTee:
                        subSectionType = "H";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.HSection:
                        subSectionType = "H";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LSection:
                        subSectionType = "L";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Lip:
                        subSectionType = "Z";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Tapered:
                        subSectionType = "C";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Tubular:
                        subSectionType = "B";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.RectangleHS:
                        subSectionType = "SR";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.CircleHS:
                        subSectionType = "P";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.NonStandard:
                        // Only an RCDL name turns NonStandard into UDT here; the B_WLD, CC and ZZ
                        // names that CreateSectionForMember decodes still give GEN. An exception
                        // raised while reading the name is caught below and gives GEN.
                        if (profile.Name.StartsWith("RCDL"))
                            subSectionType = "UDT";
                        else
                            subSectionType = "GEN";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LLSection:
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LRSection:
                        subSectionType = "2L";
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.CCSection:
                        subSectionType = "2C";
                        break;
                    default:
                        subSectionType = "GEN";
                        break;
                }
            }
            catch (Exception)
            {
                subSectionType = "GEN";
            }

            return subSectionType;
        }

        /// <summary>
        /// Returns the first subsection of the profile, or null when the collection is empty; later
        /// subsections are ignored, so a multi-part profile is described by its first part only.
        /// </summary>
        private static AnalysisSubSection GetSubsection(AnalysisCrossSection profile)
        {
            AnalysisSubSection subSection = null;

            foreach (AnalysisSubSection curSubSection in profile.AnalysisSubSections)
            {
                subSection = curSubSection;
                break;
            }

            return subSection;
        }

        /// <summary>
        /// AnalysisBar 객체에 대한 단면을 구합니다.
        /// </summary>
        /// <param name="analysisBar"></param>
        /// <returns></returns>
        public static TSCommon.Object.Section CreateSectionForMember(AnalysisBar analysisBar)
        {
            // Builds the section from the bar's start profile only. Name, type code and SizeI
            // slots come from its first subsection or from its name, and the area and inertia
            // values are copied from ProfileStart at the end, so ProfileEnd is not read.
            TSCommon.Object.Section section = new TSCommon.Object.Section();

            // Reading the property here loads and caches the conversion file on first use, before
            // any section is built.
            if (mapToTeklaBySectionCode == null)
                return section;

            section.Name = analysisBar.ProfileStart.Name;

            // An empty profile name becomes "undefined", so the prefix checks below and the map
            // lookup in ProfileToTekla work on a non-empty name.
            if (section.Name == "")
                section.Name = "undefined";

            // GEN stays when the profile has no subsection or an unlisted type, unless the TC/LC
            // checks after the switch replace it.
            section.Type = "GEN";

            // With no subsection the switch is skipped and no SizeI slot is set here. The cases
            // below write indices up to 7, so SizeI must already hold at least eight entries.
            AnalysisSubSection subSection = GetSubsection(analysisBar.ProfileStart);
            if (subSection != null)
            {
                switch (subSection.Type)
                {
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Box:
                        section.Type = "SB";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Circle:
                        section.Type = "T";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.DblTapered:
                        section.Type = "UDT";

                        double dblh = 0;
                        double dblb1 = 0;
                        double dblb2 = 0;
                        double dblt1 = 0;
                        double dblt2 = 0;

                        // The dimensions come from the profile name, not the subsection. For
                        // RCDL10*400*210*16 the parser gives h 400, b1 and b2 (210 - 10) / 2 =
                        // 100, web 10 and flange 16, so SizeI becomes 400, 100, 100, 10, 16. A
                        // name with fewer than four numbers leaves all five at their initial 0.
                        ProfileController.GetDimensionsFromRCDL(section.Name, ref dblh, ref dblb1, ref dblb2, ref dblt1, ref dblt2);

                        section.SizeI[0] = dblh;
                        section.SizeI[1] = dblb1;
                        section.SizeI[2] = dblb2;
                        section.SizeI[3] = dblt1;
                        section.SizeI[4] = dblt2;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.DoubleTee:
                    // DoubleTee shares the H layout. Slots 4 and 5 repeat B and TF as a second
                    // flange, which sends a welded section into ProfileToTekla's unequal-flange
                    // branch: 400, 200, 8, 13 is written B_WLD_H400*200*200*8*13*13 when the name
                    // is not in the map.
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.HSection:
                        section.Type = "H";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        section.SizeI[4] = subSection.B;
                        section.SizeI[5] = subSection.TF;
                        section.SizeI[6] = subSection.R1;
                        section.SizeI[7] = subSection.R2;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LSection:
                        section.Type = "L";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Lip:
                        section.Type = "Z";
                        // Slot 1 stores B1 plus half the web, because the Z writer doubles slot 1
                        // and subtracts the web, which gives 2 * B1: B1 30 and TW 2 store 31,
                        // written back as width 60.
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B1 + subSection.TW / 2;
                        section.SizeI[2] = subSection.TW;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Tapered:
                        section.Type = "C";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        section.SizeI[4] = subSection.B;
                        section.SizeI[5] = subSection.TF;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.Tubular:
                        section.Type = "B";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.RectangleHS:
                        section.Type = "SR";
                        // Only H and B are stored; the SR writer later uses H alone.
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.CircleHS:
                        section.Type = "P";
                        // Diameter goes to slot 0 and wall thickness to slot 1, the two values the
                        // P writer formats.
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.TW;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.NonStandard:
                        // Non-standard profiles are decoded from the name by prefix, tested in the
                        // order below. The first match wins, and an unknown prefix gives GEN with
                        // no sizes.
                        if (section.Name.StartsWith("RCDL"))
                        {
                            section.Type = "UDT";

                            double nsdblh = 0;
                            double nsdblb1 = 0;
                            double nsdblb2 = 0;
                            double nsdblt1 = 0;
                            double nsdblt2 = 0;

                            ProfileController.GetDimensionsFromRCDL(section.Name, ref nsdblh, ref nsdblb1, ref nsdblb2, ref nsdblt1, ref nsdblt2);

                            section.SizeI[0] = nsdblh;
                            section.SizeI[1] = nsdblb1;
                            section.SizeI[2] = nsdblb2;
                            section.SizeI[3] = nsdblt1;
                            section.SizeI[4] = nsdblt2;
                        }
                        else if (section.Name.StartsWith("B_WLD_A"))
                        {
                            section.Type = "H";

                            double A_H = 0;
                            double A_B = 0;
                            double A_S = 0;
                            double A_T = 0;
                            double A_H1 = 0;
                            double A_H2 = 0;

                            // H1 and H2 are not filled, so slots 6 and 7 are 0 for this prefix.
                            // Slots 4 and 5 repeat B and T as an equal bottom flange.
                            ProfileController.GetDimensionsFromB_WLD_A(section.Name, ref A_H, ref A_B, ref A_S, ref A_T);

                            section.SizeI[0] = A_H;
                            section.SizeI[1] = A_B;
                            section.SizeI[2] = A_S;
                            section.SizeI[3] = A_T;

                            section.SizeI[4] = A_B;
                            section.SizeI[5] = A_T;

                            section.SizeI[6] = A_H1;
                            section.SizeI[7] = A_H2;
                        }
                        else if (section.Name.StartsWith("B_WLD_B"))
                        {
                            section.Type = "L";

                            double B_H = 0;
                            double B_B = 0;
                            double B_S = 0;
                            double B_T = 0;

                            ProfileController.GetDimensionsFromB_WLD_B(section.Name, ref B_H, ref B_B, ref B_S, ref B_T);

                            section.SizeI[0] = B_H;
                            section.SizeI[1] = B_B;
                            section.SizeI[2] = B_S;
                            section.SizeI[3] = B_T;
                        }
                        else if (section.Name.StartsWith("B_WLD_C"))
                        {
                            section.Type = "L";

                            double C_HB = 0;
                            double C_S = 0;

                            // B_WLD_C carries one leg size and one thickness, so both legs and
                            // both thicknesses get the same value: B_WLD_C100*8 gives 100, 100, 8,
                            // 8.
                            ProfileController.GetDimensionsFromB_WLD_C(section.Name, ref C_HB, ref C_S);

                            section.SizeI[0] = C_HB;
                            section.SizeI[1] = C_HB;
                            section.SizeI[2] = C_S;
                            section.SizeI[3] = C_S;
                        }
                        else if (section.Name.StartsWith("B_WLD_D"))
                        {
                            section.Type = "C";

                            double D_H = 0;
                            double D_B = 0;
                            double D_S = 0;
                            double D_T = 0;

                            ProfileController.GetDimensionsFromB_WLD_D(section.Name, ref D_H, ref D_B, ref D_S, ref D_T);

                            section.SizeI[0] = D_H;
                            section.SizeI[1] = D_B;
                            section.SizeI[2] = D_S;
                            section.SizeI[3] = D_T;
                        }
                        else if (section.Name.StartsWith("B_WLD_E"))
                        {
                            section.Type = "T";

                            double E_H = 0;
                            double E_B = 0;
                            double E_S = 0;
                            double E_T = 0;

                            ProfileController.GetDimensionsFromB_WLD_E(section.Name, ref E_H, ref E_B, ref E_S, ref E_T);

                            section.SizeI[0] = E_H;
                            section.SizeI[1] = E_B;
                            section.SizeI[2] = E_S;
                            section.SizeI[3] = E_T;
                        }
                        else if (section.Name.StartsWith("B_WLD_F"))
                        {
                            section.Type = "B";

                            double F_H = 0;
                            double F_B = 0;
                            double F_S = 0;
                            double F_T = 0;

                            ProfileController.GetDimensionsFromB_WLD_F(section.Name, ref F_H, ref F_B, ref F_S, ref F_T);

                            section.SizeI[0] = F_H;
                            section.SizeI[1] = F_B;
                            section.SizeI[2] = F_S;
                            section.SizeI[3] = F_T;
                        }
                        else if (section.Name.StartsWith("B_WLD_G"))
                        {
                            section.Type = "B";

                            double G_H = 0;
                            double G_B = 0;
                            double G_S = 0;
                            double G_T = 0;
                            double G_A = 0;

                            // Five numbers are needed here. The fifth goes to slot 4, which the B
                            // writer treats as B2; when it is above zero the writer picks the
                            // B_WLD_G prefix again.
                            ProfileController.GetDimensionsFromB_WLD_G(section.Name, ref G_H, ref G_B, ref G_S, ref G_T, ref G_A);

                            section.SizeI[0] = G_H;
                            section.SizeI[1] = G_B;
                            section.SizeI[2] = G_S;
                            section.SizeI[3] = G_T;
                            section.SizeI[4] = G_A;
                        }
                        else if (section.Name.StartsWith("B_WLD_H"))
                        {
                            section.Type = "H";

                            double H_H = 0;
                            double H_BO = 0;
                            double H_BU = 0;
                            double H_S = 0;
                            double H_TO = 0;
                            double H_TU = 0;
                            double H_H1 = 0;
                            double H_H2 = 0;

                            // The six name values are height, top width, bottom width, web, top
                            // thickness and bottom thickness. Slots 1 and 3 take the top flange
                            // and slots 4 and 5 the bottom, the layout the welded H writer prints
                            // back as B_WLD_H in the same order. Slots 6 and 7 stay 0.
                            ProfileController.GetDimensionsFromB_WLD_H(section.Name, ref H_H, ref H_BO, ref H_BU, ref H_S, ref H_TO, ref H_TU);

                            section.SizeI[0] = H_H;
                            section.SizeI[1] = H_BO;
                            section.SizeI[2] = H_S;
                            section.SizeI[3] = H_TO;

                            section.SizeI[4] = H_BU;
                            section.SizeI[5] = H_TU;

                            section.SizeI[6] = H_H1;
                            section.SizeI[7] = H_H2;
                        }
                        else if (section.Name.StartsWith("CC"))
                        {
                            // For CC200*75*20*2.3 the slots become 200, 2.3, 75, 0, 20, so slot 1
                            // holds the last number and slot 2 the second. ProfileToTekla has no
                            // CC case, so such a section converts only through the map.
                            string[] values = section.Name.Replace("CC", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
                            if (values.Length == 4)
                            {
                                section.Type = "CC";
                                section.SizeI[0] = ProfileController.AcquireDouble(values[0]);
                                section.SizeI[1] = ProfileController.AcquireDouble(values[3]);
                                section.SizeI[2] = ProfileController.AcquireDouble(values[1]);
                                section.SizeI[3] = 0.0;
                                section.SizeI[4] = ProfileController.AcquireDouble(values[2]);
                            }
                            else
                            {
                                section.Type = "GEN";
                            }
                        }
                        else if (section.Name.StartsWith("ZZ"))
                        {
                            // This reads the same four numbers as the CC branch, but stores width
                            // and thickness in the Lip layout (half the width plus half the
                            // thickness, then the thickness), so the Z writer gives the width back.
                            // SizeI[5] is fixed at 90. A count other than four falls back to GEN.
                            string[] values = section.Name.Replace("ZZ", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
                            if (values.Length == 4)
                            {
                                section.Type = "Z";
                                section.SizeI[0] = ProfileController.AcquireDouble(values[0]);
                                // For ZZ200*75*20*2.3, slot 1 is (75 + 2.3) / 2 = 38.65 and slot 2
                                // is 2.3. The Z writer computes 38.65 * 2 - 2.3 = 75 and produces
                                // Z200*75*2.3.
                                section.SizeI[1] = (ProfileController.AcquireDouble(values[1]) + ProfileController.AcquireDouble(values[3])) / 2;
                                section.SizeI[2] = ProfileController.AcquireDouble(values[3]);
                                section.SizeI[3] = 0.0;
                                section.SizeI[4] = ProfileController.AcquireDouble(values[2]);
                                section.SizeI[5] = 90;
                            }
                            else
                            {
                                section.Type = "GEN";
                            }
                        }
                        else
                        {
                            section.Type = "GEN";
                        }
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LLSection:
                        section.Type = "2L";
                        // LL and LR both give 2L, and LR swaps B and H into slots 0 and 1.
                        // ProfileToTekla has no 2L or 2C case, so these sections convert only
                        // through the map.
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        section.SizeI[4] = subSection.B1;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.LRSection:
                        section.Type = "2L";
                        section.SizeI[0] = subSection.B;
                        section.SizeI[1] = subSection.H;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        section.SizeI[4] = subSection.B1;
                        break;
                    case AnalysisSubSection.AnalysisSubSectionTypeEnum.CCSection:
                        section.Type = "2C";
                        section.SizeI[0] = subSection.H;
                        section.SizeI[1] = subSection.B;
                        section.SizeI[2] = subSection.TW;
                        section.SizeI[3] = subSection.TF;
                        section.SizeI[4] = subSection.B1;
                        break;
                    default:
                        section.Type = "GEN";
                        break;
                }
            }

            // These checks run after the switch and override its type and first four slots, even
            // when the profile has no subsection, because TC and LC names carry their own
            // dimensions. Slots from 4 up keep whatever the switch wrote.
            if (section.Name.StartsWith("TC"))
            {
                double H = 0;
                double B = 0;
                double TF = 0;
                double TW = 0;

                // The parser's third and fourth parameters are tw and tf, but TF and TW are passed
                // in that order, so the third name value lands in TW and the fourth in TF.
                // TC300-200-10-15 gives 300, 200, 15, 10 in slots 0 to 3, and the T writer's TC
                // form prints slot 3 before slot 2 to rebuild TC300-200-10-15-0-0.
                ProfileController.GetTCParameters(section.Name, ref H, ref B, ref TF, ref TW);

                section.SizeI[0] = H;
                section.SizeI[1] = B;
                section.SizeI[2] = TF;
                section.SizeI[3] = TW;

                section.Type = "T";
            }
            else if (section.Name.StartsWith("LC"))
            {
                double H = 0;
                double B = 0;
                double TF = 0;
                double TW = 0;

                // GetLcParameters reads the first value as width and the second as height, so
                // LC100*75*8*10 stores H 75, B 100, TW 10 and TF 8. The rolled L writer prints
                // slots 0, 1 and 3, giving L75*100*8.
                ProfileController.GetLcParameters(section.Name, ref H, ref B, ref TW, ref TF);

                section.SizeI[0] = H;
                section.SizeI[1] = B;
                section.SizeI[2] = TW;
                section.SizeI[3] = TF;

                section.Type = "L";
            }

            // Property
            section.A = analysisBar.ProfileStart.A;
            section.Avy = analysisBar.ProfileStart.Avy;
            section.Avz = analysisBar.ProfileStart.Avz;
            section.G = analysisBar.ProfileStart.G;
            section.It = analysisBar.ProfileStart.It;
            section.Iyy = analysisBar.ProfileStart.Iyy;
            section.Izz = analysisBar.ProfileStart.Izz;

            return section;
        }

        /// <summary>
        /// Returns the mapped Tekla name when the section name is a key in the conversion map.
        /// Otherwise it builds a name from the type code, SizeI and bRoll. Types with no case here,
        /// such as GEN, UDT, CC, 2L and 2C, return "undefined". materialCategory is read only for T
        /// sections.
        /// </summary>
        public static string ProfileToTekla(TSCommon.Object.Section externalProfile, int materialCategory)
        {
            string teklaProfileString = "undefined";

            if (mapToTeklaBySectionCode.ContainsKey(externalProfile.Name))
            {
                teklaProfileString = mapToTeklaBySectionCode[externalProfile.Name];
            }
            else
            {
                switch (externalProfile.Type)
                {
                    case "SB":  // Steel box section
                        {
                            // Written as H*B with the current culture's number format, unlike the
                            // B, SR and P cases, which replace the decimal separator with a point.
                            teklaProfileString = externalProfile.SizeI[0].ToString() + "*" + externalProfile.SizeI[1];
                        }
                        break;
                    case "T":   // Tube section
                        {
                            // Category 2 gives the TC form, with slot 3 before slot 2 and two
                            // trailing zeros. Otherwise rolled tees give T and welded ones
                            // B_WLD_E, both printing H, slot 2, slot 3 and then B: 300, 200, 10,
                            // 15 becomes B_WLD_E300*10*15*200.
                            if (materialCategory == 2)
                            {
                                teklaProfileString = "TC" + externalProfile.SizeI[0].ToString()     // H
                                    + "-" + externalProfile.SizeI[1].ToString()  // B
                                    + "-" + externalProfile.SizeI[3].ToString()   // TF
                                    + "-" + externalProfile.SizeI[2].ToString()  // TW
                                    + "-0-0";
                            }
                            else
                            {
                                if (externalProfile.bRoll)
                                {
                                    teklaProfileString = "T" + externalProfile.SizeI[0].ToString()     // H
                                        + "-" + externalProfile.SizeI[2].ToString()  // TW
                                        + "-" + externalProfile.SizeI[3].ToString()   // TF
                                        + "-" + externalProfile.SizeI[1].ToString();  // B
                                }
                                else
                                {
                                    teklaProfileString = "B_WLD_E" + externalProfile.SizeI[0].ToString()     // H
                                        + "*" + externalProfile.SizeI[2].ToString()  // TW
                                        + "*" + externalProfile.SizeI[3].ToString()   // TF
                                        + "*" + externalProfile.SizeI[1].ToString();  // B
                                }
                            }
                        }
                        break;
                    case "H":   // H section
                        {
                            // Both branches below write HI followed by H-TW-TF*B from slots 0, 2,
                            // 3 and 1; for rolled sections the second-flange slots are read but do
                            // not appear in the string.
                            if (externalProfile.bRoll)
                            {
                                double H = externalProfile.SizeI[0];
                                double B = externalProfile.SizeI[1];
                                double TW = externalProfile.SizeI[2];
                                double TF = externalProfile.SizeI[3];
                                double TF2 = externalProfile.SizeI[4];
                                double B2 = externalProfile.SizeI[5];

                                // A value at or below 1e-9 counts as zero in every comparison in
                                // this method.
                                if (TF2 > 0.000000001 || B2 > 0.000000001)  // 부단면
                                {
                                    teklaProfileString = "HI" + externalProfile.SizeI[0].ToString()     // H
                                        + "-" + externalProfile.SizeI[2].ToString()  // TW
                                        + "-" + externalProfile.SizeI[3].ToString()   // TF
                                        + "*" + externalProfile.SizeI[1].ToString();  // B
                                }
                                else
                                {
                                    teklaProfileString = "HI" + H.ToString()     // H
                                        + "-" + TW.ToString() // TW
                                        + "-" + TF.ToString()    // TF
                                        + "*" + B.ToString();  // B
                                }

                            }
                            else
                            {
                                // Welded H sections read B2 from slot 4 and TF2 from slot 5. If
                                // either is above zero the B_WLD_H form is used, and a zero
                                // partner takes the top-flange value: B2 120 and TF2 0 on 400,
                                // 200, 8, 13 give B_WLD_H400*200*120*8*13*13. When both are zero,
                                // the four-value B_WLD_A form is used.
                                double TF2 = externalProfile.SizeI[5];
                                double B2 = externalProfile.SizeI[4];

                                if (TF2 > 0.000000001 || B2 > 0.000000001)  // 부단면
                                {
                                    if (B2 < 0.000000001)
                                        B2 = externalProfile.SizeI[1];

                                    if (TF2 < 0.000000001)
                                        TF2 = externalProfile.SizeI[3];

                                    teklaProfileString = "B_WLD_H" + externalProfile.SizeI[0].ToString()     // H
                                    + "*" + externalProfile.SizeI[1].ToString()  // B
                                    + "*" + B2.ToString()  // B2
                                    + "*" + externalProfile.SizeI[2].ToString() // TW
                                    + "*" + externalProfile.SizeI[3].ToString()  // T
                                    + "*" + TF2.ToString();  // T2
                                }
                                else
                                {
                                    teklaProfileString = "B_WLD_A" + externalProfile.SizeI[0].ToString()     // H
                                    + "*" + externalProfile.SizeI[1].ToString()  // B
                                    + "*" + externalProfile.SizeI[2].ToString() // TW
                                    + "*" + externalProfile.SizeI[3].ToString();  // T
                                }
                            }
                        }
                        break;
                    case "L":   // L section
                        {
                            // Rolled angles print H, B and slot 3 only; welded ones add the web
                            // thickness in the B_WLD_B H*B*TW*T form.
                            if (externalProfile.bRoll)
                            {
                                teklaProfileString = "L" + externalProfile.SizeI[0].ToString()     // H
                                    + "*" + externalProfile.SizeI[1].ToString()  // B
                                    + "*" + externalProfile.SizeI[3].ToString();  // R
                            }
                            else
                            {
                                teklaProfileString = "B_WLD_B" + externalProfile.SizeI[0].ToString()     // H
                                    + "*" + externalProfile.SizeI[1].ToString()  // B
                                    + "*" + externalProfile.SizeI[2].ToString() // TW
                                    + "*" + externalProfile.SizeI[3].ToString();  // T
                            }
                        }
                        break;
                    case "C":   // Channel section
                        {
                            // Rolled and welded channels share the H*B*TW*T layout and differ only
                            // in the prefix.
                            string strSectionName = (externalProfile.bRoll) ? "C" : "B_WLD_D";
                            teklaProfileString = strSectionName + externalProfile.SizeI[0].ToString()     // H
                                + "*" + externalProfile.SizeI[1].ToString()  // B
                                + "*" + externalProfile.SizeI[2].ToString() // TW
                                + "*" + externalProfile.SizeI[3].ToString();  // T
                        }
                        break;
                    case "B":   // Built-up section
                        {
                            // If a second thickness is present, the two thicknesses are averaged:
                            // TF 12 and TF2 16 are written as 14. Rolled sections become B_BUILT
                            // with four values. Welded ones become B_WLD_G with B2 appended when
                            // B2 is above zero, and B_WLD_F otherwise.
                            double H = externalProfile.SizeI[0];
                            double B = externalProfile.SizeI[1];
                            double TW = externalProfile.SizeI[2];
                            double TF = externalProfile.SizeI[3];
                            double TF2 = externalProfile.SizeI[5];
                            double B2 = externalProfile.SizeI[4];

                            if (TF2 > 0.000000001)  // 부단면
                                TF = (TF + TF2) / 2;

                            if (externalProfile.bRoll) // Steel Beam
                            {
                                teklaProfileString = "B_BUILT";
                            }
                            else // Weld Shape
                            {
                                if (B2 > 0.000000001)
                                {
                                    teklaProfileString = "B_WLD_G";
                                }
                                else
                                {
                                    teklaProfileString = "B_WLD_F";
                                }
                            }


                            // Each value is formatted in the current culture and its decimal
                            // separator is replaced with a point, so 12.5 is written as 12.5 even
                            // where the culture would write 12,5.
                            teklaProfileString += H.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");     // H
                            teklaProfileString += "*";
                            teklaProfileString += B.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");  // B
                            teklaProfileString += "*";
                            teklaProfileString += TW.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");    // TW
                            teklaProfileString += "*";
                            teklaProfileString += TF.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");   // T1

                            if (B2 > 0.000000001 && !externalProfile.bRoll)
                            {
                                teklaProfileString += "*";
                                teklaProfileString += B2.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");                     // B2
                            }
                        }
                        break;
                    case "SR":   // Steel rectangle section
                        {
                            // Only slot 0 is used, prefixed with D.
                            teklaProfileString = "D" + externalProfile.SizeI[0].ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");          // H
                        }
                        break;
                    case "P":   // Steel pipe section
                        {
                            // Both values are fixed to one decimal by F1, so diameter 168 and wall
                            // 6 give CHS168.0X6.0.
                            teklaProfileString = "CHS";
                            teklaProfileString += externalProfile.SizeI[0].ToString("F1").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");     // H
                            teklaProfileString += "X";
                            teklaProfileString += externalProfile.SizeI[1].ToString("F1").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");     // TW
                        }
                        break;
                    // The width is slot 1 doubled minus slot 2, which undoes the
                    // half-width-plus-half-thickness stored when the section was built: slot 1 of
                    // 31 with slot 2 of 2 gives width 60.
                    case "Z":
                        {
                            // Tekla는 height H 는 Z + 2 * TW1, TW2는 제외한다, channel은 폭기준(Width)
                            teklaProfileString = "Z" + externalProfile.SizeI[0].ToString()     // H
                                + "*" + (externalProfile.SizeI[1] * 2 - externalProfile.SizeI[2]).ToString()  // Width
                                + "*" + externalProfile.SizeI[2].ToString();   // TW
                        }
                        break;
                    default:
                        break;
                }
            }

            return teklaProfileString;
        }

        #endregion

        #region 프로퍼티들
        /// <summary>
        /// Loads the conversion map on the first read and returns the same dictionary afterwards.
        /// The file is Tekla/norbevia_tekla.cnv under the application base directory. If the file
        /// is missing or unreadable, the exception is swallowed and the empty or partly filled
        /// dictionary is still cached, so the file is not read again in that process.
        /// </summary>
        public static Dictionary<string, string> mapToTeklaBySectionCode
        {
            get
            {
                if (_mapToTeklaBySectionCode == null)
                {
                    _mapToTeklaBySectionCode = new Dictionary<string, string>();

                    string sFilePath = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Tekla", "norbevia_tekla.cnv");

                    StreamReader reader = null;

                    try
                    {

                        reader = new StreamReader(sFilePath);

                        string line = string.Empty;

                        // Blank lines split into no columns and are skipped, and any column after
                        // the second is ignored.
                        while ((line = reader.ReadLine()) != null)
                        {
                            // 앞 뒤 공백 제거
                            line = line.Trim();

                            // 느낌표로 시작하는 라인은 주석이므로 건너뜀
                            if (line.StartsWith("!"))
                                continue;

                            // 공백 및 탭 키를 기준으로 구분
                            string[] strings = line.Split(new char[] { ' ', '\t' },
                                StringSplitOptions.RemoveEmptyEntries);

                            // 라인에 2개 이상의 값이 있으면 tekla, norbevia 딕셔너리에 입력.
                            if (strings.Length >= 2)
                            {
                                // 값에 공백을 사용할 수 없기 때문에 토큰으로 @를 사용
                                string teklaProfileString = strings[0].Trim().Replace("@", " ");
                                // An @ inside a column becomes a space, so a column such as
                                // HEA@200 is stored as HEA 200.
                                string norbeviaProfileString = strings[1].Trim().Replace("@", " ");

                                // The second column is the key and the first the value, so lookups
                                // go from the external section name to the Tekla name. A repeated
                                // key keeps the value from its last line.
                                _mapToTeklaBySectionCode[norbeviaProfileString] = teklaProfileString;
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }

                    // 파일을 닫음
                    if (reader != null)
                    {
                        // The reader is closed after the catch, so a read error part way through
                        // still releases the file; it is null only when opening failed.
                        reader.Close();
                    }
                }

                return _mapToTeklaBySectionCode;
            }
        }

        /// <summary>
        /// Directory of the executing assembly, taken from its CodeBase URI with escapes such as
        /// %20 decoded, so a path containing spaces comes back as a plain file path.
        /// </summary>
        public static string AssemblyDirectory
        {
            get
            {
                UriBuilder uri = new UriBuilder(System.Reflection.Assembly.GetExecutingAssembly().CodeBase);
                return Path.GetDirectoryName(Uri.UnescapeDataString(uri.Path));
            }
        }
        #endregion
    }

    /// <summary>
    /// Parsers that turn profile names into dimensions returned through ref parameters. Each one
    /// removes its prefix, splits the rest on separators and fills the refs only when enough values
    /// are present.
    /// </summary>
    public static class ProfileController
    {
        #region 메소드
        public static double AcquireDouble(string value)
        {
            if (value != null)
                return Convert.ToDouble(value.Trim(" \t".ToCharArray())
                    .Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator));

            return 0;
        }
        #endregion

        /// <summary>
        /// Resets all four refs to 0, then needs at least four values split on '-', 'x', 'X' or
        /// '*'; extra values are ignored. The values go to h, b, tf and tw in that order, so the
        /// third value fills the fourth parameter.
        /// </summary>
        public static void GetTCParameters(string profileString, ref double h, ref double b, ref double tw, ref double tf)
        {
            h = 0;
            b = 0;
            tw = 0;
            tf = 0;

            string sectionType = "TC";

            string[] values = profileString.Replace(sectionType, string.Empty).Split(new char[] { '-', 'x', 'X', '*' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                tf = AcquireDouble(values[2]);
                tw = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Splits the same way as GetTCParameters, but the first value is b and the second h; the
        /// third goes to tf and the fourth to tw.
        /// </summary>
        public static void GetLcParameters(string profileString, ref double h, ref double b, ref double tw, ref double tf)
        {
            h = 0;
            b = 0;
            tw = 0;
            tf = 0;

            string sectionType = "LC";

            string[] values = profileString.Replace(sectionType, string.Empty).Split(new char[] { '-', 'x', 'X', '*' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                b = AcquireDouble(values[0]);
                h = AcquireDouble(values[1]);
                tf = AcquireDouble(values[2]);
                tw = AcquireDouble(values[3]);
            }
        }

        #region NPR(RCDL) 형강 형상들
        public static void GetDimensionsFromRCDL(string profile, ref double h, ref double b1, ref double b2, ref double tw, ref double tf)
        {
            // The values are read as web, height, overall width and flange, and each side's
            // outstand is half of width minus web. double.TryParse reads with the current culture
            // and leaves 0 for a token it cannot parse. With fewer than four values, no ref
            // changes.
            string[] values = profile.Replace("RCDL", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                double.TryParse(values[1], out h);
                double bOrigin;
                double.TryParse(values[2], out bOrigin);
                double.TryParse(values[0], out tw);
                double.TryParse(values[3], out tf);
                b1 = (bOrigin - tw) / 2;
                b2 = b1;
            }
        }
        #endregion

        #region Misc Shape 형강 형상들
        public static void GetDimensionsFromB_WLD_A(string profile, ref double h, ref double b, ref double s, ref double t)
        {
            // B_WLD_A400*200*8*13 gives h 400, b 200, s 8 and t 13. With fewer than four values,
            // the refs keep what the caller passed.
            string[] values = profile.Replace("B_WLD_A", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Same four-value layout and minimum as the B_WLD_A parser.
        /// </summary>
        public static void GetDimensionsFromB_WLD_B(string profile, ref double h, ref double b, ref double s, ref double t)
        {
            string[] values = profile.Replace("B_WLD_B", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Needs only two values, a leg size and a thickness; the caller uses each one for both
        /// legs.
        /// </summary>
        public static void GetDimensionsFromB_WLD_C(string profile, ref double h, ref double s)
        {
            string[] values = profile.Replace("B_WLD_C", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 2)
            {
                h = AcquireDouble(values[0]);
                s = AcquireDouble(values[1]);
            }
        }

        /// <summary>
        /// Same four-value layout and minimum as the B_WLD_A parser.
        /// </summary>
        public static void GetDimensionsFromB_WLD_D(string profile, ref double h, ref double b, ref double s, ref double t)
        {
            string[] values = profile.Replace("B_WLD_D", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Same four-value layout and minimum as the B_WLD_A parser.
        /// </summary>
        public static void GetDimensionsFromB_WLD_E(string profile, ref double h, ref double b, ref double s, ref double t)
        {
            string[] values = profile.Replace("B_WLD_E", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Same four-value layout and minimum as the B_WLD_A parser.
        /// </summary>
        public static void GetDimensionsFromB_WLD_F(string profile, ref double h, ref double b, ref double s, ref double t)
        {
            string[] values = profile.Replace("B_WLD_F", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 4)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
            }
        }

        /// <summary>
        /// Needs five values; the fifth, a, is what CreateSectionForMember stores in slot 4 as the
        /// second width.
        /// </summary>
        public static void GetDimensionsFromB_WLD_G(string profile, ref double h, ref double b, ref double s, ref double t, ref double a)
        {
            string[] values = profile.Replace("B_WLD_G", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 5)
            {
                h = AcquireDouble(values[0]);
                b = AcquireDouble(values[1]);
                s = AcquireDouble(values[2]);
                t = AcquireDouble(values[3]);
                a = AcquireDouble(values[4]);
            }
        }

        /// <summary>
        /// Needs six values in this order: height, top width, bottom width, web, top thickness,
        /// bottom thickness. B_WLD_H400*200*120*8*13*10 gives 400, 200, 120, 8, 13, 10.
        /// </summary>
        public static void GetDimensionsFromB_WLD_H(string profile, ref double h, ref double bo, ref double bu, ref double s, ref double to, ref double tu)
        {
            string[] values = profile.Replace("B_WLD_H", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 6)
            {
                h = AcquireDouble(values[0]);
                bo = AcquireDouble(values[1]);
                bu = AcquireDouble(values[2]);
                s = AcquireDouble(values[3]);
                to = AcquireDouble(values[4]);
                tu = AcquireDouble(values[5]);
            }
        }

        /// <summary>
        /// Fills the six refs in the same order, and with the same six-value minimum, as
        /// GetDimensionsFromB_WLD_H.
        /// </summary>
        public static void GetDimensionsFromZZ(string profile, ref double h, ref double bo, ref double bu, ref double s, ref double to, ref double tu)
        {
            string[] values = profile.Replace("B_WLD_H", string.Empty).Split(new char[] { '*', '-' }, StringSplitOptions.RemoveEmptyEntries);
            if (values.Length >= 6)
            {
                h = AcquireDouble(values[0]);
                bo = AcquireDouble(values[1]);
                bu = AcquireDouble(values[2]);
                s = AcquireDouble(values[3]);
                to = AcquireDouble(values[4]);
                tu = AcquireDouble(values[5]);
            }
        }
        #endregion
    }
}
