' Serializes a structural model and its member internal-force results as OpenModel-style XML
' through an XmlTextWriter supplied by the caller, reading the form's shared DataTables. The model
' writers start the document, open OpenModelContainer and OpenModel, emit each section through
' other Write helpers in a fixed order, and close those two elements without ending the document.
' The result writers emit an OpenModelResult tree and then end, flush and close the writer, so
' they must be the last use of it. Result output nests member entries, ResultBase sections and
' SectionResultBase load-case entries. The member writers rebuild the sorted shared table newtbl
' before the section writers query it, and the shared fields axis, ConsiderWorstCase and
' iUseVersion choose which branch and which values each section gets.
Imports System.Xml

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' File name recorded by the model writers as CurrentDir plus "\product1.xml". The XML itself
    ''' goes wherever the passed writer was opened.
    ''' </summary>
    Public FinalXmlFIle As String
    Public FinalXmlRFIle As String
    ''' <summary>
    ''' When False, the result writers emit only the outer OpenModelResult and ResultOnMembers
    ''' elements and write no member rows.
    ''' </summary>
    Public ImportLoads As Boolean
    ''' <summary>
    ''' Chooses between WriteLoadCase and WriteLoadCase2 in the model writers. In WriteResultBasev2
    ''' it chooses between per-combination forces and a single row's raw forces.
    ''' </summary>
    Public ConsiderWorstCase As Boolean
    ''' <summary>
    ''' Sign multiplier for the current element. WriteResultBasev2 sets it from axisdir just before
    ''' calling WriteLoadCaseResultsForces, which reads it, so that order of calls must hold.
    ''' </summary>
    Dim axis As Integer

    ''' <summary>
    ''' Maps an element id to its axis multiplier. A missing id makes the lookup in
    ''' WriteResultBasev2 throw KeyNotFoundException.
    ''' </summary>
    Public axisdir As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Copy of dtELEMANALRES1 sorted by ElemId, LcomID and ResultPos. Each member-level result
    ''' writer rebuilds it, and the section writers filter it by ElemId and ResultPos.
    ''' </summary>
    Public newtbl As DataTable
    ''' <summary>
    ''' Rows filtered by the string columns ElemNo and EndPos. EndPos '0' feeds the section at
    ''' position 0, and EndPos '4' feeds every other position.
    ''' </summary>
    Public dtSelectedLoadCombination As DataTable
    ''' <summary>
    ''' A value of 2 switches member results to the WriteResultBasev2 path. Any other value uses the
    ''' Start/End pair.
    ''' </summary>
    Public iUseVersion As Integer
    ''' <summary>
    ''' Writes the model part: the XML declaration, OpenModelContainer with xsi and xsd namespace
    ''' declarations, OpenModel and Version 2, then each section in order. The Path argument is not
    ''' read. The writer is left open with the document not ended, so the caller must finish and
    ''' close it.
    ''' </summary>
    Private Function WriteFinalXML(ByRef xmlwriter As XmlTextWriter, ByVal Path As String)
        FinalXmlFIle = CurrentDir & "\product1.xml"
        With xmlwriter
            .Formatting = Formatting.Indented
            .WriteStartDocument()
            .WriteStartElement("OpenModelContainer")
            .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2001/XMLSchema")
            .WriteStartElement("OpenModel")
            .WriteElementString("Version", "2")
            WriteOriginSettings_MJD(xmlwriter)
            WritePoint3D(xmlwriter)
            WriteLineSegment3D(xmlwriter)
            WritePolyLine3D(xmlwriter)
            WriteMatSteel(xmlwriter)
            WriteCrossSection(xmlwriter)
            WriteElement1D(xmlwriter)

            WriteMember1D(xmlwriter)
            WriteLoadGroup(xmlwriter)

            ' Only the load-case writer is switched here. Every other section is written the same
            ' way in both modes.
            If ConsiderWorstCase = True Then
                WriteLoadCase(xmlwriter)
            Else
                WriteLoadCase2(xmlwriter)
            End If
            WriteConnectionPoint(xmlwriter)
            WriteConnectionData(xmlwriter)
            ' These two calls close OpenModel and then OpenModelContainer. No WriteEndDocument or
            ' Flush follows.
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the same model sections in the same order as WriteFinalXML, with the same
    ''' ConsiderWorstCase switch and the same open writer left for the caller.
    ''' </summary>
    Private Function WriteFinalXML_MJD(ByRef xmlwriter As XmlTextWriter, ByVal Path As String)
        FinalXmlFIle = CurrentDir & "\product1.xml"
        With xmlwriter
            .Formatting = Formatting.Indented
            .WriteStartDocument()
            .WriteStartElement("OpenModelContainer")
            .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2001/XMLSchema")
            .WriteStartElement("OpenModel")
            .WriteElementString("Version", "2")
            WriteOriginSettings_MJD(xmlwriter)
            WritePoint3D(xmlwriter)
            WriteLineSegment3D(xmlwriter)
            WritePolyLine3D(xmlwriter)
            WriteMatSteel(xmlwriter)
            WriteCrossSection(xmlwriter)
            WriteElement1D(xmlwriter)

            WriteMember1D(xmlwriter)
            WriteLoadGroup(xmlwriter)

            If (ConsiderWorstCase = True) Then
                WriteLoadCase(xmlwriter)
            Else
                WriteLoadCase2(xmlwriter)
            End If
            WriteConnectionPoint(xmlwriter)
            WriteConnectionData(xmlwriter)
            .WriteEndElement()
            .WriteEndElement()

        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the results document and then ends, flushes and closes the writer, which cannot be
    ''' used afterwards. It calls no WriteStartDocument, so OpenModelResult is the first thing this
    ''' method writes.
    ''' </summary>
    Private Function WriteFinalXMLR(ByRef xmlwriter As XmlTextWriter, ByVal Path As String)
        FinalXmlRFIle = CurrentDir & "\product1.xml"
        With xmlwriter
            .Formatting = Formatting.Indented
            ' OpenModelResult contains an outer ResultOnMembers. When ImportLoads is set, a second
            ' ResultOnMembers holding Members is nested inside it. The four WriteEndElement calls
            ' pair up with these starts.
            .WriteStartElement("OpenModelResult")
            .WriteStartElement("ResultOnMembers")
            If ImportLoads Then
                .WriteStartElement("ResultOnMembers")
                .WriteStartElement("Members")
                ' Writes one ResultOnMember per row of dtELEMANALRES. If several rows share an
                ' ElemId, each of those ResultOnMember elements repeats every matching Member
                ' block, because the helper scans the whole table again.
                For Each row_Mat In dtELEMANALRES.Rows
                    .WriteStartElement("ResultOnMember")
                    WriteResultOnMembers_PRISAVIO(xmlwriter, row_Mat)
                    .WriteEndElement()
                Next
                .WriteEndElement()
                .WriteEndElement()
            End If

            ' Closes the outer ResultOnMembers whether or not the ImportLoads block ran.
            .WriteEndElement()

            .WriteEndElement()

            ' WriteEndDocument closes any elements still open before Flush and Close release the
            ' output.
            .WriteEndDocument()
            .Flush()
            .Close()

        End With
        Return True
    End Function
    ''' <summary>
    ''' Produces the same output as WriteFinalXMLR, including closing the writer, and records the
    ''' same file name in FinalXmlRFIle.
    ''' </summary>
    Private Function WriteFinalXMLR_MJD(ByRef xmlwriter As XmlTextWriter, ByVal Path As String)
        FinalXmlRFIle = CurrentDir & "\product1.xml"
        With xmlwriter
            .Formatting = Formatting.Indented
            .WriteStartElement("OpenModelResult")
            .WriteStartElement("ResultOnMembers")
            If ImportLoads Then
                .WriteStartElement("ResultOnMembers")
                .WriteStartElement("Members")
                For Each row_Mat In dtELEMANALRES.Rows
                    .WriteStartElement("ResultOnMember")
                    WriteResultOnMembers_PRISAVIO(xmlwriter, row_Mat)
                    .WriteEndElement()
                Next
                .WriteEndElement()
                .WriteEndElement()
            End If

            .WriteEndElement()

            .WriteEndElement()

            .WriteEndDocument()
            .Flush()
            .Close()

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one SectionResultBase for load case row("LcomID") with coefficient 1. The row's Fx,
    ''' Fy, Fz, Mx, My and Mz values are copied as N, Qy, Qz, Mx, My and Mz without any sign change.
    ''' Both position branches emit the same values.
    ''' </summary>
    Private Function WriteLoadCaseResultsV2(ByRef xmlwriter As XmlTextWriter, ByVal position As Integer, ByRef row As DataRow)
        With xmlwriter
            .WriteStartElement("SectionResultBase")
            .WriteAttributeString("xsi:type", "ResultOfInternalForces")
            .WriteStartElement("Loading")
            .WriteElementString("LoadingType", "LoadCase")
            ' CType to String throws if the column holds DBNull, so every row passed in needs
            ' these columns filled.
            .WriteElementString("Id", CType(row("LcomID"), String))
            .WriteStartElement("Items")
            .WriteStartElement("ResultOfLoadingItem")
            .WriteElementString("Coefficient", 1)
            .WriteEndElement()
            .WriteEndElement()
            .WriteEndElement()

            ' The position argument only picks a branch here and is never written to the output.
            If position = 0 Then
                .WriteElementString("N", CType(row("Fx"), String))
                .WriteElementString("Qy", CType(row("Fy"), String))
                .WriteElementString("Qz", CType(row("Fz"), String))
                .WriteElementString("Mx", CType(row("Mx"), String))
                .WriteElementString("My", CType(row("My"), String))
                .WriteElementString("Mz", CType(row("Mz"), String))
            Else
                .WriteElementString("N", CType(row("Fx"), String))
                .WriteElementString("Qy", CType(row("Fy"), String))
                .WriteElementString("Qz", CType(row("Fz"), String))
                .WriteElementString("Mx", CType(row("Mx"), String))
                .WriteElementString("My", CType(row("My"), String))
                .WriteElementString("Mz", CType(row("Mz"), String))
            End If
            .WriteEndElement()
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes one SectionResultBase for a load combination row. The force and moment columns are
    ''' scaled by the shared axis field, and the shear columns are also negated. The id argument is
    ''' not written to the output.
    ''' </summary>
    Private Function WriteLoadCaseResultsForces(ByRef xmlwriter As XmlTextWriter, ByVal id As Integer, ByRef row As DataRow)
        With xmlwriter
            .WriteStartElement("SectionResultBase")
            .WriteAttributeString("xsi:type", "ResultOfInternalForces")
            .WriteStartElement("Loading")
            .WriteElementString("LoadingType", "LoadCase")
            .WriteElementString("Id", CType(row("LComID"), String))
            .WriteStartElement("Items")
            .WriteStartElement("ResultOfLoadingItem")
            .WriteElementString("Coefficient", 1)
            .WriteEndElement()
            .WriteEndElement()
            .WriteEndElement()
            ' Late-bound multiplication of Integer by the column value. For example, axis -1 and
            ' Fxx 10 give N = -10.
            .WriteElementString("N", CType(axis * row("Fxx"), String))
            ' Shears get an extra factor of -1. For example, axis -1 and Fyy 5 give Qy = 5, while
            ' axis 1 gives Qy = -5.
            .WriteElementString("Qy", CType(axis * -1 * row("Fyy"), String))
            .WriteElementString("Qz", CType(axis * -1 * row("Fzz"), String))

            .WriteElementString("Mx", CType(axis * row("Mux"), String))
            .WriteElementString("My", CType(axis * row("Muy"), String))
            .WriteElementString("Mz", CType(axis * row("Muz"), String))

            .WriteEndElement()
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes one SectionResultBase for load case row("LcomID"). At position 0 it writes zero for
    ''' all six components. At any other position it copies the row's Fx to Mz values unchanged.
    ''' </summary>
    Private Function WriteLoadCaseResults(ByRef xmlwriter As XmlTextWriter, ByVal position As Integer, ByRef row As DataRow)
        With xmlwriter
            .WriteStartElement("SectionResultBase")
            .WriteAttributeString("xsi:type", "ResultOfInternalForces")
            .WriteStartElement("Loading")
            .WriteElementString("LoadingType", "LoadCase")
            .WriteElementString("Id", CType(row("LcomID"), String))
            .WriteStartElement("Items")
            .WriteStartElement("ResultOfLoadingItem")
            .WriteElementString("Coefficient", 1)
            .WriteEndElement()
            .WriteEndElement()
            .WriteEndElement()

            ' The start section therefore always reports zero forces, whichever row is passed in.
            If position = 0 Then
                .WriteElementString("N", "0")
                .WriteElementString("Qy", "0")
                .WriteElementString("Qz", "0")
                .WriteElementString("Mx", "0")
                .WriteElementString("My", "0")
                .WriteElementString("Mz", "0")
            Else
                .WriteElementString("N", CType(row("Fx"), String))
                .WriteElementString("Qy", CType(row("Fy"), String))
                .WriteElementString("Qz", CType(row("Fz"), String))

                .WriteElementString("Mx", CType(row("Mx"), String))
                .WriteElementString("My", CType(row("My"), String))
                .WriteElementString("Mz", CType(row("Mz"), String))

            End If
            .WriteEndElement()
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes one ResultOnSection at relative position iPosition. Its entries come either from the
    ''' matching load-combination rows, each signed by axisdir, or from the given row alone when
    ''' ConsiderWorstCase is set.
    ''' </summary>
    Private Function WriteResultBasev2(ByRef xmlwriter As XmlTextWriter, ByRef row As DataRow, ByVal iPosition As Integer)
        With xmlwriter
            .WriteStartElement("ResultBase")
            .WriteAttributeString("xsi:type", "ResultOnSection")
            .WriteElementString("AbsoluteRelative", "Relative")
            ' The integer is converted to text, so the section position appears as 0 or 1.
            .WriteElementString("Position", iPosition)


            .WriteStartElement("Results")
            newtbl.Select("ElemId =" & row("ElemId"))
            ' The result of the newtbl.Select call above is discarded, so it has no effect on what
            ' follows.
            If ConsiderWorstCase = False Then


                If iPosition = 0 Then
                    Dim posCount As Integer = 1

                    ' Builds a filter such as ElemNo = '12'And EndPos='0'. Both values are
                    ' compared as strings, and every matching combination becomes one
                    ' SectionResultBase.
                    Dim rowselect() As DataRow = dtSelectedLoadCombination.Select("ElemNo = '" & row("ElemId").ToString() & "'And EndPos='" & 0 & "'")
                    ' Must run before the loop, because WriteLoadCaseResultsForces reads axis.
                    axis = axisdir(row("ElemId"))
                    For Each subrow As DataRow In rowselect
                        WriteLoadCaseResultsForces(xmlwriter, posCount, subrow)
                        posCount = posCount + 1
                    Next
                Else
                    Dim posCount As Integer = 1

                    ' Any position other than 0 reads the rows with EndPos '4'.
                    Dim rowselect() As DataRow = dtSelectedLoadCombination.Select("ElemNo = '" & row("ElemId").ToString() & "'And EndPos='" & 4 & "'")
                    axis = axisdir(row("ElemId"))
                    For Each subrow As DataRow In rowselect
                        WriteLoadCaseResultsForces(xmlwriter, posCount, subrow)
                        posCount = posCount + 1
                    Next
                End If
            Else
                ' Worst-case mode writes a single entry from the member row itself, and its forces
                ' are not signed by axis.
                WriteLoadCaseResultsV2(xmlwriter, iPosition, row)
            End If
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Overload that writes only the section at position 0, with one unsigned entry taken from the
    ''' row's own forces.
    ''' </summary>
    Private Function WriteResultBasev2(ByRef xmlwriter As XmlTextWriter, ByRef row As DataRow)
        With xmlwriter
            .WriteStartElement("ResultBase")
            .WriteAttributeString("xsi:type", "ResultOnSection")
            .WriteElementString("AbsoluteRelative", "Relative")
            .WriteElementString("Position", 0)


            .WriteStartElement("Results")
            newtbl.Select("ElemId =" & row("ElemId"))
            WriteLoadCaseResultsV2(xmlwriter, 0, row)
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the start section at relative position 0. The row's IsBeamCol and IsPosNearCen
    ''' columns choose which ResultPos row of newtbl to use, but WriteLoadCaseResults at position 0
    ''' writes zeros, so only that row's LcomID reaches the output. An empty selection throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Function WriteResultBaseStart(ByRef xmlwriter As XmlTextWriter, ByRef row As DataRow, ByRef position As Integer)
        With xmlwriter
            .WriteStartElement("ResultBase")
            .WriteAttributeString("xsi:type", "ResultOnSection")
            .WriteElementString("AbsoluteRelative", "Relative")
            .WriteElementString("Position", 0)


            .WriteStartElement("Results")
            Dim rowselect() As DataRow
            ' Any IsBeamCol value other than the exact text "BEAM" is treated as a column.
            If row("IsBeamCol").ToString() = "BEAM" Then
                ' The string is converted to Boolean, so it must read "True" or "False". Any other
                ' text throws InvalidCastException.
                If row("IsPosNearCen").ToString() Then
                    rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 0)
                Else
                    'if beam and not near the center then position 1 is the starting position for the beam results as data appears to be ordered from ents across beam to start
                    rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 1)
                End If
            Else
                'if col then it is always node i to node j from start to end so load position should be 1 for first element
                rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 1)
            End If

            ' Passing position 0 makes the forces all zero. The selected row supplies only the
            ' load case id.
            WriteLoadCaseResults(xmlwriter, 0, rowselect(0))
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the end section at relative position 1. It takes the first newtbl row for the element
    ''' whose ResultPos matches the choice below and writes that row's forces unchanged.
    ''' </summary>
    Private Function WriteResultBaseEnd(ByRef xmlwriter As XmlTextWriter, ByRef row As DataRow)
        With xmlwriter
            .WriteStartElement("ResultBase")
            .WriteAttributeString("xsi:type", "ResultOnSection")
            .WriteElementString("AbsoluteRelative", "Relative")
            .WriteElementString("Position", 1)


            .WriteStartElement("Results")
            Dim rowselect() As DataRow
            ' Beam rows near the centre read ResultPos 1, and other beam rows read ResultPos 0.
            ' This is the mirror of the choice made in WriteResultBaseStart.
            If row("IsBeamCol").ToString() = "BEAM" Then
                If row("IsPosNearCen").ToString() Then
                    'Gets Pos=1 if last element of a col segment  ie ends up near the center
                    rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 1)
                Else
                    'should be first element of a beam segment and also ends up near the center
                    rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 0)
                End If
            Else
                rowselect = newtbl.Select("ElemId =" & row("ElemId") & " AND ResultPos=" & 1)
            End If


            ' Because newtbl is sorted by LcomID, rowselect(0) belongs to the lowest load
            ' combination for the element.
            WriteLoadCaseResults(xmlwriter, 1, rowselect(0))
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the content of one ResultOnMember for the member whose ElemId matches MembelemOrg. It
    ''' rebuilds newtbl from dtELEMANALRES1 first, then writes Member, ResultType, LocalSystemType
    ''' and a Results element holding the two section results.
    ''' </summary>
    Private Function WriteResultOnMembers_PRISAVIO(ByRef xmlwriter As XmlTextWriter, ByRef MembelemOrg As DataRow)


        Dim table As DataTable = dtELEMANALRES1
        Dim dv As New DataView(table)

        ' For example, the rows (5,2,0), (5,1,1) and (5,1,0) sort to (5,1,0), (5,1,1) and (5,2,0),
        ' so index 0 and index 1 are the two positions of the lowest combination.
        dv.Sort = "ElemId ASC,LcomID ASC,ResultPos ASC"
        newtbl = dv.ToTable()
        For Each row In dtELEMANALRES.Rows
            ' The comparison is done as text, so ids are matched by their string form.
            If row("ElemId").ToString() = MembelemOrg("ElemId").ToString() Then

                With xmlwriter
                    .WriteStartElement("Member")
                    .WriteElementString("MemberType", "Member1D")
                    .WriteElementString("Id", CType(row("ElemId"), String))
                    .WriteEndElement()
                    .WriteElementString("ResultType", "InternalForces")
                    .WriteElementString("LocalSystemType", "Principle")
                    .WriteStartElement("Results")
                    ' The filter has no quotes, so ElemId is compared as a number. The Start/End
                    ' path needs at least two rows here, and the v2 path needs at least one.
                    Dim rowselect() As DataRow = newtbl.Select("ElemId =" & row("ElemId"))

                    Dim position As Integer = 0
                    ' The v2 path writes positions 0 and 1 from the same first row. The other path
                    ' passes the first row to Start and the second to End.
                    If iUseVersion = 2 Then
                        WriteResultBasev2(xmlwriter, rowselect(0), 0)
                        WriteResultBasev2(xmlwriter, rowselect(0), 1)
                    Else
                        WriteResultBaseStart(xmlwriter, rowselect(0), position)
                        ' Index 1 throws IndexOutOfRangeException when the element has only one
                        ' result row.
                        WriteResultBaseEnd(xmlwriter, rowselect(1))
                    End If

                    .WriteEndElement()
                End With
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes a complete ResultOnMembers/Members block with one ResultOnMember for each row of
    ''' dtELEMANALRES, rebuilding newtbl before the loop.
    ''' </summary>
    Private Function WriteResultOnMembers(ByRef xmlwriter As XmlTextWriter)


        Dim table As DataTable = dtELEMANALRES1
        Dim dv As New DataView(table)

        dv.Sort = "ElemId ASC,LcomID ASC,ResultPos ASC"
        newtbl = dv.ToTable()
        With xmlwriter
            .WriteStartElement("ResultOnMembers")
            .WriteStartElement("Members")
            ' Rows with a repeated ElemId produce repeated ResultOnMember entries.
            For Each row In dtELEMANALRES.Rows
                .WriteStartElement("ResultOnMember")
                .WriteStartElement("Member")
                .WriteElementString("MemberType", "Member1D")
                .WriteElementString("Id", CType(row("ElemId"), String))
                .WriteEndElement()
                .WriteElementString("ResultType", "InternalForces")
                .WriteElementString("LocalSystemType", "Principle")
                .WriteStartElement("Results")
                Dim rowselect() As DataRow = newtbl.Select("ElemId =" & row("ElemId"))

                Dim position As Integer = 0
                ' This calls the one-section overload of WriteResultBasev2, so in this method
                ' version 2 writes only position 0.
                If iUseVersion = 2 Then
                    WriteResultBasev2(xmlwriter, rowselect(0))
                Else
                    WriteResultBaseStart(xmlwriter, rowselect(0), position)
                    WriteResultBaseEnd(xmlwriter, rowselect(1))
                End If

                .WriteEndElement()
                .WriteEndElement()
            Next
            .WriteEndElement()
            .WriteEndElement()
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes a ResultOnMembers element for each distinct ElemId. A member's results are written
    ''' only if exactly one merged line segment has that Id. For each load group, every newtbl row
    ''' of that member and combination gets a start and an end section.
    ''' </summary>
    Private Function WriteResultOnMembers1(ByRef xmlwriter As XmlTextWriter)

        With xmlwriter
            .WriteStartElement("ResultOnMembers")
            Dim table As DataTable = dtELEMANALRES1
            Dim dv As New DataView(table)
            dv.Sort = "ElemId ASC,LcomID ASC,ResultPos ASC"
            newtbl = dv.ToTable()

            ' Passing True to ToTable keeps only distinct ElemId values, so each element is
            ' visited once.
            Dim dtMem As DataTable = dv.ToTable(True, "ElemId")
            Dim dtLCOM As DataTable = dv.ToTable(True, "LcomID")
            For Each row In dtMem.Rows
                .WriteStartElement("ResultOnMembers")
                Dim filter As String
                filter = "Id=" & row("ElemId")

                ' When the count is zero or more than one, an empty ResultOnMembers is written for
                ' that element.
                If dtMergedLineSegment3D.Select(filter).Count() = 1 Then
                    .WriteStartElement("ResultOnMember")
                    .WriteStartElement("Member")
                    .WriteElementString("MemberType", "Member1D")
                    .WriteElementString("Id", CType(row("ElemId"), String))
                    .WriteEndElement()
                    .WriteElementString("ResultType", "InternalForces")
                    .WriteElementString("LocalSystemType", "Principle")
                    .WriteStartElement("Results")

                    ' The output follows the row order of dtLoadGroup, and groups with no matching
                    ' rows add nothing.
                    For Each rowSub As DataRow In dtLoadGroup.Rows
                        Dim rowselect() As DataRow = newtbl.Select("ElemId =" & row("ElemId") & " AND LcomID=" & rowSub("Id"))

                        For Each rowSub1 As DataRow In rowselect
                            Dim position As Integer = 0
                            ' Runs twice per row: the first pass writes the start section, the
                            ' second the end section.
                            Do
                                If position = 0 Then
                                    WriteResultBaseStart(xmlwriter, rowSub1, position)
                                Else
                                    WriteResultBaseEnd(xmlwriter, rowSub1)
                                End If
                                position = position + 1
                            Loop While (position <= 1)
                        Next
                    Next
                    .WriteEndElement()
                    .WriteEndElement()
                End If
                .WriteEndElement()

            Next

            .WriteEndElement()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one OriginSettings element. For each row of dtOriginSettings it adds fixed values
    ''' plus that row's CountryCode, so zero rows give an empty element and several rows repeat the
    ''' children.
    ''' </summary>
    Private Function WriteOriginSettings(ByRef xmlwriter As XmlTextWriter)
        With xmlwriter
            .WriteStartElement("OriginSettings")
            ' Only CountryCode comes from the table. All the other children are fixed strings.
            For Each rowSub In dtOriginSettings.Rows
                .WriteElementString("DateOfCreate", "0001-01-01T00:00:00")
                .WriteElementString("CrossSectionConversionTable", "NoUsed")
                .WriteElementString("CountryCode", rowSub("CountryCode").ToString())
                .WriteElementString("ImportRecommendedWelds", "false")
                .WriteElementString("CheckEquilibrium", "false")
            Next
            .WriteEndElement()

        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes an element with no attributes or content named st. XmlTextWriter emits it in its
    ''' self-closing form.
    ''' </summary>
    Private Function EmptyXmltag(ByRef xmlwriter As XmlTextWriter, ByVal st As String)
        With xmlwriter
            .WriteStartElement(st)
            .WriteEndElement()
        End With
        Return True
    End Function
End Class
