' Turns one section of a structural text export (its header line plus the data lines under it)
' into rows of the form's shared DataTables and into unit-conversion factors kept in form fields.
' The header is matched by substring in a fixed order, so the first keyword it contains picks the
' branch. Sections feed each other through that shared state: the unit section sets the
' multipliers the material and section branches use, ELEMENT fills the element table MEMBER
' checks, STLDCASE fills the load groups DGNSTLDCASE2 and BEAMLOAD read, and USE-STLD sets the
' load case name BEAMLOAD matches. Callers must therefore pass the sections in that order.
Imports System.Data
Imports IdeaStatiCa
Imports UnitsNet
Imports UnitsNet.Units
Imports System.Windows.Forms
Imports UnitsNet.Serialization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the section header and its data lines and returns the table the matched branch filled.
    ''' That table is the same object as the form field it came from, so rows added here also show
    ''' up through that field.
    ''' </summary>
    Private Function GetDatatableNameMJD(firststring As String, Data As Collections.Generic.List(Of String)) As DataTable
        ' This fresh, empty table is what comes back for branches that never reassign DT
        ' (DGN-STEEL, USE-STLD, THICKNESS, SELFWEIGHT) and for headers that match no branch.
        Dim DT As New DataTable
        ' Millimetres per input length unit; it is used only to build EValueMultiplier and stays 0
        ' when the length code matches no branch.
        Dim dNewSlabThickness As Double = 0
        ' Newtons per input force unit; it stays 0 when the force code matches no branch.
        Dim InputForceLengthUnitValue As Double = 0

        ' Adds one project row per data line. A line with exactly two comma fields supplies its
        ' second field before its first; any other field count gets placeholder text. The date is
        ' always today's.
        If firststring.Contains("PROJINFO") Then
            DT = dtOriginSettings
            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")

                If arr.Count = 2 Then
                    ' arr(1) goes in before arr(0), so the two fields are stored in the reverse of
                    ' their order on the line.
                    DT.Rows.Add("Project", arr(1), arr(0), Date.Today, "AUTODESK")
                Else
                    DT.Rows.Add("Project", "PROJ_DESC", "AUTHOR", Date.Today, "AUTODESK")
                End If
            Next

        ElseIf firststring.Contains("UINT Information") Then
            DT = dtOriginSettings
            For Each line As String In Data
                ' Unit lines are space-separated codes: the first token is the force unit and the
                ' second is the length unit.
                Dim arr() As String = line.Split(" ")
                ' Dropping empty strings collapses runs of spaces, so "  3   2" becomes {"3",
                ' "2"}.
                arr = arr.Where(Function(s) Not String.IsNullOrEmpty(s)).ToArray

                ' A string is compared with an integer here, so the token is converted to a number
                ' first; "3" matches 3, and a non-numeric token throws InvalidCastException.
                If arr(0).ToUpper = 3 Then  '# FORCE - KILONEWTON
                    ' This LengthUnitDivider survives only if the length code below matches
                    ' nothing, because every length branch overwrites it.
                    LengthUnitDivider = 1000
                    ' ForceMultiplier is kilonewtons per input force unit (1 here), and
                    ' InputForceLengthUnitValue is newtons per unit (1000 here).
                    ForceMultiplier = Force.FromKilonewtons(1).Kilonewtons
                    InputForceLengthUnitValue = Force.FromKilonewtons(1).Newtons
                    WeightMultiplier = 101.97
                ElseIf arr(0).ToUpper = 2 Then  '# FORCE - NEWTON
                    LengthUnitDivider = 1
                    ForceMultiplier = Force.FromNewtons(1).Kilonewtons
                    InputForceLengthUnitValue = Force.FromNewtons(1).Newtons
                    WeightMultiplier = 0.10197
                ElseIf arr(0).ToUpper = 1 Then  '# FORCE - TONNE FORCE
                    LengthUnitDivider = 1
                    ForceMultiplier = Force.FromTonnesForce(1).Kilonewtons
                    InputForceLengthUnitValue = Force.FromTonnesForce(1).Newtons
                    WeightMultiplier = 1000
                ElseIf arr(0).ToUpper = 4 Then  '# FORCE - POUND
                    LengthUnitDivider = 1
                    ForceMultiplier = Force.FromPoundsForce(1).Kilonewtons
                    InputForceLengthUnitValue = Force.FromPoundsForce(1).Newtons
                    WeightMultiplier = 0.45359237

                ElseIf arr(0).ToUpper = 5 Then  '# FORCE - KIP
                    ' The kip factors are written as literals rather than taken from UnitsNet:
                    ' 4.4482216 kN and 4448.2216 N per kip.
                    LengthUnitDivider = 1
                    ForceMultiplier = 4.4482216
                    InputForceLengthUnitValue = 4448.2216
                    WeightMultiplier = 453.59237
                End If

                ' The second token is the length unit code and requires at least two tokens on the
                ' line. For metres, LengthMultiplier is 1000 mm, StructureLenMultiplier is 1 m and
                ' the cross-section factor is 1000.
                If arr(1).ToUpper = 2 Then  '# DISTANCE - Meters
                    LengthUnitDivider = 1000
                    LengthMultiplier =
                        Length.FromMeters(1).Millimeters
                    StructureLenMultiplier = Length.FromMeters(1).Meters
                    dNewSlabThickness = Length.FromMeters(1).Millimeters
                    UnitCrossSectionMultiplier = Length.FromMeters(1).Millimeters

                ElseIf arr(1).ToUpper = 0 Then  '# DISTANCE - MILLIMETERS
                    ' For millimetres every millimetre factor is 1 and StructureLenMultiplier is
                    ' 0.001 m.
                    LengthUnitDivider = 1
                    LengthMultiplier = Length.FromMillimeters(1).Millimeters
                    dNewSlabThickness = Length.FromMillimeters(1).Millimeters
                    StructureLenMultiplier = Length.FromMillimeters(1).Meters
                    UnitCrossSectionMultiplier = 1

                ElseIf arr(1).ToUpper = 1 Then  '# DISTANCE - CENTIMETERS
                    LengthUnitDivider = 1
                    LengthMultiplier = Length.FromCentimeters(1).Millimeters
                    dNewSlabThickness = Length.FromCentimeters(1).Millimeters
                    StructureLenMultiplier = Length.FromCentimeters(1).Meters
                    UnitCrossSectionMultiplier = Length.FromCentimeters(1).Millimeters

                ElseIf arr(1).ToUpper = 3 Then  '# DISTANCE - INCH
                    ' For inches the factors are 25.4 mm and 0.0254 m, taken from UnitsNet.
                    LengthUnitDivider = 1
                    LengthMultiplier = Length.FromInches(1).Millimeters
                    dNewSlabThickness = Length.FromInches(1).Millimeters
                    StructureLenMultiplier = Length.FromInches(1).Meters
                    UnitCrossSectionMultiplier = Length.FromInches(1).Millimeters

                ElseIf arr(1).ToUpper = 4 Then  '# DISTANCE - FEET
                    ' For feet the factors are 304.8 mm and 0.3048 m.
                    LengthUnitDivider = 1
                    LengthMultiplier = Length.FromFeet(1).Millimeters
                    dNewSlabThickness = Length.FromFeet(1).Millimeters
                    StructureLenMultiplier = Length.FromFeet(1).Meters
                    UnitCrossSectionMultiplier = Length.FromFeet(1).Millimeters
                End If

                ' Newtons per force unit divided by the square of millimetres per length unit,
                ' which takes an input stress to N/mm². With kN and m this gives 1000 / (1000 ×
                ' 1000) = 0.001. A newton force unit forces 1 whatever the length unit. If the
                ' length code matched nothing, the divisor is 0 and Double division yields
                ' Infinity or NaN instead of throwing.
                EValueMultiplier = IIf(InputForceLengthUnitValue = 1, 1,
                                       (InputForceLengthUnitValue / (dNewSlabThickness * dNewSlabThickness)))

                ' Kilonewtons per force unit over the squared millimetre factor. With pound and
                ' inch this is about 0.0044482 / 645.16 ≈ 6.895E-6, and with kN and m it is 1 /
                ' 1,000,000.
                fyfuValueMultiplier = ForceMultiplier / (LengthMultiplier * LengthMultiplier)
                ' WeightMultiplier over the cube of metres per length unit. With kN and m this is
                ' 101.97 / 1 = 101.97; with kN and mm it is 101.97 / 1E-9. All three factors are
                ' recomputed for each line, so the last unit line wins.
                UnitMassMultiplier = WeightMultiplier / (StructureLenMultiplier * StructureLenMultiplier *
                                                         StructureLenMultiplier)
            Next


        ElseIf firststring.Contains("DGN-MATL") Then
            ' Only lines whose second comma field contains "STEEL" produce a material row; all
            ' other lines are ignored.
            DT = dtMatSteel
            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")

                If arr(1).Contains("STEEL") Then
                    ' bIsGenFile selects the column layout. Elasticity, Poisson ratio, warm
                    ' coefficient and density come from arr(4), arr(5), arr(11) and arr(18) here,
                    ' and from arr(9), arr(10), arr(15) and arr(16) in the other layout.
                    If Not bIsGenFile Then
                        ' The country code is read from arr(17) only in this layout; the other
                        ' layout takes it from the DGN-STEEL section.
                        CountryCode = GetCountryCode(arr(17))
                        'dtMatSteel: 'Id', 'Name', 'Elasticity', 'PoissonRatio', 'WarmCoef', 'RhoMass', 'MaterGamM0',
                        '            'StrengthLimit', 'UltimateStrain', 'EditMode','MaterialType', 'Env', 'Stress1', 'Strain1',
                        'Stress2', 'Strain2', 'Strain3', 'Stress3', 'fyfuy', 'Ag', 'ExternalId
                        Dim MatId As String = arr(2).ToString
                        ' The quotient is stored in a String variable, so it is converted with the
                        ' current culture and later read back with CDbl.
                        Dim Elasticity As String = Double.Parse(arr(4)) / Double.Parse(EValueMultiplier)
                        Dim PoissonRatio As String = Double.Parse(arr(5)) / EValueMultiplier
                        Dim WarmCoef As Double = Double.Parse(arr(11)) / EValueMultiplier
                        Dim RhoMass As Double = Double.Parse(arr(18)) / EValueMultiplier
                        ' Env is arr(7) scaled by UnitMassMultiplier; it is shared by both
                        ' layouts.
                        Dim Env As String = Double.Parse(arr(7)) * UnitMassMultiplier

                        ' A quotient under the threshold is multiplied by EValueMultiplier twice,
                        ' so its net value becomes input × EValueMultiplier. With factor 0.001, an
                        ' input of 210 gives 210 / 0.001 = 210000, which is under 1E6, so the
                        ' result is 210000 × 0.001 × 0.001 = 0.21. An input of 2.1E8 stays 2.1E11.
                        ' With factor 1 the value is unchanged either way.
                        If CDbl(Elasticity) < 1000000 Then
                            Elasticity = CDbl(Elasticity) * Double.Parse(EValueMultiplier) * Double.Parse(EValueMultiplier)
                        End If

                        ' The other three values use a threshold of 1E5 instead of 1E6, but they
                        ' follow the same divide-then-maybe-multiply rule.
                        If CDbl(PoissonRatio) < 100000 Then
                            PoissonRatio = CDbl(PoissonRatio) * EValueMultiplier * EValueMultiplier
                        End If

                        If WarmCoef < 100000 Then
                            WarmCoef = WarmCoef * EValueMultiplier * EValueMultiplier
                        End If

                        If RhoMass < 100000 Then
                            RhoMass = RhoMass * EValueMultiplier * EValueMultiplier
                        End If


                        ' Values are added by position in the table's column order, not matched by
                        ' variable name. arr(6) and arr(9) come straight from the line, and the
                        ' trailing numbers and "Bilinear" are the same for every steel row.
                        DT.Rows.Add(arr(0), MatId, Elasticity, PoissonRatio, Double.Parse(arr(6)), Env, 0.6, Double.Parse(arr(9)), 45, False, 0, WarmCoef, RhoMass, 3.3500000000000006E+8, 4.7000000000000006E+8, "Bilinear")
                    Else
                        Dim MatId As String = arr(2).ToString
                        ' In this layout elasticity is in arr(9). The rest of the conversion
                        ' matches the branch above.
                        Dim Elasticity As String = Double.Parse(arr(9)) / Double.Parse(EValueMultiplier)
                        Dim PoissonRatio As String = Double.Parse(arr(10)) / EValueMultiplier
                        Dim WarmCoef As Double = Double.Parse(arr(15)) / EValueMultiplier
                        Dim RhoMass As Double = Double.Parse(arr(16)) / EValueMultiplier
                        Dim Env As String = Double.Parse(arr(7)) * UnitMassMultiplier

                        If CDbl(Elasticity) < 1000000 Then
                            Elasticity = CDbl(Elasticity) * Double.Parse(EValueMultiplier) * Double.Parse(EValueMultiplier)
                        End If

                        If CDbl(PoissonRatio) < 100000 Then
                            PoissonRatio = CDbl(PoissonRatio) * EValueMultiplier * EValueMultiplier
                        End If

                        If WarmCoef < 100000 Then
                            WarmCoef = WarmCoef * EValueMultiplier * EValueMultiplier
                        End If

                        If RhoMass < 100000 Then
                            RhoMass = RhoMass * EValueMultiplier * EValueMultiplier
                        End If


                        ' This differs from the other layout only in its source fields: arr(11)
                        ' replaces arr(6), and the position filled from arr(9) is fixed at 0.
                        DT.Rows.Add(arr(0), MatId, Elasticity, PoissonRatio, Double.Parse(arr(11)), Env, 0.6, 0, 45, False, 0, WarmCoef, RhoMass, 3.3500000000000006E+8, 4.7000000000000006E+8, "Bilinear")
                    End If
                End If
            Next
            ' Writes the country code once, after all lines. This needs dtOriginSettings to
            ' already have a row (normally from PROJINFO); otherwise Rows(0) throws. For gen files
            ' it writes whatever CountryCode already held.
            dtOriginSettings.Rows(0).Item("CountryCode") = CountryCode

        ElseIf firststring.Contains("DGN-STEEL") Then
            ' Only gen files use this section. The text after "=" in a "CODE=" first field goes to
            ' GetCountryCodeGen, and the settings row is updated at once. Nothing is added to DT.
            If bIsGenFile Then
                For Each line As String In Data
                    Dim arr() As String = AllTrim(line).Split(",")
                    If arr(0).Contains("CODE=") Then
                        Dim arr2() As String = AllTrim(arr(0)).Split("=")
                        CountryCode = GetCountryCodeGen(arr2(1))
                        dtOriginSettings.Rows(0).Item("CountryCode") = CountryCode
                    End If
                Next
            End If

        ElseIf firststring.Contains("ELEMENT") Then
            DT = dtLineSegment3D

            For Each line As String In Data
                ' Element lines are space-separated: arr(0) is the id, arr(1) the type code, and
                ' arr(5) and arr(6) the start and end node ids. arr(3) and arr(4) are copied into
                ' several tables.
                Dim arr() As String = line.Split(" ")
                arr = arr.Where(Function(s) Not String.IsNullOrEmpty(s)).ToArray

                ' Implicit conversion from text, so a non-numeric fifth token throws
                ' InvalidCastException.
                Dim ComplianceFactor As Double = arr(4)

                ' Any type token containing the digit 1 ("1", "10", "21") becomes TRUSS;
                ' everything else becomes BEAM.
                Dim ElemType As String = IIf(arr(1).ToString.Contains("1"), "TRUSS", "BEAM")

                ' One segment row per element, with the start node from arr(5) and the end node
                ' from arr(6); BEAMLOAD later looks these up by Id.
                DT.Rows.Add(arr(0), "Point3D", arr(5), "Point3D", arr(6), arr(3), arr(4))

                dtPolyLine3D.Rows.Add(arr(0), "Point3D", arr(5), "Point3D", arr(6))

                ' The element row is named "E" plus the id. The MEMBER branch checks its Id column
                ' to accept element tokens.
                dtElement1D.Rows.Add(arr(0), "E" & arr(0), arr(3), arr(3), arr(0), 0) 'StiffnessModification

                If ElemType = "COLUMN" Then
                    dtColumn.Rows.Add(arr(0), arr(2), arr(3), arr(4), arr(5), arr(6),
                                      GetLength(arr(4), arr(5)))
                End If

                Dim iMemberId As String = arr(0)
                Dim iMaterialId As String = ""

                ' Each element also becomes a member with the same id and an empty material id.
                dtMember1D.Rows.Add(iMemberId, iMaterialId, iMemberId, iMemberId)
            Next

        ElseIf firststring.Contains("USE-STLD") Then
            ' The load case name comes from the header itself (its second comma field), not from
            ' the data lines. It stays in LoadCaseName for the BEAMLOAD section.
            Dim arr() As String = AllTrim(firststring).Split(",")
            If Not arr(1).Contains("StaticLoadSet") Then
                LoadCaseName = arr(1)
            Else
                ' Names containing "StaticLoadSet" get "***" appended, so they will not equal a
                ' load group name unless that group carries the same suffix.
                LoadCaseName = arr(1) + "***"
            End If

        ElseIf firststring.Contains("THICKNESS") Then
            ' Sets bFileWithSlab as soon as any line has "value" (any case) as its third comma
            ' field, and stops scanning there. Each line needs at least three fields.
            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")
                If arr(2).ToLower = "value" Then
                    bFileWithSlab = True
                    Exit For
                End If
            Next
        ElseIf firststring.Contains("MEMBER") Then
            ' DT points at dtMember1D but gets no rows here. This branch only renames result rows
            ' in dtELEMANALRES.
            DT = dtMember1D
            For Each line As String In Data
                'MEMBER 6 COLD3D RHS 40 200.0 200.0
                Dim arr() As String = line.Split(" ")
                arr = arr.Where(Function(s) Not String.IsNullOrEmpty(s)).ToArray

                ' The fourth token is used as the id that existing result rows may carry in
                ' ElemId.
                Dim iMaterialId As String = arr(3)

                Dim elements As New List(Of Integer)
                Dim ElementId As String = ""

                ' Scans from the fourth token on and considers only tokens that are numeric and
                ' positive. For the sample line above, "RHS" is skipped and 40, 200.0 and 200.0
                ' are tested.
                For i As Integer = 3 To arr.Length - 1
                    If IsNumeric(arr(i)) AndAlso CDbl(arr(i)) > 0 Then
                        ' A five-token line keeps its last positive numeric token as ElementId and
                        ' collects nothing. Longer lines collect each token that is an Id in
                        ' dtElement1D, duplicates included.
                        If arr.Length = 5 Then
                            ElementId = arr(i)
                        ElseIf dtElement1D.Select("Id='" & arr(i) & "'").Length > 0 Then
                            elements.Add(arr(i))
                        End If
                    End If
                Next

                ' With exactly one collected element, a single result row whose ElemId equals the
                ' fourth token is moved to that element id; nothing happens when the ids already
                ' match or the lookup finds zero or several rows.
                If elements.Count = 1 Then
                    Dim elementArray() As DataRow = dtELEMANALRES.Select("ElemId='" & iMaterialId & "'")
                    ElementId = elements(0).ToString
                    Dim elementArray2() As DataRow = dtELEMANALRES.Select("ElemId='" & ElementId & "'")

                    If elementArray.Count = 1 And Not iMaterialId.Equals(ElementId) Then
                        elementArray(0)("ElemId") = ElementId

                    End If

                Else
                    ' With zero or several elements the ids are only joined into ElementId, and no
                    ' table changes.
                    ElementId = String.Join(",", elements.ToArray)
                End If
            Next

        ElseIf firststring.Contains("STLDCASE") And Not firststring.Contains("Cases1") And Not firststring.Contains(
            "Cases2") Then
            ' Plain STLDCASE headers are handled here; headers naming Cases1 or Cases2 are
            ' excluded, so a DGNSTLDCASE2/Cases2 header reaches the next branch even though it
            ' also contains "STLDCASE".
            DT = dtLoadGroup
            Dim iLINComb As Integer = 1
            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")
                ' The first field must look like "key=name"; without "=" arr2(1) throws. The name
                ' becomes the group name and arr(1) fills the last column.
                Dim arr2() As String = arr(0).Split("=")
                ' Group ids are numbered 1, 2, 3… in line order; the next branch relies on this
                ' when it indexes groups by position.
                DT.Rows.Add(iLINComb, arr2(1), "Standard", "Permanent", 1, 1, 1, 1, arr(1))
                iLINComb = iLINComb + 1
            Next
        ElseIf firststring.Contains("DGNSTLDCASE2") And firststring.Contains("Cases2") Then
            DT = dtLoadCase
            Dim iLinLoad As Integer = 1
            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")
                ' Lines with an empty first field, and combinations whose second field mentions
                ' "envelope", are skipped.
                If arr(0).Length > 0 Then
                    If Not arr(1).ToLower.ToString.Contains("envelope") Then
                        'Des[170036] DGNSTLDCASE2, Cases2, BR10, G_LC1, 1.35, LR, G_LC2, 1.5, QKF
                        'Des[170036] DGNSTLDCASE, Other1, BR30E, (1.35*G_SS)+(1.5*QKF)
                        'Des[170036] DGNSTLDCASE, G_LC1, EQ, A, B, C, 5
                        'Des[1] DGNSTLDCASE, G_LC1, LCB, Eidg5-Set B, Eidg5-Set C, Eidg5-Set D, 4

                        Dim CombCase As String = ""
                        ' This is a substring test, so any second field containing "eq" or "lcb"
                        ' (such as "SEQ1") takes the GetListOfDecimals path. Otherwise every field
                        ' from the third on is joined with commas: "C1,BR10,G_LC1,1.35" gives
                        ' "G_LC1,1.35".
                        If arr(1).ToLower.ToString.Contains("eq") Or arr(1).ToLower.ToString.Contains("lcb") Then
                            CombCase = GetListOfDecimals(arr(1))
                        Else
                            For iload = 2 To arr.Length - 1
                                CombCase = CombCase + arr(iload) + IIf(iload + 1 < arr.Length, ",", "")
                            Next
                        End If

                        ' Clamps the running index to the number of load groups, so later cases
                        ' reuse the last group. With 3 groups, the 4th and 5th cases both get 3,
                        ' and their row ids repeat. With no groups it clamps to 0 and Rows(-1)
                        ' throws.
                        iLinLoad = IIf(iLinLoad > dtLoadGroup.Rows.Count, dtLoadGroup.Rows.Count, iLinLoad)
                        ' The case name is the matching group's name, a dash, then the line's
                        ' first field.
                        Dim LoadName As String = dtLoadGroup.Rows(iLinLoad - 1)("Name").ToString + "-" +
                                                 arr(0).ToString
                        Dim LoadID As String = dtLoadGroup.Rows(iLinLoad - 1)("Id").ToString
                        DT.Rows.Add(iLinLoad, arr(0), CombCase, arr(1), LoadName, LoadID)
                        iLinLoad = iLinLoad + 1
                    End If
                End If
            Next

        ElseIf firststring.Contains("ELEMANALRES") And firststring.Contains("Nodal DGN Loads") Then
            DT = dtELEMANALRES
            ' Only the last data line is read. An empty Data list makes Data(-1) throw, and a line
            ' with 2 to 14 fields throws on arr(14).
            Dim arr() As String = AllTrim(Data(Data.Count - 1)).Split(",")
            If arr.Length > 1 Then
                ' The fifteenth field of that last line is kept as the last node number.
                iLastNodeNo = arr(14).ToString
            End If

        ElseIf firststring.Contains("BEAMLOAD") Then
            DT = dtELEMANALRES

            ' The counter starts at 1000 and goes up once per completed begin/end load pair.
            Dim iLinLoad As Integer = 1000
            Dim NodeIDBegin As Integer = 0
            Dim NodeIDEnd As Integer = 0
            ' These accumulators live outside the loop because a load's begin entry and end entry
            ' can arrive on different lines. Values carry over until both node ids are set, even
            ' across elements.
            Dim dLoad_X_B As Double = 0
            Dim dLoad_Y_B As Double = 0
            Dim FX_B As Double = 0
            Dim FY_B As Double = 0
            Dim dLoad_X_E As Double = 0
            Dim dLoad_Y_E As Double = 0
            Dim dLoad_Z_B As Double = 0
            Dim dLoad_Z_E As Double = 0
            Dim FX_E As Double = 0
            Dim FY_E As Double = 0
            Dim FZ_B As Double = 0
            Dim FZ_E As Double = 0

            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")

                If arr.Length > 1 Then
                    Dim ElememntDT() As DataRow
                    ' Each line's first field is an element id; its segment row supplies the node
                    ' ids.
                    ElememntDT = dtLineSegment3D.Select("Id='" & arr(0) & "'")
                    Dim LoadDT() As DataRow
                    ' The filters are built by string concatenation, so a name containing a quote
                    ' breaks the Select expression.
                    LoadDT = dtELEMANALRES.Select("ElemId='" & arr(0) & "' AND LcomName='" & LoadCaseName & "'")
                    Dim LoadCaseDT() As DataRow = dtLoadGroup.Select("Name='" & LoadCaseName & "'")

                    ' A line contributes only when exactly one load group has the current
                    ' LoadCaseName and exactly one segment has the element id.
                    If LoadCaseDT.Count = 1 AndAlso ElememntDT.Count = 1 Then
                        ' arr(10) = 0 marks a begin entry: the node is the segment's StartPointID,
                        ' arr(3) (GX, GY or GZ) picks the component, and arr(11) is the magnitude.
                        If arr(10) = 0 Then
                            NodeIDBegin = ElememntDT(0)("StartPointID")
                            If arr(3) = "GX" Then
                                dLoad_X_B = CDbl(arr(11))
                            ElseIf arr(3) = "GY" Then
                                dLoad_Y_B = CDbl(arr(11))
                            ElseIf arr(3) = "GZ" Then
                                dLoad_Z_B = CDbl(arr(11))
                            End If
                        End If

                        ' arr(12) = 1 marks an end entry: the node is EndPointID and the magnitude
                        ' is arr(13). A line can be both a begin and an end entry.
                        If arr(12) = 1 Then
                            NodeIDEnd = ElememntDT(0)("EndPointID")
                            If arr(3) = "GX" Then
                                FX_E = CDbl(arr(13))
                            ElseIf arr(3) = "GY" Then
                                FY_E = CDbl(arr(13))
                            ElseIf arr(3) = "GZ" Then
                                FZ_E = CDbl(arr(13))
                            End If
                        End If

                        ' True when a single line is both a begin and an end entry. IIf evaluates
                        ' both arguments, but both are plain constants here.
                        Dim ConcentratedLOad As Boolean = IIf(arr(10) = 0 And arr(12) = 1, True, False)

                        ' Nothing completes while either node id is 0, so a segment whose start or
                        ' end id is 0 never closes a pair.
                        If NodeIDBegin > 0 And NodeIDEnd > 0 Then
                            If LoadDT.Count = 0 Then

                            ElseIf LoadDT.Count > 0 Then

                            ElseIf LoadDT.Count > 0 And LoadDT(0)("MajLoad").ToString.Contains(arr(3)) = False Then

                                Dim pos As Integer = dtLoadGroup.Rows.IndexOf(LoadCaseDT(0))

                                pos = If(pos >= dtLoadGroup.Rows.Count - 1, 0, pos)
                                LoadCaseName = dtLoadGroup.Rows(pos + 1)("Name").ToString

                            End If

                            iLinLoad = iLinLoad + 1

                            ' The reset makes the next pair start from zero instead of inheriting
                            ' magnitudes from this one.
                            NodeIDBegin = 0
                            NodeIDEnd = 0
                            dLoad_X_B = 0
                            dLoad_Y_B = 0
                            FX_B = 0
                            FY_B = 0
                            dLoad_X_E = 0
                            dLoad_Y_E = 0
                            dLoad_Z_B = 0
                            dLoad_Z_E = 0
                            FX_E = 0
                            FY_E = 0
                            FZ_B = 0
                            FZ_E = 0
                        End If
                    End If
                End If
            Next

        ElseIf firststring.Contains("SELFWEIGHT") Then
            ' Only sets a flag; this header adds no rows.
            bConsiderSelfWeight = True
        ElseIf firststring.Contains("SECTION") Then
            ' Only lines whose second comma field is "value" (any case) are read. Each must have a
            ' material row whose Id equals arr(14), or the line is skipped.
            DT = dtCrossSection

            For Each line As String In Data
                Dim arr() As String = AllTrim(line).Split(",")
                If arr.Count > 1 AndAlso arr(1).ToLower = "value" Then
                    Dim MaterialDT() As DataRow = dtMatSteel.Select("Id='" + arr(14) + "'")

                    If MaterialDT.Count >= 1 Then
                        ' arr(12) is the shape code. It chooses the profile type and which fields
                        ' hold the dimensions; codes other than C, 2C, 2CF, H, 2H, L, 2L, T, P and
                        ' B add no row.
                        If arr(12).ToString = "C" Then
                            'dtCrossSection
                            'Id, Name, Angle, ProfileType, MaterName, MaterialId, D, A, B, Tf, Tw, NotUsed

                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            ' Despite its name, this variable fills the table's second (name)
                            ' column. It is also the value passed to GetCorrectDimensionfromDB
                            ' when the line has no dimensions.
                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledU"
                            ' The material's Name and Id are taken from the looked-up steel row,
                            ' not from the section line.
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            ' The String-to-Double conversion is implicit, so an empty or
                            ' non-numeric field throws InvalidCastException.
                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            Dim TW As Double = arr(21).ToString
                            Dim R1 As Double = arr(22).ToString

                            ' A Boolean from text accepts "True"/"False" or a numeric string
                            ' (non-zero is True); anything else throws.
                            Dim Fab As Boolean = arr(24).ToString

                            ' All four main dimensions being zero means the line carries none, so
                            ' GetCorrectDimensionfromDB is called before scaling.
                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, R1)
                            End If

                            ' Dimensions are scaled by metres per input length unit: 200 in
                            ' millimetres becomes 200 × 0.001 = 0.2.
                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionTw As Double = TW * StructureLenMultiplier
                            Dim NotUsed As Double = R1 * StructureLenMultiplier

                            ' For channels the last column holds R1 from arr(22), scaled like the
                            ' other dimensions.
                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionTw, NotUsed)

                        ElseIf arr(12).ToString = "2C" Or arr(12).ToString = "2CF" Then

                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            ' "2C" maps to RolledDoubleUo and "2CF" to RolledDoubleUc.
                            Dim CrossSectionType As String = IIf(arr(12).ToString = "2C", "RolledDoubleUo",
                                                                 "RolledDoubleUc")
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            Dim TW As Double = arr(21).ToString
                            Dim R1 As Double = arr(22).ToString
                            ' This shape reads arr(24) as a length and scales it, where C, H and L
                            ' read the same field as a Boolean.
                            Dim NotUsed As Double = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, R1)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionTw As Double = TW * StructureLenMultiplier
                            Dim CrossSectionNotUsed As Double = NotUsed * StructureLenMultiplier

                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionTw, CrossSectionNotUsed)

                        ElseIf arr(12).ToString = "H" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledI"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            ' I-sections take the web thickness from arr(23), not from arr(21) as
                            ' channels do, and pass it to GetCorrectDimensionfromDB in the last
                            ' slot.
                            Dim TW As Double = arr(23).ToString
                            Dim Fab As Boolean = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, TW)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionTw As Double = TW * StructureLenMultiplier

                            ' The last column gets the unscaled Boolean Fab.
                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionTw, Fab)

                        ElseIf arr(12).ToString = "2H" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "BoxFl"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            Dim TW As Double = arr(23).ToString
                            ' arr(24) is read twice, once as Boolean and once as Double. Only the
                            ' Double, scaled, goes into the row.
                            Dim Fab As Boolean = arr(24).ToString
                            Dim NotUsed As Double = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, TW)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionTw As Double = TW * StructureLenMultiplier
                            Dim CrossSectionNotUsed As Double = NotUsed * StructureLenMultiplier

                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionTw, CrossSectionNotUsed)

                        ElseIf arr(12).ToString = "L" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledAngle"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            ' For angles arr(23) is a radius, and it fills the position channels
                            ' use for web thickness.
                            Dim R1 As Double = arr(23).ToString
                            Dim Fab As Boolean = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, R1)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionR1 As Double = R1 * StructureLenMultiplier


                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionR1, Fab)

                        ElseIf arr(12).ToString = "2L" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledDoubleLt"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            Dim TW As Double = arr(23).ToString
                            Dim NotUsed As Double = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, TW)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier
                            Dim CrossSectionTw As Double = TW * StructureLenMultiplier

                            ' The last column gets arr(24) unscaled, unlike the 2C and 2H
                            ' branches.
                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, CrossSectionTw, NotUsed)

                        ElseIf arr(12).ToString = "T" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledT"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            Dim D As Double = arr(18).ToString
                            Dim A As Double = arr(17).ToString
                            Dim B As Double = arr(20).ToString
                            Dim TF As Double = arr(19).ToString
                            ' arr(24) must still convert to Boolean even though the value is never
                            ' written.
                            Dim NotUsed As Boolean = arr(24).ToString

                            If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                ' Tees have only four dimensions; the fifth argument is the
                                ' literal 0, and the row's last two columns are 0.
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, 0)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionA As Double = A * StructureLenMultiplier
                            Dim CrossSectionB As Double = B * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier

                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, 0, 0)

                        ElseIf arr(12).ToString = "P" Then
                            Dim iRCSID As Integer = CInt(arr(0).ToString)

                            Dim CrossSectionAngle As String = arr(2).ToString
                            Dim CrossSectionAngle2 As Double = 0
                            Dim CrossSectionType As String = "RolledCHS"
                            Dim CrossSectionName As String = MaterialDT(0)("Name").ToString
                            Dim CrossSectionMaterialId As Integer = CInt(MaterialDT(0)("Id").ToString)

                            ' Tubes read the diameter from arr(17) and the wall thickness from
                            ' arr(18). Only these two are checked for zero, and the thickness
                            ' lands in the eighth column.
                            Dim D As Double = arr(17).ToString
                            Dim TF As Double = arr(18).ToString
                            Dim NotUsed As Boolean = arr(24).ToString

                            If D = 0 And TF = 0 Then
                                GetCorrectDimensionfromDB(CrossSectionAngle, D, TF, 0, 0, 0)
                            End If

                            Dim CrossSectionD As Double = D * StructureLenMultiplier
                            Dim CrossSectionTf As Double = TF * StructureLenMultiplier

                            DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionTf, 0, 0, 0, 0)

                        ElseIf arr(12).ToString = "B" Then
                            ' Box sections look up the material a second time using the same
                            ' arr(14) field; no row is added when that lookup is empty.
                            Dim MatName As String = arr(14)

                            Dim MaterialDT2() As DataRow = dtMatSteel.Select("Id='" + MatName + "'")
                            If MaterialDT2.Count <> 0 Then

                                Dim iRCSID As Integer = CInt(arr(0).ToString)

                                Dim CrossSectionAngle As String = arr(2).ToString
                                Dim CrossSectionAngle2 As Double = 0
                                Dim CrossSectionType As String = "RolledRHS"
                                Dim CrossSectionName As String = MaterialDT2(0)("Name").ToString
                                Dim CrossSectionMaterialId As Integer = CInt(MaterialDT2(0)("Id").ToString)

                                ' Here D comes from arr(17) and A from arr(18), the reverse of the
                                ' C, H, L and T branches.
                                Dim D As Double = arr(17).ToString
                                Dim A As Double = arr(18).ToString
                                Dim B As Double = arr(20).ToString
                                Dim TF As Double = arr(19).ToString
                                Dim NotUsed As Boolean = arr(24).ToString

                                If D = 0 And A = 0 And B = 0 And TF = 0 Then
                                    GetCorrectDimensionfromDB(CrossSectionAngle, D, A, B, TF, 0)
                                End If

                                Dim CrossSectionD As Double = D * StructureLenMultiplier
                                Dim CrossSectionA As Double = A * StructureLenMultiplier
                                Dim CrossSectionB As Double = B * StructureLenMultiplier
                                Dim CrossSectionTf As Double = TF * StructureLenMultiplier

                                DT.Rows.Add(iRCSID, CrossSectionAngle, CrossSectionAngle2, CrossSectionType, CrossSectionName, CrossSectionMaterialId, CrossSectionD, CrossSectionA, CrossSectionB, CrossSectionTf, 0, 0)
                            End If

                        End If
                    End If
                End If
            Next

        End If

        ' Returns the table the branch worked on, or the empty table created at the top.
        Return DT
    End Function

End Class
