' Turns one section of a comma-separated structural model file into rows of the form's shared
' DataTables, choosing a branch from text in the section header and reading each data line by
' field position. The Unit section sets module-level multipliers that later sections use to scale
' forces, lengths, stresses and densities, so it must be handled before the material, node,
' section and result sections. Material rows feed the section lookups, load groups feed the load
' cases, and PROJINFO must leave a row in dtOriginSettings before the material or code sections
' write the country code into row 0. The bIsGenFile flag switches several branches between two
' field layouts.
Option Explicit On
Imports UnitsNet
Imports UnitsNet.Units
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.WebRequestMethods
Imports System.Windows.Forms.ListView
Imports System.ServiceModel.Syndication
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each ElseIf tests firststring with String.Contains, which is case-sensitive and ordinal, and
    ''' only the first matching branch runs, so branch order decides headers that contain more than
    ''' one keyword. The returned dt is a reference to the form-level table a branch filled, not a
    ''' copy. DGN-STEEL, USE-STLD, THICKNESS and SELFWEIGHT headers, and headers matching no branch,
    ''' return the fresh empty table created below. A data line with fewer comma fields than the
    ''' highest index its branch reads throws IndexOutOfRangeException.
    ''' </summary>
    Private Function GetDatatableName(firststring As String, Data As List(Of String)) As DataTable
        Dim dt As New DataTable
        ' These two factors start at 0 on every call and live only for this call; the Unit branch
        ' turns them into EValueMultiplier and DgnForceMultiplier before returning, while its
        ' other results go to module-level fields that outlast the call.
        Dim ForceMultiplierfrAPP As Double = 0
        Dim LengthMultiplierfrAPP As Double = 0
        If firststring.Contains("PROJINFO") Then
            ' PROJINFO appends to dtOriginSettings itself, so the DGN-MATL and DGN-STEEL branches
            ' can later write "CountryCode" into row 0. A line with exactly two fields gives the
            ' description from field 1 and the author from field 0. Any other field count adds a
            ' row of placeholder text, so each data line adds exactly one row.
            dt = dtOriginSettings
            For Each l In Data
                Dim arrPinfo As String() = AllTrim(l).Split(",")
                If arrPinfo.Count() = 2 Then
                    dt.Rows.Add("Project", arrPinfo(1), arrPinfo(0), Date.Today, "AUTODESK")
                Else
                    dt.Rows.Add("Project", "PROJ_DESC", "AUTHOR", Date.Today, "AUTODESK")
                End If
            Next
        ElseIf firststring.Contains("Unit") Then
            ' The Unit branch returns dtOriginSettings unchanged and only sets multipliers. Each
            ' data line is handled in turn, so with several lines the last one's values stand,
            ' except where its token is unrecognised and the earlier value is kept. The keyword
            ' test is case-sensitive, so "UNIT" alone does not reach this branch.
            dt = dtOriginSettings
            For Each l In Data
                Dim ArrUnit As String() = AllTrim(l).Split(",")
                ' Field 0, upper-cased, picks the force unit. ForceMultiplier becomes one input
                ' force unit in kilonewtons, and ForceMultiplierfrAPP the same unit in newtons: KN
                ' gives 1 and 1000, N gives 0.001 and 1. WeightMultiplier takes a hard-coded value
                ' for each unit. The length block below always overwrites LengthUnitDivider when
                ' the length token is recognised. An unrecognised force token changes none of
                ' these values.
                If (ArrUnit(0).ToUpper = "KN") Then
                    LengthUnitDivider = 1000
                    ForceMultiplier = UnitsNet.Force.FromKilonewtons(1).Kilonewtons
                    ForceMultiplierfrAPP = UnitsNet.Force.FromKilonewtons(1).Newtons
                    WeightMultiplier = 101.97
                ElseIf (ArrUnit(0).ToUpper = "N") Then
                    LengthUnitDivider = 1
                    ForceMultiplier = UnitsNet.Force.FromNewtons(1).Kilonewtons
                    ForceMultiplierfrAPP = UnitsNet.Force.FromNewtons(1).Newtons
                    WeightMultiplier = 0.10197
                ElseIf (ArrUnit(0).ToUpper = "TONF") Then
                    LengthUnitDivider = 1
                    ForceMultiplier = UnitsNet.Force.FromTonnesForce(1).Kilonewtons
                    ForceMultiplierfrAPP = UnitsNet.Force.FromTonnesForce(1).Newtons
                    WeightMultiplier = 1000
                ElseIf (ArrUnit(0).ToUpper = "LBF") Then
                    LengthUnitDivider = 1
                    ForceMultiplier = UnitsNet.Force.FromPoundsForce(1).Kilonewtons
                    ForceMultiplierfrAPP = UnitsNet.Force.FromPoundsForce(1).Newtons
                    WeightMultiplier = 0.45359237
                ElseIf (ArrUnit(0).ToUpper = "KIPS") Then
                    LengthUnitDivider = 1
                    ' KIPS uses literal factors in place of a UnitsNet call. They keep the same
                    ' pattern as the other branches: kilonewtons in ForceMultiplier and newtons in
                    ' ForceMultiplierfrAPP, the second being 1000 times the first.
                    ForceMultiplier = 4.4482216
                    ForceMultiplierfrAPP = 4448.2216
                    WeightMultiplier = 453.59237
                ElseIf (ArrUnit(0).ToUpper = "KGF") Then
                    LengthUnitDivider = 1
                    ForceMultiplier = UnitsNet.Force.FromKilogramsForce(1).Kilonewtons
                    ForceMultiplierfrAPP = UnitsNet.Force.FromKilogramsForce(1).Newtons
                    WeightMultiplier = 1
                End If

                ' Field 1, upper-cased, picks the length unit. LengthMultiplier and
                ' LengthMultiplierfrAPP become one input unit in millimetres, and
                ' StructureLenMultiplier becomes one input unit in metres, so coordinates and
                ' section sizes are later stored in metres. A unit line with only one field throws
                ' here.
                If (ArrUnit(1).ToUpper = "M") Then
                    LengthUnitDivider = 1000
                    LengthMultiplier = UnitsNet.Length.FromMeters(1).Millimeters
                    StructureLenMultiplier = UnitsNet.Length.FromMeters(1).Meters
                    LengthMultiplierfrAPP = UnitsNet.Length.FromMeters(1).Millimeters
                    UnitCrossSectionMultiplier = UnitsNet.Length.FromMeters(1).Millimeters
                    ' DgnLenMultiplier is 1 when the product of the two length factors hits the
                    ' test and otherwise takes the millimetre factor. For M the product is 1000 ×
                    ' 1 = 1000, so the result is 1. For MM it is 1 × 0.001, so the result is
                    ' LengthMultiplierfrAPP, also 1. For CM it is 10 × 0.01 = 0.1, so the result
                    ' is 10.
                    DgnLenMultiplier = IIf(LengthMultiplierfrAPP * StructureLenMultiplier = 1000, 1, LengthMultiplierfrAPP)
                ElseIf (ArrUnit(1).ToUpper = "MM") Then
                    LengthUnitDivider = 1
                    LengthMultiplier = UnitsNet.Length.FromMillimeters(1).Millimeters
                    LengthMultiplierfrAPP = UnitsNet.Length.FromMillimeters(1).Millimeters
                    StructureLenMultiplier = UnitsNet.Length.FromMillimeters(1).Meters
                    ' MM sets UnitCrossSectionMultiplier to a literal 1, the same value the
                    ' UnitsNet pattern of the other branches would give for millimetres.
                    UnitCrossSectionMultiplier = 1
                    DgnLenMultiplier = IIf(LengthMultiplierfrAPP * StructureLenMultiplier = 1000, 1, LengthMultiplierfrAPP)
                ElseIf (ArrUnit(1).ToUpper = "CM") Then
                    LengthUnitDivider = 1
                    LengthMultiplier = UnitsNet.Length.FromCentimeters(1).Millimeters
                    LengthMultiplierfrAPP = UnitsNet.Length.FromCentimeters(1).Millimeters
                    StructureLenMultiplier = UnitsNet.Length.FromCentimeters(1).Meters
                    UnitCrossSectionMultiplier = UnitsNet.Length.FromCentimeters(1).Millimeters
                    DgnLenMultiplier = IIf(LengthMultiplierfrAPP * StructureLenMultiplier = 1000, 1, LengthMultiplierfrAPP)
                ElseIf (ArrUnit(1).ToUpper = "IN") Then
                    LengthUnitDivider = 1
                    LengthMultiplier = UnitsNet.Length.FromInches(1).Millimeters
                    LengthMultiplierfrAPP = UnitsNet.Length.FromInches(1).Millimeters
                    StructureLenMultiplier = UnitsNet.Length.FromInches(1).Meters
                    UnitCrossSectionMultiplier = UnitsNet.Length.FromInches(1).Millimeters
                    ' Imperial units use a "< 100" test instead of "= 1000". Inches give 25.4 ×
                    ' 0.0254 = 0.64516 and feet give 304.8 × 0.3048 ≈ 92.9, both under 100, so
                    ' DgnLenMultiplier is 1 for either unit.
                    DgnLenMultiplier = IIf(LengthMultiplierfrAPP * StructureLenMultiplier < 100, 1, LengthMultiplierfrAPP)
                ElseIf (ArrUnit(1).ToUpper = "FT") Then
                    LengthUnitDivider = 1
                    LengthMultiplier = UnitsNet.Length.FromFeet(1).Millimeters
                    LengthMultiplierfrAPP = UnitsNet.Length.FromFeet(1).Millimeters
                    StructureLenMultiplier = UnitsNet.Length.FromFeet(1).Meters
                    UnitCrossSectionMultiplier = UnitsNet.Length.FromFeet(1).Millimeters
                    DgnLenMultiplier = IIf(LengthMultiplierfrAPP * StructureLenMultiplier < 100, 1, LengthMultiplierfrAPP)
                End If
                ' The derived factors are recomputed after every unit line. EValueMultiplier is
                ' newtons per input force unit divided by squared millimetres per input length
                ' unit, or exactly 1 when the force unit is newtons: kN with m gives 1000 / (1000
                ' × 1000) = 0.001, and kN with mm gives 1000. If the length token was
                ' unrecognised, LengthMultiplierfrAPP is still 0, and the Double division yields
                ' Infinity rather than throwing.
                EValueMultiplier = IIf(ForceMultiplierfrAPP = 1, 1, ForceMultiplierfrAPP / (LengthMultiplierfrAPP * LengthMultiplierfrAPP))
                ' fyfuValueMultiplier uses the kilonewton force factor over squared millimetres
                ' per length unit, so kN with m gives 1 / 1000², which is 0.000001.
                fyfuValueMultiplier = ForceMultiplier / (LengthMultiplier * LengthMultiplier)
                ' UnitMassMultiplier divides WeightMultiplier by the cube of metres per length
                ' unit. With m it equals WeightMultiplier. With mm and kN it is 101.97 / 0.001³,
                ' about 1.0197 × 10^11.
                UnitMassMultiplier = WeightMultiplier / (StructureLenMultiplier * StructureLenMultiplier * StructureLenMultiplier)
                ' DgnForceMultiplier is the newtons-per-unit factor that the SDGNRLT and
                ' STEELDESIGNRESULT branches apply to every force and moment they read.
                DgnForceMultiplier = ForceMultiplierfrAPP
            Next
        ElseIf firststring.Contains("DGN-MATL") Then
            ' MId numbers steel materials 1, 2, 3 in the order their lines appear, but only the
            ' generated layout uses it as the Id; the other layout takes the Id from field 0.
            Dim MId As Integer = 1
            dt = dtMatSteel
            For Each l In Data
                Dim arrMaterial As String() = AllTrim(l).Split(",")
                ' Only lines whose field 1 contains "STEEL" become rows. Other material lines are
                ' skipped and do not advance MId.
                If (arrMaterial(1).Contains("STEEL")) Then
                    If (Not bIsGenFile) Then
                        ' In this layout the country code comes from field 17, and fy, fu, Es, v
                        ' and the density from fields 4, 5, 11, 18 and 7. fy and y are String
                        ' variables, so each result is stored as text and VB converts it back to a
                        ' number for the comparisons and products below.
                        CountryCode = GetCountryCode(arrMaterial(17))
                        Dim d As String = arrMaterial(2).ToString()
                        Dim fy As String = Double.Parse(arrMaterial(4)) / Double.Parse(EValueMultiplier)
                        Dim fu As String = Double.Parse(arrMaterial(5)) / EValueMultiplier
                        Dim Es As Double = Double.Parse(arrMaterial(11)) / EValueMultiplier
                        Dim v As Double = Double.Parse(arrMaterial(18)) / EValueMultiplier
                        Dim y As String = Double.Parse(arrMaterial(7)) * UnitMassMultiplier

                        ' Each value is divided by EValueMultiplier. If the result falls below the
                        ' threshold (1,000,000 for fy, 100,000 for the others), it is then
                        ' multiplied by EValueMultiplier twice, giving the input times
                        ' EValueMultiplier overall. With kN and m (0.001), an fy of 235000 becomes
                        ' 235,000,000 and is kept as is. An fy of 235 becomes 235,000, falls below
                        ' the threshold and ends as 0.235.
                        If fy < 1000000 Then
                            fy = fy * Double.Parse(EValueMultiplier) * Double.Parse(EValueMultiplier)
                        End If
                        If fu < 100000 Then
                            fu = fu * EValueMultiplier * EValueMultiplier
                        End If
                        If Es < 100000 Then
                            Es = Es * EValueMultiplier * EValueMultiplier
                        End If
                        If v < 100000 Then
                            v = v * EValueMultiplier * EValueMultiplier
                        End If

                        ' Rows.Add fills columns by position, so this order must match
                        ' dtMatSteel's column order. Field 0 becomes the Id, field 2 the name,
                        ' then come the scaled values, fields 6 and 9 as read, and fixed constants
                        ' ending in "Bilinear".
                        dt.Rows.Add(arrMaterial(0), d, fy, fu, Double.Parse(arrMaterial(6)), y, 0.6, Double.Parse(arrMaterial(9)), 45, False, 0, Es, v, 335000000.00000006, 470000000.00000006, "Bilinear")
                    Else
                        ' The generated layout reads the country code from field 4 only when the
                        ' line has exactly 76 fields; otherwise CountryCode keeps whatever it
                        ' already held. Strengths, stiffness, v and density come from fields 9,
                        ' 10, 15, 16 and 7, scaled by the same divide-then-threshold rule.
                        If arrMaterial.Length = 76 Then
                            CountryCode = GetCountryCodeGen(arrMaterial(4))
                        End If
                        Dim d As String = arrMaterial(2).ToString()
                        Dim fy As String = Double.Parse(arrMaterial(9)) / Double.Parse(EValueMultiplier)
                        Dim fu As String = Double.Parse(arrMaterial(10)) / EValueMultiplier
                        Dim Es As Double = Double.Parse(arrMaterial(15)) / EValueMultiplier
                        Dim v As Double = Double.Parse(arrMaterial(16)) / EValueMultiplier
                        Dim y As String = Double.Parse(arrMaterial(7)) * UnitMassMultiplier

                        If fy < 1000000 Then
                            fy = fy * Double.Parse(EValueMultiplier) * Double.Parse(EValueMultiplier)
                        End If
                        If fu < 100000 Then
                            fu = fu * EValueMultiplier * EValueMultiplier
                        End If
                        If Es < 100000 Then
                            Es = Es * EValueMultiplier * EValueMultiplier
                        End If
                        If v < 100000 Then
                            v = v * EValueMultiplier * EValueMultiplier
                        End If
                        ' Here the Id is MId, field 11 fills the column that field 6 fills in the
                        ' other layout, and the column that takes field 9 there is 0.
                        dt.Rows.Add(MId, d, fy, fu, Double.Parse(arrMaterial(11)), y, 0.6, 0, 45, False, 0, Es, v, 335000000.00000006, 470000000.00000006, "Bilinear")
                        MId += 1
                    End If
                End If
            Next
            ' Runs once after all lines and writes the last CountryCode set, or the value held
            ' before this call if no line set one, into row 0 of dtOriginSettings. That table must
            ' already hold a row, which the PROJINFO branch adds.
            dtOriginSettings.Rows(0)("CountryCode") = CountryCode
        ElseIf firststring.Contains("DGN-STEEL") Then
            ' Only generated files use this header. Each line whose field 0 contains "CODE=" sets
            ' CountryCode from the second piece of that field split on "=", and writes it into row
            ' 0 at once, so the last such line wins. Nothing is added to dt.
            If (bIsGenFile) Then
                For Each l In Data
                    Dim ArrField() As String = AllTrim(l).Split(",")
                    If (ArrField(0).Contains("CODE=")) Then
                        Dim ArrFieldCode() As String = AllTrim(ArrField(0)).Split("=")
                        CountryCode = GetCountryCodeGen(ArrFieldCode(1))
                        dtOriginSettings.Rows(0)("CountryCode") = CountryCode
                    End If
                Next
            End If
        ElseIf firststring.Contains("NODE") Then
            ' Nodes are appended to dtPoint3D, and rows from earlier calls are kept and included
            ' in the floor numbering below.
            dt = dtPoint3D
            For Each l In Data
                ' Lines that are blank after AllTrim are skipped. Each node gets field 0 as Id,
                ' the name "N" plus that Id, and X, Y and Z from fields 1 to 3 times
                ' StructureLenMultiplier, so with MM input a coordinate of 3000 is stored as 3.
                Dim astring As String = AllTrim(l)
                If astring.Length > 0 Then
                    Dim Ar As String() = astring.Split(","c)
                    dt.Rows.Add(Ar(0), "N" + Ar(0), Ar(1) * StructureLenMultiplier, Ar(2) * StructureLenMultiplier, Ar(3) * StructureLenMultiplier)
                End If
            Next

            Dim UniqueZ = (From row In (dtPoint3D.Select("", "Z ASC")) Select row.Field(Of Integer)("Z")).Distinct

            ' ToTable(True, "Z") yields one row per distinct Z value, in the view's order. Each
            ' pass of the outer loop gives every node with that Z the same Floor number, counting
            ' from 0. With an unsorted view and node Z values 0, 3, 0, 6, the floors are 0, 1, 0,
            ' 2. The inner loop visits every node once per distinct Z.
            Dim newDt As DataTable = dtPoint3D.DefaultView.ToTable(True, "Z")
            Dim Cnt As Integer = 0
            For Each dr As DataRow In newDt.Rows
                For Each drOrig As DataRow In dtPoint3D.Rows
                    If drOrig("Z") = dr("Z") Then
                        drOrig("Floor") = Cnt
                    End If
                Next
                Cnt += 1
            Next


        ElseIf firststring.Contains("ELEMENT") Then
            ' Only the non-generated layout is read. Each line adds one row to each of
            ' dtLineSegment3D, dtPolyLine3D and dtElement1D. All three are keyed by field 0, with
            ' fields 4 and 5 as the start and end point Ids. A dtColumn row is added as well when
            ' GetElemType returns "COLUMN". Fields 4 to 7 go to GetElemType, so lines need at
            ' least eight fields.
            If Not bIsGenFile Then
                dt = dtLineSegment3D
                For Each l In Data
                    Dim ArrField() As String = AllTrim(l).Split(",")
                    ' The flag is True only when field 1 is exactly "TENSTR". elemLength starts at
                    ' 0 and is passed to GetElemType with it.
                    Dim bIsTensionStrut As Boolean = IIf(ArrField(1).ToString() = "TENSTR", True, False)
                    Dim elemLength As Double = 0
                    Dim sElemType As String = GetElemType(ArrField(4), ArrField(5), ArrField(6), ArrField(7), elemLength, bIsTensionStrut)
                    dt.Rows.Add(ArrField(0), "Point3D", ArrField(4), "Point3D", ArrField(5), ArrField(3), ArrField(6))
                    dtPolyLine3D.Rows.Add(ArrField(0), "Point3D", ArrField(4), "Point3D", ArrField(5))
                    dtElement1D.Rows.Add(ArrField(0), "E" + ArrField(0), ArrField(4), ArrField(5), ArrField(0), ArrField(6))
                    If sElemType = "COLUMN" Then
                        ' Column rows carry fields 0 and 2 to 6 plus the length GetLength computes
                        ' from the two end point Ids. BEAMLOAD later finds dtLineSegment3D rows by
                        ' the same Id held in field 0 of its own lines.
                        dtColumn.Rows.Add(ArrField(0), ArrField(2), ArrField(3), ArrField(4), ArrField(5), ArrField(6), GetLength(ArrField(4), ArrField(5)))
                    End If
                Next
            End If
        ElseIf firststring.Contains("USE-STLD") Then
            ' This branch reads the header line itself, not Data. Its second comma field becomes
            ' LoadCaseName, the name BEAMLOAD filters on. A name containing "StaticLoadSet" is
            ' stored with "***" appended, so it matches only a load group or result row whose name
            ' carries that suffix. The header must have at least two fields.
            Dim ArrLoadCase As String() = AllTrim(firststring).Split(",")
            If Not ArrLoadCase(1).Contains("StaticLoadSet") Then
                LoadCaseName = ArrLoadCase(1)
            Else
                LoadCaseName = ArrLoadCase(1) & "***"
            End If

        ElseIf firststring.Contains("THICKNESS") Then
            ' The first line whose field 2 equals "value" in any case sets bFileWithSlab and jumps
            ' to Endline, skipping the remaining lines. The empty new table is returned either
            ' way.
            For Each l In Data
                Dim ArrField() As String = AllTrim(l).Split(",")
                If ArrField(2).ToLower = "value" Then
                    bFileWithSlab = True
                    GoTo Endline
                End If
            Next
        ElseIf firststring.Contains("MEMBER") Then
            ' Only the non-generated layout is read. Each line adds one dtMember1D row with field
            ' 0 as Id, the joined segment Ids, the material Id and the member name.
            If Not bIsGenFile Then
                dt = dtMember1D
                For Each l In Data
                    ' MemName comes from field 3 of the raw line, trimmed on its own, while the
                    ' rest of the parsing uses the AllTrim-ed fields. A line with fewer than four
                    ' fields throws here before any row is added.
                    Dim MemName As String = l.Split(",")(3).Trim
                    Dim ArrAllField() As String = AllTrim(l).Split(",")
                    Dim sLineSegmentIds As String = ""
                    ' Numeric fields from index 1 onward form the segment list. With exactly four
                    ' fields each numeric field replaces the previous one, so "5,10,11,S1" yields
                    ' "11". With more fields they are joined, with a comma after each one that is
                    ' not the line's last field, so "5,10,11,12,13" yields "10,11,12,13".
                    For iSegid As Integer = 1 To ArrAllField.Length - 1
                        If IsNumeric(ArrAllField(iSegid)) Then
                            If ArrAllField.Length = 4 Then
                                sLineSegmentIds = ArrAllField(iSegid)
                            Else
                                sLineSegmentIds = sLineSegmentIds + ArrAllField(iSegid) + IIf((iSegid + 1) < ArrAllField.Length, ",", "")
                            End If

                        End If
                    Next
                    Dim sMatId As String = ""
                    ' Field 3 fills both the material Id column and, through MemName, the name
                    ' column.
                    If ArrAllField.Length >= 4 Then
                        sMatId = ArrAllField(3).ToString()
                    End If
                    dt.Rows.Add(ArrAllField(0), sLineSegmentIds, sMatId, MemName)
                Next
            End If
        ElseIf firststring.Contains("STLDCASE") And Not (firststring.Contains("Cases1")) And Not (firststring.Contains("Cases2")) And Not bIsGenFile Then
            ' The "Cases1" and "Cases2" exclusions keep headers such as the DGNSTLDCASE2 one,
            ' which also contain "STLDCASE", out of this branch so they reach their own branch
            ' below. Each line becomes a load group with Ids counting from 1, Name from field 0,
            ' field 1 in the last column, and fixed values in the columns between.
            dt = dtLoadGroup
            Dim Lid As Integer = 1
            For Each l In Data
                Dim arrints As String() = AllTrim(l).Split(",")
                dt.Rows.Add(Lid, arrints(0), "Standard", "Permanent", 1, 1, 1, 1, arrints(1))
                Lid += 1
            Next

        ElseIf firststring.Contains("*LOADCOMB") And bIsGenFile Then
            ' For generated files, load groups come only from lines whose field 1 contains
            ' "STEEL". Ids count 1, 2, 3 over those lines, and Name keeps the whole of field 0.
            ' Field 0 must contain "=", because the next split takes the piece after it and throws
            ' otherwise.
            dt = dtLoadGroup
            Dim Lid As Integer = 1
            For Each l In Data
                Dim arrints As String() = AllTrim(l).Split(",")
                If arrints(1).Contains("STEEL") Then
                    Dim LoadCaseNumber As String = arrints(0).Split("=")(1)
                    dt.Rows.Add(Lid, arrints(0), "Standard", "Permanent", 1, 1, 1, 1, arrints(1))
                    Lid += 1
                End If
            Next
        ElseIf firststring.Contains("DGNSTLDCASE2") And firststring.Contains("Cases2") Then
            ' Load cases are built against dtLoadGroup, so the STLDCASE or *LOADCOMB branch must
            ' have filled it first; with no groups the index below becomes 0 and Rows(-1) throws.
            ' Lines with an empty field 0, and lines whose field 1 contains "envelope" in any
            ' case, are skipped and do not advance the index.
            dt = dtLoadCase

            Dim iloadIndex As Integer = 1
            For Each l In Data
                Dim ArrField() As String = AllTrim(l).Split(",")
                If (ArrField(0).Length > 0) Then
                    If Not ArrField(1).ToLower().ToString().Contains("envelope") Then
                        Dim FactorList As String = ""
                        ' When field 1 contains "eq" or "lcb" in any case, that field goes to
                        ' GetListOfDecimals for the factor list. Otherwise fields 2 to the end are
                        ' joined with commas, so "C1,DL+LL,1.2,1.6" gives "1.2,1.6".
                        If (ArrField(1).ToLower().ToString().Contains("eq") Or (ArrField(1).ToLower().ToString().Contains("lcb"))) Then
                            FactorList = GetListOfDecimals(ArrField(1))
                        Else
                            For iStart As Integer = 2 To ArrField.Length - 1
                                FactorList = FactorList & ArrField(iStart) & IIf((iStart + 1) < ArrField.Length, ",", "")
                            Next
                        End If
                        ' The index is capped at the number of load groups, so extra cases reuse
                        ' the last group. With three groups, five accepted lines get indices 1, 2,
                        ' 3, 3, 3, and the Id column repeats 3.
                        iloadIndex = IIf(iloadIndex > (dtLoadGroup.Rows.Count), dtLoadGroup.Rows.Count, iloadIndex)
                        ' The case name is the matched group's Name, a hyphen and field 0. The
                        ' group's Id is kept as text to link the case back to dtLoadGroup.
                        Dim sLoadCase = dtLoadGroup.Rows(iloadIndex - 1)("Name").ToString + "-" + ArrField(0).ToString
                        Dim sLoadGroupId = dtLoadGroup.Rows(iloadIndex - 1)("Id").ToString
                        dt.Rows.Add(iloadIndex, ArrField(0), FactorList, ArrField(1), sLoadCase, sLoadGroupId)
                        iloadIndex += 1
                    End If
                End If
            Next
        ElseIf firststring.Contains("ELEMANALRES") And firststring.Contains("Nodal DGN Loads") Then
            ' Only the last line of Data is read, and only when it has more than one field; its
            ' field 14 becomes iLastNodeNo. An empty Data list makes Data(-1) throw. No rows are
            ' added, so dtELEMANALRES is returned as it stands.
            dt = dtELEMANALRES
            Dim lastNodeField As String() = AllTrim(Data(Data.Count - 1)).Split(",")
            If lastNodeField.Length > 1 Then
                iLastNodeNo = lastNodeField(14).ToString()
            End If

        ElseIf firststring.Contains("SDGNRLT") Then
            ' dt points at dtOriginSettings, so the caller gets that table back, but the rows go
            ' to dtELEMANALRES. Only lines whose field 0 contains "elem" in any case are read.
            ' Field 2 is the element Id, and field 7 is stored as "sLCB" plus its text.
            dt = dtOriginSettings
            For Each l In Data
                Dim ArrField() As String = AllTrim(l).Split(",")
                If ArrField(0).ToLower().ToString().Contains("elem") Then
                    ' Start values come from fields 11 to 16 and end values from fields 19 to 24.
                    ' CDbl and CInt convert with the current culture and throw
                    ' InvalidCastException on non-numeric text.
                    Dim Nstax As Double = CDbl(ArrField(11))
                    Dim Mstax As Double = CDbl(ArrField(14))
                    Dim Mstay As Double = CDbl(ArrField(15))
                    Dim Mstaz As Double = CDbl(ArrField(16))
                    Dim Vstax As Double = CDbl(ArrField(12))
                    Dim Vstay As Double = CDbl(ArrField(13))

                    Dim ElemId As Integer = CInt(ArrField(2))
                    Dim iLcId As String = "sLCB" + CStr(ArrField(7))

                    Dim Nendx As Double = CDbl(ArrField(19))
                    Dim Mendx As Double = CDbl(ArrField(22))
                    Dim Mendy As Double = CDbl(ArrField(23))
                    Dim Mendz As Double = CDbl(ArrField(24))
                    Dim Vendy As Double = CDbl(ArrField(20))
                    Dim Vendz As Double = CDbl(ArrField(21))
                    ' Forces are multiplied by DgnForceMultiplier, and moments also by
                    ' DgnLenMultiplier and StructureLenMultiplier. With kN and m (1000, 1, 1) a
                    ' moment of 12.5 is stored as 12500. With kN and mm (1000, 1, 0.001) it stays
                    ' 12.5. A force of 12.5 becomes 12500 in both cases.
                    dtELEMANALRES.Rows.Add(ElemId, iLcId, Nstax * DgnForceMultiplier, Vstax * DgnForceMultiplier, Vstay * DgnForceMultiplier, Mstax * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Mstay * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Mstaz * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Nendx * DgnForceMultiplier, Vendy * DgnForceMultiplier, Vendz * DgnForceMultiplier, Mendx * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Mendy * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Mendz * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier)
                End If
            Next
        ElseIf firststring.Contains("STEELDESIGNRESULT") Then  'uesd for load combination
            ' Nothing is read unless Data has lines and field 0 of its first line parses as an
            ' Integer. That number, Callocnumber, decides which rows the non-generated layout
            ' registers as combinations. lcid counts only lines with exactly ten fields, so other
            ' lines leave no gap in the numbering.
            dt = dtLoadCombimnation
            Dim lcid As Integer = 1
            If Data.Count <> 0 Then
                Dim LineId As String = Data(0).Split(",")(0)
                Dim lineIdNumber As Integer = 0
                If (Integer.TryParse(LineId, lineIdNumber)) Then
                    Dim Callocnumber As Integer = CInt(Data(0).Split(",")(0))
                    For Each l In Data
                        Dim ArrField() As String = AllTrim(l).Split(",")
                        If ArrField.Length = 10 Then
                            Dim Calcnumber As Integer = CInt(ArrField(0))
                            Dim AllocNo As Integer = CInt(ArrField(1))
                            ' The pattern removes every character that is not a word character, a
                            ' backslash or a hyphen, so "LC 1(a)" becomes "LC1a". This cleaned
                            ' text is the key in both lookup lists.
                            Dim lcname = Regex.Replace(ArrField(2), "[^\w\\-]", "")
                            Dim AddMemberstd As Integer = CInt(ArrField(3))
                            Dim Faxial As Double = CDbl(ArrField(4))
                            Dim Fv As Double = CDbl(ArrField(5))
                            Dim Mmax As Double = CDbl(ArrField(6))
                            Dim Mmax1 As Double = CDbl(ArrField(7))
                            Dim Mlt As Double = CDbl(ArrField(8))
                            Dim Vz As Double = CDbl(ArrField(9))
                            ' UniqueComboflag is shared form state. A line is registered in
                            ' ListView1 and the two maps only while every line before it
                            ' qualified: AllocNo 0 for generated files, Calcnumber equal to the
                            ' first line's number otherwise. The first failing line sets the flag
                            ' to False, and this method never sets it back to True, so later lines
                            ' and later calls register nothing.
                            If bIsGenFile Then
                                If AllocNo = 0 And UniqueComboflag Then
                                    ListView1.Items.Add(lcname)
                                    LCIDtoNameList(lcname) = lcid
                                    LCNametoIDList(lcid) = lcname
                                Else
                                    UniqueComboflag = False
                                End If
                            Else
                                If Calcnumber = Callocnumber And UniqueComboflag Then
                                    ListView1.Items.Add(lcname)
                                    LCIDtoNameList(lcname) = lcid
                                    LCNametoIDList(lcid) = lcname
                                Else
                                    UniqueComboflag = False
                                End If
                            End If
                            ' Every ten-field line adds a row whether or not it was registered.
                            ' Its combination Id is looked up by cleaned name, so a repeated name
                            ' maps to the lcid of its latest registration. Faxial, Fv and Mmax
                            ' take only DgnForceMultiplier, while Mmax1, Mlt and Vz are also
                            ' scaled by DgnLenMultiplier and StructureLenMultiplier.
                            dt.Rows.Add(lcid, LCIDtoNameList(lcname), Calcnumber, AllocNo, lcname, AddMemberstd, Faxial * DgnForceMultiplier, Fv * DgnForceMultiplier, Mmax * DgnForceMultiplier, Mmax1 * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Mlt * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier, Vz * DgnForceMultiplier * DgnLenMultiplier * StructureLenMultiplier)
                            lcid += 1
                        End If
                    Next


                End If


            End If

        ElseIf firststring.Contains("BEAMLOAD") Then
            ' The beam-load lines are walked with running state declared outside the loop, so a
            ' start value on one line and an end value on a later line pair up. Lcid starts at
            ' 1000 and rises by one for each completed pair.
            dt = dtELEMANALRES
            Dim Lcid As Integer = 1000
            Dim ielem1 As Integer = 0
            Dim ielem2 As Integer = 0
            Dim GXi As Double = 0
            Dim GYi As Double = 0
            Dim GZi As Double = 0
            Dim MXi As Double = 0
            Dim MYi As Double = 0
            Dim MZi As Double = 0

            Dim GXj As Double = 0
            Dim GYj As Double = 0
            Dim GZj As Double = 0
            Dim MXj As Double = 0
            Dim MYj As Double = 0
            Dim MZj As Double = 0

            For Each l In Data
                Dim ArrField() As String = AllTrim(l).Split(",")
                If (ArrField.Length > 1) Then
                    ' Each line is matched to its segment by field 0, to stored nodal results by
                    ' that element and the current LoadCaseName, and to the load group named
                    ' LoadCaseName. The filters are built by placing those texts inside single
                    ' quotes. Work happens only when exactly one group and one segment match, so a
                    ' LoadCaseName that names no group, such as one with the "***" suffix, makes
                    ' every line do nothing.
                    Dim dtPoint As DataRow() = dtLineSegment3D.Select("Id='" + ArrField(0) + "'")
                    Dim dtNodal As DataRow() = dtELEMANALRES.Select("ElemId='" + ArrField(0) + "' AND LcomName='" + LoadCaseName + "'")
                    Dim dtcount As DataRow() = dtLoadGroup.Select("Name='" + LoadCaseName + "'")
                    If dtcount.Count = 1 Then
                        If dtPoint.Count = 1 Then
                            ' Field 10 equal to 0 marks a start value: the segment's StartPointID
                            ' is taken, and field 11 goes to the GX, GY or GZ start component
                            ' chosen by field 3. Field 12 equal to 1 does the same for the end,
                            ' with EndPointID and field 13. These comparisons convert the field
                            ' text to a number, so non-numeric text there throws.
                            If ArrField(10) = 0 Then
                                ielem1 = dtPoint(0)("StartPointID")
                                If ArrField(3) = "GX" Then
                                    GXi = ArrField(11)
                                ElseIf ArrField(3) = "GY" Then
                                    GYi = ArrField(11)
                                ElseIf ArrField(3) = "GZ" Then
                                    GZi = ArrField(11)
                                End If
                            End If
                            If ArrField(12) = 1 Then
                                ielem2 = dtPoint(0)("EndPointID")
                                If ArrField(3) = "GX" Then
                                    GXj = ArrField(13)
                                ElseIf ArrField(3) = "GY" Then
                                    GYj = ArrField(13)
                                ElseIf ArrField(3) = "GZ" Then
                                    GZj = ArrField(13)
                                End If
                            End If
                            Dim bIsForceLoad As Boolean = IIf(((ArrField(10) = 0) And (ArrField(12) = 1)), True, False)

                            ' A pair is complete once both point Ids are above zero. Lcid then
                            ' rises, and every accumulator and both point Ids return to zero, so
                            ' the next pair starts clean. A point Id of 0 in the segment table
                            ' never completes a pair.
                            If ((ielem1 > 0) And (ielem2 > 0)) Then
                                If dtNodal.Count = 0 Then
                                    Dim icountNodal As Integer = 1 + dtNodal.Count
                                Else
                                    If dtNodal.Count <= 0 AndAlso (dtNodal.Count > 0 And Not dtNodal(0)("MajLoad").ToString.Contains(ArrField(3))) Then
                                        Dim index As Integer = dtLoadGroup.Rows.IndexOf(dtcount(0))
                                        If (index >= dtLoadGroup.Rows.Count() - 1) Then
                                            index = 0
                                        End If
                                        LoadCaseName = dtLoadGroup.Rows(index + 1)("Name").ToString
                                        Dim icountNodal As Integer = (dtNodal.Count) + 1
                                    End If
                                End If
                                Lcid += 1
                                ielem1 = 0
                                ielem2 = 0
                                GXi = 0
                                GYi = 0
                                GZi = 0
                                MXi = 0
                                MYi = 0
                                MZi = 0

                                GXj = 0
                                GYj = 0
                                GZj = 0
                                MXj = 0
                                MYj = 0
                                MZj = 0

                            End If
                        End If
                    End If
                End If
            Next

        ElseIf firststring.Contains("SELFWEIGHT") Then
            ' A SELFWEIGHT header only sets bConsiderSelfWeight; its lines are not read and the
            ' empty table is returned.
            bConsiderSelfWeight = True

        ElseIf firststring.Contains("SECTION") Then
            ' dtCrossSection gets one row per accepted line, with every size multiplied by
            ' StructureLenMultiplier to convert input lengths to metres, so the Unit section must
            ' come first. The non-generated layout accepts lines whose field 1 is "value" or
            ' "dbuser" in any case, or "COMBINED" after upper-casing. It then looks up the
            ' material by Id and skips the line when no material has that Id.
            dt = dtCrossSection
            If (Not bIsGenFile) Then
                For Each l In Data
                    Dim ArrField() As String = AllTrim(l).Split(",")
                    If ((ArrField.Count > 1)) Then
                        If ((ArrField(1).ToLower = "value") Or (ArrField(1).ToLower = "dbuser") Or (ArrField(1).ToUpper = "COMBINED")) Then
                            ' A "dbuser" line holds its material Id in field 13, and the other two
                            ' kinds in field 14. The shape code in field 12 then picks the profile
                            ' text written to the Steel column; a code not handled below adds no
                            ' row.
                            Dim iIndexArrField As Integer = IIf((ArrField(1).ToLower = "dbuser"), 13, 14)
                            Dim dtMat As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                            If dtMat.Count >= 1 Then
                                If ArrField(12).ToString() = "C" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    ' For channels the Id, name and sizes come from fields 0, 2
                                    ' and 17 to 22, and the material name and Id from the
                                    ' dtMatSteel row found above. Assigning text to Integer and
                                    ' Double variables relies on VB's implicit conversion, which
                                    ' throws on non-numeric text.
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledU"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim bf As Double = ArrField(21).ToString()
                                    Dim hw As Double = ArrField(22).ToString()
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    'check the dimesion empth
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        ' When fields 17 to 20 are all zero, the section name and
                                        ' the size variables are passed to
                                        ' GetCorrectDimensionfromDB. The row below then uses
                                        ' whatever values the variables hold.
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, hw * StructureLenMultiplier)

                                ElseIf ArrField(12).ToString() = "2C" Or ArrField(12).ToString() = "2CF" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    ' 2C and 2CF share one branch: "2C" gives "RolledDoubleUo" and
                                    ' "2CF" gives "RolledDoubleUc".
                                    Dim Steel As String = IIf((ArrField(12).ToString() = "2C"), "RolledDoubleUo", "RolledDoubleUc")
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim bf As Double = ArrField(21).ToString()
                                    Dim hw As Double = ArrField(22).ToString()
                                    Dim iRot As Double = ArrField(24).ToString()
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    ' Unlike the C shape, the last column is field 24, read as a
                                    ' Double and scaled by StructureLenMultiplier, in place of hw.
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, iRot * StructureLenMultiplier)


                                ElseIf ArrField(12).ToString() = "H" Then
                                    ' H shapes are written as "RolledI", and their tenth size
                                    ' comes from field 23 rather than field 22 as for channels.
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledI"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim hw As Double = ArrField(23).ToString()
                                    ' Field 24 is converted to Boolean, "0" giving False and any
                                    ' other number True, and goes unscaled into the last column.
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, hw * StructureLenMultiplier, iRot)

                                ElseIf ArrField(12).ToString() = "2H" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    ' 2H is written as "BoxFl". Field 24, read as the Double tf
                                    ' and scaled, fills the last column, and field 23 fills the
                                    ' one before it.
                                    Dim Steel = "BoxFl"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim hw As Double = ArrField(23).ToString()
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    Dim tf As Double = ArrField(24).ToString()
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, hw * StructureLenMultiplier, tf * StructureLenMultiplier)

                                ElseIf ArrField(12).ToString() = "L" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    ' L shapes are written as "RolledAngle" with the H layout:
                                    ' field 23 scaled as the tenth size, and field 24 as an
                                    ' unscaled Boolean in the last column.
                                    Dim Steel = "RolledAngle"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim hw As Double = ArrField(23).ToString()
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, hw * StructureLenMultiplier, iRot)

                                ElseIf ArrField(12).ToString() = "2L" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    ' 2L is written as "RolledDoubleLt". Field 24 is read as a
                                    ' Double and written unscaled, unlike 2C and 2H, which scale
                                    ' it.
                                    Dim Steel = "RolledDoubleLt"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim hw As Double = ArrField(23).ToString() 'b2
                                    Dim iRot As Double = ArrField(24).ToString() 'bs
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, hw * StructureLenMultiplier, iRot)

                                ElseIf ArrField(12).ToString() = "T" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledT"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        ' d1 gets a copy of the name, so d, which is written to
                                        ' the row, keeps the text from field 2 whatever the lookup
                                        ' does with its first argument. A spare hw fills the sixth
                                        ' argument. T rows get 0 in the last two columns.
                                        Dim d1 As String = d
                                        Dim hw As Double = 0.0
                                        GetCorrectDimensionfromDB(d1, dbl, db, b, h, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, 0, 0)

                                ElseIf ArrField(12).ToString() = "P" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = ArrField(2).ToString()
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledCHS"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim d_t As Double = ArrField(18).ToString()
                                    Dim iRot As Boolean = ArrField(24).ToString()
                                    ' Pipes read only two sizes, db from field 17 and d_t from
                                    ' field 18, and use the lookup only when both are zero. There
                                    ' the pair is passed as the second and third arguments with
                                    ' zeroed spare values after them, and the row leaves the last
                                    ' four columns at 0.
                                    If ((db = 0.0) And (d_t = 0.0)) Then
                                        Dim d2 As String = d
                                        Dim tf As Double = 0.0
                                        Dim hw As Double = 0.0
                                        Dim b As Double = 0.0
                                        GetCorrectDimensionfromDB(d2, db, d_t, tf, b, hw)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, db * StructureLenMultiplier, d_t * StructureLenMultiplier, 0, 0, 0, 0)

                                ElseIf ArrField(12).ToString() = "B" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='" + ArrField(iIndexArrField) + "'")
                                    ' This shape adds a row only when the material lookup returns
                                    ' a row.
                                    If dtSectionsMaterial.Count <> 0 Then
                                        Dim no As Integer = ArrField(0).ToString()
                                        Dim d As String = ArrField(2).ToString()
                                        Dim dd As Double = 0.0
                                        Dim Steel = "RolledRHS"
                                        Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                        Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                        ' Unlike the other shapes, B reads field 17 into dbl and
                                        ' field 18 into db. Fields 19 and 20 fill h and b as
                                        ' usual, and the last two columns are 0.
                                        Dim dbl As Double = ArrField(17).ToString()
                                        Dim db As Double = ArrField(18).ToString()
                                        Dim b As Double = ArrField(20).ToString()
                                        Dim h As Double = ArrField(19).ToString()
                                        Dim iRot As Boolean = ArrField(24).ToString()
                                        If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                            Dim d3 As String = d
                                            Dim hw As Double = 0.0
                                            GetCorrectDimensionfromDB(d3, dbl, db, b, h, hw)
                                        End If
                                        dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, 0, 0)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' The generated layout accepts only "value" and "dbuser" lines and always uses the
                ' material with Id "1", so every section gets that material and nothing is added
                ' when no such row exists. A line with exactly 16 fields takes its name from its
                ' last field and its sizes from GetCorrectDimensionfromDB. Other lines take the
                ' name from field 2 and sizes from positions that differ by shape.
                For Each l In Data
                    Dim ArrField() As String = AllTrim(l).Split(",")
                    If ((ArrField.Count > 1)) Then
                        If ((ArrField(1).ToLower = "value") Or (ArrField(1).ToLower = "dbuser")) Then
                            Dim dtMat As DataRow() = dtMatSteel.Select("Id='1'")
                            If dtMat.Count >= 1 Then
                                If ArrField(12).ToString() = "C" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    ' IIf evaluates both candidates before choosing. Both indices
                                    ' are valid here, because any line reaching this point already
                                    ' has field 12.
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledU"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    Dim bf As Double = 0.0
                                    Dim hw As Double = 0.0
                                    ' Channels read fields 15, 14, 16, 19, 21 and 22 when the line
                                    ' does not have 16 fields. A 16-field line depends on the
                                    ' lookup alone, since all six sizes start at 0.
                                    If (ArrField.Length = 16) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    Else
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(16).ToString()
                                        h = ArrField(19).ToString()
                                        bf = ArrField(21).ToString()
                                        hw = ArrField(22).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, hw * StructureLenMultiplier)
                                ElseIf ArrField(12).ToString() = "2C" Or ArrField(12).ToString() = "2CF" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel As String = IIf((ArrField(12).ToString() = "2C"), "RolledDoubleUo", "RolledDoubleUc")
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    Dim bf As Double = 0.0
                                    Dim hw As Double = 0.0
                                    Dim iRot As Boolean = False
                                    If (ArrField.Length = 16) Then
                                        ' In the other layout 2C and 2CF read dbl, db, b, h and hw
                                        ' from fields 15, 14, 17, 16 and 18. bf is assigned in
                                        ' neither layout, so its column is 0.
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, hw)
                                    Else
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(17).ToString()
                                        h = ArrField(16).ToString()
                                        hw = ArrField(18).ToString()
                                        iRot = ArrField(19).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, hw * StructureLenMultiplier)
                                ElseIf ArrField(12).ToString() = "H" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledI"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    Dim bf As Double = 0.0
                                    Dim iRot As Boolean = False
                                    If (ArrField.Length = 16) Then
                                        ' For H the lookup's sixth argument is bf rather than hw,
                                        ' and the other layout fills bf from field 18. Field 19,
                                        ' converted to Boolean, fills the last column unscaled.
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, bf)
                                    Else
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(17).ToString()
                                        h = ArrField(16).ToString()
                                        bf = ArrField(18).ToString()
                                        iRot = ArrField(19).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, iRot)
                                ElseIf ArrField(12).ToString() = "2H" Then
                                    ' 2H makes no 16-field distinction and always reads fields 17
                                    ' to 24, so its lines need at least 25 fields. The lookup runs
                                    ' only when fields 17 to 20 are all zero, and field 24, read
                                    ' as tf and scaled, fills the last column.
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "BoxFl"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = ArrField(18).ToString()
                                    Dim db As Double = ArrField(17).ToString()
                                    Dim b As Double = ArrField(20).ToString()
                                    Dim h As Double = ArrField(19).ToString()
                                    Dim bf As Double = ArrField(23).ToString() 'B2 as Skt
                                    Dim iRot As Boolean = ArrField(24).ToString() 'Bs
                                    Dim tf As Double = ArrField(24).ToString() ' Bs
                                    If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, bf)
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, tf * StructureLenMultiplier)
                                ElseIf ArrField(12).ToString() = "L" Then
                                    ' Angles follow the H layout here: for 16-field lines the
                                    ' lookup fills bf, otherwise fields 15, 14, 17, 16 and 18 are
                                    ' read, and field 19 goes unscaled into the last column as a
                                    ' Boolean.
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledAngle"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    Dim bf As Double = 0.0
                                    Dim iRot As Boolean = False
                                    If (ArrField.Length = 16) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, bf)
                                    Else
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(17).ToString()
                                        h = ArrField(16).ToString()
                                        bf = ArrField(18).ToString()
                                        iRot = ArrField(19).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, iRot)
                                ElseIf ArrField(12).ToString() = "2L" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledDoubleLt"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    Dim bf As Double = 0.0
                                    Dim hw As Double = 0.0
                                    If (ArrField.Length = 16) Then
                                        GetCorrectDimensionfromDB(d, dbl, db, b, h, bf)
                                        ' For 16-field 2L lines, a lookup that leaves dbl, db, b
                                        ' and h all zero is retried with a shorter name: "2L"
                                        ' becomes "L" and everything from the first hyphen is
                                        ' dropped, so "2L50x5-10" is retried as "L50x5". The row
                                        ' still carries the full name.
                                        If ((dbl = 0.0) And (db = 0.0) And (b = 0.0) And (h = 0.0)) Then
                                            Dim v As String() = d.Replace("2L", "L").Split("-"c)
                                            GetCorrectDimensionfromDB(v(0), dbl, db, b, h, bf)
                                        End If
                                    Else
                                        ' Other 2L lines read h from field 17, where H and L read
                                        ' field 16. hw takes the line's last field and is written
                                        ' unscaled in the last column.
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(16).ToString()
                                        h = ArrField(17).ToString()
                                        bf = ArrField(18).ToString()
                                        hw = ArrField(ArrField.Length - 1).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, bf * StructureLenMultiplier, hw)
                                ElseIf ArrField(12).ToString() = "T" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledT"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    Dim dbl As Double = 0.0
                                    Dim db As Double = 0.0
                                    Dim b As Double = 0.0
                                    Dim h As Double = 0.0
                                    ' For a 16-field T line a copy, d4, is passed, so d keeps its
                                    ' text. Otherwise the sizes come from fields 15, 14, 17 and
                                    ' 16, and the last two columns are 0.
                                    If (ArrField.Length = 16) Then
                                        Dim d4 As String = d
                                        Dim hw As Double = 0.0
                                        GetCorrectDimensionfromDB(d4, dbl, db, b, h, hw)
                                    Else
                                        dbl = ArrField(15).ToString()
                                        db = ArrField(14).ToString()
                                        b = ArrField(17).ToString()
                                        h = ArrField(16).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, b * StructureLenMultiplier, h * StructureLenMultiplier, 0, 0)
                                ElseIf ArrField(12).ToString() = "P" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    Dim no As Integer = ArrField(0).ToString()
                                    Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                    Dim dd As Double = 0.0
                                    Dim Steel = "RolledCHS"
                                    Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                    Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                    ' Both sizes start at 0.1, so fields the lookup does not fill
                                    ' keep that value. In the other layout db comes from field 15
                                    ' and dbl from field 14.
                                    Dim dbl As Double = 0.1
                                    Dim db As Double = 0.1
                                    If (ArrField.Length = 16) Then
                                        Dim d5 As String = d
                                        Dim b As Double = 0.0
                                        Dim h As Double = 0.0
                                        Dim hw As Double = 0.0
                                        ' After the lookup, db becomes half the difference of dbl
                                        ' and db: 100 and 90 give 5, and two values left at 0.1
                                        ' give 0.
                                        GetCorrectDimensionfromDB(d5, dbl, db, b, h, hw)
                                        ''$ very dirty fix, it is fix for RSTAB
                                        db = (dbl - db) / 2
                                    Else
                                        db = ArrField(15).ToString()
                                        dbl = ArrField(14).ToString()
                                    End If
                                    dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, 0, 0, 0, 0)
                                ElseIf ArrField(12).ToString() = "B" Then
                                    Dim dtSectionsMaterial As DataRow() = dtMatSteel.Select("Id='1'")
                                    If (dtSectionsMaterial.Count <> 0) Then
                                        Dim no As Integer = ArrField(0).ToString()
                                        Dim d As String = IIf((ArrField.Length = 16), ArrField(ArrField.Length - 1).ToString(), ArrField(2).ToString())
                                        ' When the name contains the text of field 14, it is cut
                                        ' with String.Split on that field and only the first piece
                                        ' is kept.
                                        If d.Contains(ArrField(14)) Then
                                            d = d.Split(ArrField(14))(0).ToString
                                        End If
                                        Dim dd As Double = 0.0
                                        Dim Steel = "RolledRHS"
                                        Dim MatNo As String = dtSectionsMaterial(0)("Name").ToString()
                                        Dim MSI As Integer = dtSectionsMaterial(0)("Id").ToString()
                                        Dim dbl As Double = 0.1
                                        Dim db As Double = 0.1
                                        Dim h As Double = 0.1
                                        Dim b As Double = 0.1
                                        If (ArrField.Length = 16) Then
                                            Dim d6 As String = d
                                            Dim hw As Double = 0.0
                                            ' The lookup here takes h before b, the reverse of the
                                            ' other shapes, and the row writes h before b as well.
                                            ' Sizes start at 0.1, and the other layout reads db,
                                            ' dbl, h and b from fields 15, 14, 17 and 16.
                                            GetCorrectDimensionfromDB(d6, dbl, db, h, b, hw)
                                        Else
                                            db = ArrField(15).ToString()
                                            dbl = ArrField(14).ToString()
                                            h = ArrField(17).ToString()
                                            b = ArrField(16).ToString()
                                        End If
                                        dt.Rows.Add(no, d, dd, Steel, MatNo, MSI, dbl * StructureLenMultiplier, db * StructureLenMultiplier, h * StructureLenMultiplier, b * StructureLenMultiplier, 0, 0)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End If
' Endline is reached either by falling out of the If chain or by the jump from the THICKNESS
' branch; in both cases dt is returned.
Endline:
        Return dt
    End Function
End Class
