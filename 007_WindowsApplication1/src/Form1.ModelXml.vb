' Turns the form's DataTables into a structural model written in XML. Each writer receives the
' caller's XmlTextWriter and returns True. Most writers open a wrapper element and write one child
' with the same name for each table row. dtMergedLineSegment3D drives the segments, polylines,
' members, elements and beams, so their ids line up across sections. WriteLineSegment3D also sets
' connectedpoint and fills axisdir as a side effect. CentralNode, LcombList and
' dtSelectedLoadCaseIdea must be set before the connection point and second load case writers run.
Imports System.Xml

Partial Public Class Form1

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Selects the merged segment rows whose ConnectionPoint equals this value in
    ''' WriteConnectionPoint; left unset it is 0.
    ''' </summary>
    Public CentralNode As Integer
    ''' <summary>
    ''' Load case names that WriteLoadCase2 assigns by position; it must not be Nothing when that
    ''' method runs.
    ''' </summary>
    Public LcombList As List(Of String)
    ''' <summary>
    ''' Written only by WriteLineSegment3D and read there to set the axisdir signs; it keeps its
    ''' value between calls.
    ''' </summary>
    Private connectedpoint As Integer
    ''' <summary>
    ''' Source rows for WriteLoadCase2, paired in order with the names in LcombList.
    ''' </summary>
    Public dtSelectedLoadCaseIdea As DataTable
#Region "XML Output"
    ''' <summary>
    ''' Writes one OriginSettings element from the first row only, with no wrapper; Exit For stops
    ''' after that row, and an empty table writes nothing. Only the project name and country code
    ''' come from the row; the other fields are fixed text.
    ''' </summary>
    Private Function WriteOriginSettings_MJD(ByRef xmlwriter As XmlTextWriter)
        For Each drw In dtOriginSettings.Rows
            xmlwriter.WriteStartElement("OriginSettings")

            xmlwriter.WriteElementString("ProjectName", drw("ProjectName").ToString)
            xmlwriter.WriteElementString("ProjectDescription", "Project Info")
            xmlwriter.WriteElementString("DateOfCreate", "2023-01-01T00:00:00")
            xmlwriter.WriteElementString("CrossSectionConversionTable", "NoUsed")
            xmlwriter.WriteElementString("CountryCode", drw("CountryCode").ToString)
            xmlwriter.WriteElementString("ImportRecommendedWelds", "false") 'Welds are not exchanged
            xmlwriter.WriteElementString("CheckEquilibrium", "false")
            xmlwriter.WriteEndElement()
            Exit For
        Next
        Return True

    End Function
    ''' <summary>
    ''' Coordinates are written with each cell's default ToString, so the text follows the stored
    ''' type and the current culture's number format.
    ''' </summary>
    Private Function WritePoint3D(ByRef xmlwriter As XmlTextWriter)
        xmlwriter.WriteStartElement("Point3D")
        For Each drw In dtNewPoint3D.Rows
            xmlwriter.WriteStartElement("Point3D")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteElementString("Name", drw("Name").ToString)
            xmlwriter.WriteElementString("X", drw("X").ToString)
            xmlwriter.WriteElementString("Y", drw("Y").ToString)
            xmlwriter.WriteElementString("Z", drw("Z").ToString)
            xmlwriter.WriteEndElement()
        Next
        xmlwriter.WriteEndElement()
        Return True


    End Function
    ''' <summary>
    ''' Each merged segment becomes a polyline with the same Id whose Segments list references only
    ''' the LineSegment3D of that Id, keeping polylines and segments paired one to one.
    ''' </summary>
    Private Function WritePolyLine3D(ByRef xmlwriter As XmlTextWriter)

        xmlwriter.WriteStartElement("PolyLine3D")
        For Each drw In dtMergedLineSegment3D.Rows
            xmlwriter.WriteStartElement("PolyLine3D")

            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteStartElement("Segments")
            xmlwriter.WriteStartElement("ReferenceElement")
            xmlwriter.WriteElementString("TypeName", "LineSegment3D")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteEndElement()


            xmlwriter.WriteEndElement()
        Next
        xmlwriter.WriteEndElement()
        Return True
    End Function
    ''' <summary>
    ''' Row 0 of dtMergedLineSegment3D is the reference segment; reading Rows(0) needs at least one
    ''' row, and an empty table throws before anything is written.
    ''' </summary>
    Private Function WriteLineSegment3D(ByRef xmlwriter As XmlTextWriter)
        xmlwriter.WriteStartElement("LineSegment3D")
        Dim a As Integer = 1
        Dim StaPID_OriginalLeft As Integer = CInt(dtMergedLineSegment3D.Rows(0)("StartPointID"))
        Dim EndPID_OriginalLeft As Integer = CInt(dtMergedLineSegment3D.Rows(0)("EndPointID"))

        For Each drw In dtMergedLineSegment3D.Rows

            ' Rows after the first are tested for a shared endpoint with row 0, start point before
            ' end point. Each later row that matches overwrites connectedpoint, so the last match
            ' wins. If none match, the value from an earlier call, or 0, stays.
            If a > 1 Then

                If drw("StartPointID") = StaPID_OriginalLeft Or drw("StartPointID") = EndPID_OriginalLeft Then
                    connectedpoint = CInt(drw("StartPointID"))
                ElseIf drw("EndPointID") = StaPID_OriginalLeft Or drw("EndPointID") = EndPID_OriginalLeft Then
                    connectedpoint = CInt(drw("EndPointID"))
                End If
            End If
            xmlwriter.WriteStartElement("LineSegment3D")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteStartElement("StartPoint")
            xmlwriter.WriteElementString("TypeName", "Point3D")
            xmlwriter.WriteElementString("Id", drw("StartPointID").ToString)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("EndPoint")

            xmlwriter.WriteElementString("TypeName", "Point3D")
            xmlwriter.WriteElementString("Id", drw("EndPointID").ToString)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteEndElement()
            a = a + 1

        Next

        ' Example: row 0 runs 5 to 1 and row 1 runs 1 to 7, so connectedpoint is 1; row 0 gets -1
        ' because it starts at 5, and row 1 gets +1 because it starts at 1.
        For Each drw In dtMergedLineSegment3D.Rows

            ' The first row is included here, so its sign also depends on whether it starts at the
            ' shared point.
            If drw("StartPointID") = connectedpoint Then

                axisdir(CInt(drw("Id"))) = 1

            Else
                axisdir(CInt(drw("Id"))) = -1
            End If

        Next
        xmlwriter.WriteEndElement()
        Return True
    End Function
    Private Function WriteMember1D(ByRef xmlwriter As XmlTextWriter)
        xmlwriter.WriteStartElement("Member1D")
        For Each drw In dtMergedLineSegment3D.Rows
            xmlwriter.WriteStartElement("Member1D")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteElementString("Name", "Member " & drw("Id").ToString)
            xmlwriter.WriteStartElement("Elements1D")
            ' NameStr holds a comma-separated list of element ids; an empty or non-numeric entry
            ' makes the integer conversions below throw.
            Dim MembersTMP1 As String() = drw("NameStr").ToString.ToLower.Split(",")
            ' A single id is referenced directly, with no ConnectionPoint check.
            If MembersTMP1.Count = 1 Then

                xmlwriter.WriteStartElement("ReferenceElement")
                xmlwriter.WriteElementString("TypeName", "Element1D")
                xmlwriter.WriteElementString("Id", CInt(MembersTMP1(0)).ToString)
                xmlwriter.WriteEndElement()
            ElseIf MembersTMP1.Count >= 2 Then
                ' Each string converts implicitly to Integer. Its row is looked up in
                ' dtLineSegment3D, not the merged table, and only the first match is used. The
                ' element is kept only if one of its endpoints is the merged row's
                ' ConnectionPoint. Example: with "3,4" and ConnectionPoint 10, segment 3 (10 to
                ' 11) is kept and segment 4 (11 to 12) is dropped.
                For Each mmTmp As Integer In MembersTMP1
                    Dim ddrw As DataRow() = dtLineSegment3D.Select("Id='" & mmTmp & "'")
                    If CInt(drw("ConnectionPoint")) = CInt(ddrw(0)("StartPointID")) Or CInt(drw("ConnectionPoint")) = CInt(ddrw(0)("EndPointID")) Then
                        xmlwriter.WriteStartElement("ReferenceElement")
                        xmlwriter.WriteElementString("TypeName", "Element1D")
                        xmlwriter.WriteElementString("Id", mmTmp)
                        xmlwriter.WriteEndElement()
                    End If
                Next
            End If
            xmlwriter.WriteEndElement()
            xmlwriter.WriteElementString("Member1DType", "Beam")
            xmlwriter.WriteElementString("Alignment", "Center")

            ' The filter is built by concatenation, so Section must be numeric, and at least one
            ' cross-section row must match or drwcs(0) throws.
            Dim drwcs As DataRow() = dtCrossSection.Select("Id = " & drw("Section"))
            ' MirrorY follows MirrorYCrossSection for the section's type; MirrorZ is always false.
            If MirrorYCrossSection(drwcs(0)("CrossSectionType").ToString) Then
                xmlwriter.WriteElementString("MirrorY", "true")
            Else
                xmlwriter.WriteElementString("MirrorY", "false")
            End If
            xmlwriter.WriteElementString("MirrorZ", "false")

            xmlwriter.WriteEndElement()
        Next
        xmlwriter.WriteEndElement()
        Return True
    End Function
    ''' <summary>
    ''' Writes one Element1D for every id in each merged row's NameStr. Each element uses the row's
    ''' Section at both ends and points to the merged segment's Id.
    ''' </summary>
    Private Function WriteElement1D(ByRef xmlwriter As XmlTextWriter)
        xmlwriter.WriteStartElement("Element1D")
        For Each drw In dtMergedLineSegment3D.Rows
            Dim MembersTMP As String() = drw("NameStr").ToString.ToLower.Split(",")
            ' Single-id branch; it writes the same fields as the multi-id loop below, but converts
            ' the id with CInt.
            If MembersTMP.Count = 1 Then

                xmlwriter.WriteStartElement("Element1D")
                xmlwriter.WriteElementString("Id", CInt(MembersTMP(0)))
                xmlwriter.WriteElementString("Name", "EB" & MembersTMP(0).ToString)
                xmlwriter.WriteStartElement("CrossSectionBegin")
                xmlwriter.WriteElementString("TypeName", "CrossSection")
                xmlwriter.WriteElementString("Id", CInt(drw("Section").ToString))
                xmlwriter.WriteEndElement()
                xmlwriter.WriteStartElement("CrossSectionEnd")
                xmlwriter.WriteElementString("TypeName", "CrossSection")
                xmlwriter.WriteElementString("Id", CInt(drw("Section").ToString))
                xmlwriter.WriteEndElement()
                xmlwriter.WriteStartElement("Segment")
                xmlwriter.WriteElementString("TypeName", "LineSegment3D")
                xmlwriter.WriteElementString("Id", drw("Id").ToString)
                xmlwriter.WriteEndElement()

                ' The integer zeros are written as the text "0" through implicit conversion;
                ' rotation and all six eccentricities are always zero.
                xmlwriter.WriteElementString("RotationRx", 0)
                xmlwriter.WriteElementString("EccentricityBeginX", 0)
                xmlwriter.WriteElementString("EccentricityBeginY", 0)
                xmlwriter.WriteElementString("EccentricityBeginZ", 0)
                xmlwriter.WriteElementString("EccentricityEndX", 0)
                xmlwriter.WriteElementString("EccentricityEndY", 0)
                xmlwriter.WriteElementString("EccentricityEndZ", 0)
                xmlwriter.WriteEndElement()
            ElseIf MembersTMP.Count >= 2 Then
                ' Unlike WriteMember1D, this writes every listed id with no ConnectionPoint
                ' filter, so elements not at the connection point still get definitions.
                For Each mmTmp As Integer In MembersTMP
                    xmlwriter.WriteStartElement("Element1D")
                    xmlwriter.WriteElementString("Id", mmTmp)
                    xmlwriter.WriteElementString("Name", "EB" & mmTmp)
                    xmlwriter.WriteStartElement("CrossSectionBegin")
                    xmlwriter.WriteElementString("TypeName", "CrossSection")
                    xmlwriter.WriteElementString("Id", CInt(drw("Section").ToString))
                    xmlwriter.WriteEndElement()
                    xmlwriter.WriteStartElement("CrossSectionEnd")
                    xmlwriter.WriteElementString("TypeName", "CrossSection")
                    xmlwriter.WriteElementString("Id", CInt(drw("Section").ToString))
                    xmlwriter.WriteEndElement()
                    xmlwriter.WriteStartElement("Segment")
                    xmlwriter.WriteElementString("TypeName", "LineSegment3D")
                    xmlwriter.WriteElementString("Id", drw("Id").ToString)
                    xmlwriter.WriteEndElement()

                    xmlwriter.WriteElementString("RotationRx", 0)
                    xmlwriter.WriteElementString("EccentricityBeginX", 0)
                    xmlwriter.WriteElementString("EccentricityBeginY", 0)
                    xmlwriter.WriteElementString("EccentricityBeginZ", 0)
                    xmlwriter.WriteElementString("EccentricityEndX", 0)
                    xmlwriter.WriteElementString("EccentricityEndY", 0)
                    xmlwriter.WriteElementString("EccentricityEndZ", 0)
                    xmlwriter.WriteEndElement()
                Next
            End If
        Next
        xmlwriter.WriteEndElement()

        Return True
    End Function

    Private Function WriteConnectionData(ByRef xmlwriter As XmlTextWriter)


        xmlwriter.WriteStartElement("Connections")

        xmlwriter.WriteStartElement("ConnectionData")
        ' The element name is kept as spelled. The fixed 1 matches the single ConnectionPoint Id
        ' written by WriteConnectionPoint.
        xmlwriter.WriteElementString("ConenctionPointId", 1)
        xmlwriter.WriteStartElement("Beams")
        Dim a As Integer = 0

        For Each drw In dtMergedLineSegment3D.Rows

            xmlwriter.WriteStartElement("BeamData")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteElementString("Name", "Member " & drw("Id").ToString)
            xmlwriter.WriteElementString("OriginalModelId", drw("Id").ToString)
            xmlwriter.WriteElementString("IsAdded", "false")
            xmlwriter.WriteElementString("AddedMemberLength", 0)
            xmlwriter.WriteElementString("IsNegativeObject", "false")
            ' Same cross-section lookup and MirrorY rule as in WriteMember1D, so a beam and its
            ' member agree.
            Dim drwcs As DataRow() = dtCrossSection.Select("Id = " & drw("Section"))
            If MirrorYCrossSection(drwcs(0)("CrossSectionType").ToString) Then
                xmlwriter.WriteElementString("MirrorY", "true")
            Else
                xmlwriter.WriteElementString("MirrorY", "false")
            End If
            xmlwriter.WriteElementString("RefLineInCenterOfGravity", "false")
            ' Only the exact lowercase text true marks a bearing member; any other value,
            ' including "True", gives false.
            If drw("IsBearing").ToString = "true" Then
                xmlwriter.WriteElementString("IsBearingMember", "true")
            Else
                xmlwriter.WriteElementString("IsBearingMember", "false")
            End If
            xmlwriter.WriteElementString("AutoAddCutByWorkplane", "false")
            xmlwriter.WriteEndElement()
            a = a + 1
        Next
        ' These two calls close Beams and ConnectionData only; the outer Connections element stays
        ' open, so anything written next nests inside it until the caller closes it.
        xmlwriter.WriteEndElement()

        xmlwriter.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Writes one fixed connection point, Id 1 at Point3D 1, and lists as its members the merged
    ''' segments that meet CentralNode.
    ''' </summary>
    Private Function WriteConnectionPoint(ByRef xmlwriter As XmlTextWriter)


        xmlwriter.WriteStartElement("ConnectionPoint")

        xmlwriter.WriteStartElement("ConnectionPoint")
        xmlwriter.WriteElementString("Id", 1)
        xmlwriter.WriteElementString("Name", "CON 1")
        xmlwriter.WriteStartElement("Node")
        xmlwriter.WriteElementString("TypeName", "Point3D")
        xmlwriter.WriteElementString("Id", 1)
        xmlwriter.WriteEndElement()
        xmlwriter.WriteStartElement("ConnectedMembers")
        ' Example: with CentralNode 10, only merged rows whose ConnectionPoint is 10 appear. Each
        ' ConnectedMember reuses the row Id for both its own Id and its Member1D reference.
        Dim adrows As DataRow() = dtMergedLineSegment3D.Select("ConnectionPoint =" & CentralNode)

        For Each drw In adrows
            xmlwriter.WriteStartElement("ConnectedMember")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteStartElement("MemberId")
            xmlwriter.WriteElementString("TypeName", "Member1D")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteElementString("IsContinuous", "false")
            xmlwriter.WriteElementString("Length", 0)
            xmlwriter.WriteEndElement()

        Next
        xmlwriter.WriteEndElement()
        ' Every element opened in this method is closed by the end-element calls below, so nothing
        ' stays open.
        xmlwriter.WriteElementString("NodeId", 0)

        xmlwriter.WriteEndElement()
        xmlwriter.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Writes only the first row of dtLoadCaseIdea, because the counter stops the loop after one
    ''' row. The name is "LC" followed by the row Id.
    ''' </summary>
    Private Function WriteLoadCase(ByRef xmlwriter As XmlTextWriter)

        Dim a As Integer
        xmlwriter.WriteStartElement("LoadCase")
        a = 0
        For Each drw In dtLoadCaseIdea.Rows
            xmlwriter.WriteStartElement("LoadCase")
            xmlwriter.WriteElementString("Id", drw("Id").ToString)
            Dim NewName As String = "LC" + drw("Id").ToString
            xmlwriter.WriteElementString("Name", NewName)
            ' Count here is the character count of the text, so an empty or null cell falls back
            ' to Variable; Type below falls back to VariableStatic the same way.
            If drw("LoadType").ToString.Count > 0 Then
                xmlwriter.WriteElementString("LoadType", drw("LoadType").ToString)
            Else
                xmlwriter.WriteElementString("LoadType", "Variable")

            End If


            If drw("Type").ToString.Count > 0 Then
                xmlwriter.WriteElementString("Type", drw("Type").ToString)
            Else
                xmlwriter.WriteElementString("Type", "VariableStatic")

            End If
            xmlwriter.WriteElementString("Variable", drw("Variable").ToString)
            ' The LoadGroup reference is written only when bIsGenFile is set, and then the row
            ' must have a LoadGroupID column.
            If bIsGenFile Then
                xmlwriter.WriteStartElement("LoadGroup")
                xmlwriter.WriteElementString("TypeName", "LoadGroup")
                xmlwriter.WriteElementString("Id", drw("LoadGroupID").ToString)
                xmlwriter.WriteEndElement()
            End If
            xmlwriter.WriteEndElement()
            a += 1
            If a = 1 Then
                Exit For
            End If
        Next
        xmlwriter.WriteEndElement()
        Return True
    End Function
    ''' <summary>
    ''' Writes load cases from dtSelectedLoadCaseIdea and names them from LcombList by position
    ''' instead of using the LC prefix.
    ''' </summary>
    Private Function WriteLoadCase2(ByRef xmlwriter As XmlTextWriter)


        xmlwriter.WriteStartElement("LoadCase")
        Dim a As Integer = 0
        For Each drw In dtSelectedLoadCaseIdea.Rows
            ' Rows past the end of LcombList are skipped but the loop keeps going. Example: with
            ' three rows and two names, rows 0 and 1 are written as LcombList(0) and LcombList(1),
            ' and row 2 writes nothing.
            If a < LcombList.Count Then


                xmlwriter.WriteStartElement("LoadCase")
                xmlwriter.WriteElementString("Id", drw("Id").ToString)
                Dim NewName As String = LcombList(a)
                xmlwriter.WriteElementString("Name", NewName)
                If drw("LoadType").ToString.Count > 0 Then
                    xmlwriter.WriteElementString("LoadType", drw("LoadType").ToString)
                Else
                    xmlwriter.WriteElementString("LoadType", "Variable")

                End If

                If drw("Type").ToString.Count > 0 Then
                    xmlwriter.WriteElementString("Type", drw("Type").ToString)
                Else
                    xmlwriter.WriteElementString("Type", "VariableStatic")

                End If
                xmlwriter.WriteElementString("Variable", drw("Variable").ToString)
                If Me.bIsGenFile Then
                    xmlwriter.WriteStartElement("LoadGroup")
                    xmlwriter.WriteElementString("TypeName", "LoadGroup")
                    xmlwriter.WriteElementString("Id", drw("LoadGroupID").ToString)
                    xmlwriter.WriteEndElement()
                End If
                xmlwriter.WriteEndElement()
                ' The counter advances only when a row is written, so it always points at the next
                ' unused name.
                a += 1
            End If
        Next
        xmlwriter.WriteEndElement()
        Return True
    End Function


#End Region

End Class
