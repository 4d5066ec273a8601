' Turns the imported member, line-segment and point tables into the tables used to build a single
' steel joint: it picks a central node, renumbers all points so that node becomes id 1, merges
' each member's segments into one row of dtMergedLineSegment3D, and converts load groups, load
' cases and element end forces into their IDEA-side tables. All of this works through form-level
' DataTables, flags and counters shared with the rest of Form1. The steps run in a fixed order:
' points are renumbered first, merged rows are then switched to the new ids, and only after that
' are load rows and element types worked out from those ids. It finishes with a connectivity and
' bearing-member check that decides the Boolean result.
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.IO
Imports UnitsNet
Imports Newtonsoft.Json
Imports IdeaRS.OpenModel
Imports OpenModelHelper
Imports IdeaRS.OpenModel.Result
Imports IdeaRS.OpenModel.Message
Imports OMUnitHelper
Imports IdeaRS.OpenModel.Connection
Imports IdeaRS.OpenModel.Geometry3D
Imports IdeaRS.OpenModel.Loading
Imports IPluginLogger = IdeaStatiCa.Plugin.IPluginLogger
Imports System.Globalization.CultureInfo


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the merged members form one joint around the chosen node. On
    ''' rejection it shows a message, closes the form and returns False. Along the way it fills
    ''' dtNewPoint3D, dtMergedLineSegment3D, dtColumnMerged and, when loads are imported, the load
    ''' and result tables, and it sets IsBearing on merged rows.
    ''' </summary>
    Private Function CompileXMLData() As Boolean


        ' With no element forces, ImportLoads is cleared so the whole load block below is skipped,
        ' but geometry compilation still goes on.
        If dtELEMANALRES.Rows.Count = 0 Then
            MsgBox("Element Internal Forces Not Found.Can not Import Loads into Idea Statica.Please Visit: https://www.ideastatica.com/support-center/idea-statica-member-theoretical-background ")
            ImportLoads = False
        End If
        ' getting rid of the LINE or hat member1d shape
        If bFileWithSlab Then
            Dim endpoints0 As String
            Dim AllChar() As String
            ' Runs backwards over members. Each member whose Name lists several segment ids is
            ' collapsed onto its first segment, which gets the combined end points, and the member
            ' is then renamed to that single id.
            For Djr = dtMember1D.Rows.Count - 1 To 0 Step -1
                Dim memberKraj As Integer = dtMember1D.Rows(Djr).Item("Id")
                AllChar = dtMember1D.Rows(Djr).Item("Name").ToString.ToLower.Split(",")
                Dim memberRow = dtMember1D.Rows(Djr)
                If AllChar.Length > 1 Then
                    endpoints0 = ""
                    For i = 0 To AllChar.Count - 2 Step 1
                        Dim mRow As DataRow = dtLineSegment3D.Select("Id = " & AllChar(i))(0)
                        Dim mRowNext As DataRow = dtLineSegment3D.Select("Id = " & AllChar(i + 1))(0)
                        ' Only neighbouring segments with equal Angle and Section add their four
                        ' end-point ids to the list. For example, segments (3,5) and (5,8) give
                        ' "3,5,5,8".
                        If (mRow("Angle") = mRowNext("Angle") AndAlso mRow("Section") = mRowNext("Section")) Then
                            If i = 0 Then
                                endpoints0 = mRow("StartPointID").ToString & "," & mRow("EndPointID").ToString & "," & mRowNext("StartPointID").ToString & "," & mRowNext("EndPointID").ToString
                            Else
                                endpoints0 = endpoints0.ToString & "," & mRow("StartPointID").ToString & "," & mRow("EndPointID").ToString & "," & mRowNext("StartPointID").ToString & "," & mRowNext("EndPointID").ToString
                            End If
                        End If
                    Next

                    ' The de-duplicated list gives the new start of the first segment and, when it
                    ' holds at least two ids, its new end.
                    Dim endpointsW() As String = (RemoveDuplicates(endpoints0)).Split(",")
                    Dim mRowFirst As DataRow = dtLineSegment3D.Select("Id = " & AllChar(0))(0)
                    mRowFirst.Item("StartPointID") = endpointsW(0).ToString
                    If endpointsW.Count > 1 Then
                        mRowFirst.Item("EndPointID") = endpointsW(1).ToString
                    Else
                        ' With a single distinct id left, the end point is taken from the last
                        ' entry of the raw, non-de-duplicated list.
                        Dim endpointsL() As String = endpoints0.Split(",")
                        mRowFirst.Item("EndPointID") = endpointsL(endpointsL.Length - 1).ToString
                    End If
                    ' From now on the member refers only to its first segment, so the merge loop
                    ' below sees it as a one-segment member.
                    memberRow.Item("Name") = AllChar(0).ToString
                End If
            Next
        End If
        'Define nodes from line 3d
        Dim startNodes(2 * dtLineSegment3D.Rows.Count) As Integer
        ' Collects every segment's start ids followed by its end ids. VB sizes arrays by upper
        ' bound, so one trailing slot stays 0 and is also passed to filter.
        Dim nodeCount As Integer = 0
        For Each startRow As Object In dtLineSegment3D.Rows
            startNodes(nodeCount) = startRow("StartPointID").ToString
            nodeCount = nodeCount + 1
        Next
        For Each endRow As Object In dtLineSegment3D.Rows
            startNodes(nodeCount) = endRow("EndPointID").ToString
            nodeCount = nodeCount + 1
        Next
        ' filter reduces the collected end-point ids to the point id used as the central node for
        ' the rest of the method.
        CentralNode = filter(startNodes)
        Dim nizstart() As DataRow = dtPoint3D.Select("Id = " & CentralNode)
        If nizstart.Length <> 0 Then
            ' The central point is always written first, with new Id 1 and name N1, and its
            ' original id is kept in the last column. Later lookups depend on this: OldId maps
            ' back to the imported id, and Id 1 marks the central node.
            dtNewPoint3D.Rows.Add(1, "N1", nizstart(0).Item("X"), nizstart(0).Item("Y"), nizstart(0).Item("Z"), nizstart(0).Item("Id"))
        End If

        ' Every other point is numbered from 2 in table order. For example, imported points 10,
        ' 11, 12 with central node 11 become N1 (11), N2 (10) and N3 (12).
        Dim newPointId As Integer = 2
        For Each pointRow As Object In dtPoint3D.Rows
            If (Not CInt(pointRow("Id").ToString) = CentralNode) Then
                dtNewPoint3D.Rows.Add(newPointId, "N" & newPointId, pointRow("X"), pointRow("Y"), pointRow("Z"), pointRow("Id"))
                newPointId = newPointId + 1
            End If
        Next


        ' Builds one or more merged rows per member from the segment ids listed in its Name. The
        ' branch depends on how many ids there are: one, two, or three or more.
        For D_i = 0 To dtMember1D.Rows.Count - 1
            'Select from Member1D
            Dim SetMemID As Integer = (dtMember1D.Rows(D_i).Item("Id"))
            Dim Name As String = dtMember1D.Rows(D_i).Item("Name").ToString()

            Dim ElemIDs = Name.ToLower.Split(",")
            If (ElemIDs.Count = 1) Then
                ' The section must match exactly one cross-section row. Otherwise the first
                ' cross-section is used instead and bSectionNotSUpported is raised, the same
                ' fallback used in the other branches.
                If Not bIsGenFile Then
                    Dim SetIDRow1 As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(0))(0)
                    Dim SetID1 As Integer
                    If dtCrossSection.Select("Id = " & SetIDRow1("Section")).Count = 1 Then
                        SetID1 = SetIDRow1("Section")
                    Else
                        SetID1 = dtCrossSection.Rows(0).Item("Id")
                        bSectionNotSUpported = True
                    End If

                    dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRow1("StartPointTypeName"), SetIDRow1("StartPointID"), SetIDRow1("EndPointTypeName"), SetIDRow1("EndPointID"), SetID1, SetIDRow1("Angle"), CentralNode, False, "", Name)
                Else
                    'if file is gen, we do not need memebers- ID = Name / if the Name is a number not an ID, which is mostly a case 
                    Dim SetIDRow1 As DataRow
                    ' For generated files the numeric Name is used as the segment id when it is
                    ' non-empty, otherwise the member Id. The member Id, not the Name, is stored
                    ' as the last column.
                    If ElemIDs(0).Length Then
                        SetIDRow1 = dtLineSegment3D.Select("Id = " & ElemIDs(0))(0)
                    Else
                        SetIDRow1 = dtLineSegment3D.Select("Id = " & SetMemID)(0)
                    End If

                    Dim SetID1 As Integer
                    If dtCrossSection.Select("Id = " & SetIDRow1("Section")).Count = 1 Then
                        SetID1 = SetIDRow1("Section")
                    Else
                        SetID1 = dtCrossSection.Rows(0).Item("Id")
                        bSectionNotSUpported = True
                    End If

                    dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRow1("StartPointTypeName"), SetIDRow1("StartPointID"), SetIDRow1("EndPointTypeName"), SetIDRow1("EndPointID"), SetID1, SetIDRow1("Angle"), CentralNode, False, "", SetMemID)
                End If

            ElseIf (ElemIDs.Count = 2) Then
                Dim SetIDRowA As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(0))(0)
                Dim SetIDRowB As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(1))(0)
                ' Two collinear segments with the same section are joined into one row.
                ' GetCorrectStartEndElem is given both segments' ends and the central node and
                ' supplies StartNode and EndNode. This branch stores section A without checking
                ' dtCrossSection.
                If (SetIDRowA("Angle") = SetIDRowB("Angle")) AndAlso (SetIDRowA("Section") = SetIDRowB("Section")) Then
                    Dim StartNode As Integer, EndNode As Integer
                    GetCorrectStartEndElem(SetIDRowA("StartPointID"), SetIDRowA("EndPointID"), SetIDRowB("StartPointID"), SetIDRowB("EndPointID"), CentralNode, StartNode, EndNode)
                    dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowA("StartPointTypeName"), StartNode, SetIDRowB("EndPointTypeName"), EndNode, SetIDRowA("Section"), SetIDRowA("Angle"), CentralNode, False, "", Name)
                Else
                    ' When the directions or the sections differ, only segment B is exported. It
                    ' keeps CentralNode only if either segment touches it, otherwise 0.
                    Dim CentNode As Integer = IIf(SetIDRowB("StartPointID").ToString = CentralNode Or (SetIDRowB("EndPointID").ToString = CentralNode) _
                                              Or (SetIDRowA("StartPointID").ToString = CentralNode) Or (SetIDRowA("EndPointID").ToString = CentralNode), CentralNode, 0)

                    Dim ISetID As Integer
                    If dtCrossSection.Select("Id = " & SetIDRowB("Section")).Count = 1 Then
                        ISetID = SetIDRowB("Section")
                    Else
                        ISetID = dtCrossSection.Rows(0).Item("Id")
                        bSectionNotSUpported = True
                    End If

                    dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowB("StartPointTypeName"), SetIDRowB("StartPointID"), SetIDRowB("EndPointTypeName"),
                                                       SetIDRowB("EndPointID"), ISetID, SetIDRowB("Angle"), CentNode, False, "", Name)
                End If
            Else

                ' Holds the start and end id of each segment in pairs. For example, segments
                ' (5,7), (7,9) and (9,12) give 5,7,7,9,9,12.
                Dim snsekv(2 * ElemIDs.Count - 1) As Integer
                Dim tsek As Integer = 0
                For skl = 0 To ElemIDs.Count - 1
                    Dim SetIDRow As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(skl))(0)
                    snsekv(tsek) = SetIDRow("StartPointID").ToString
                    snsekv(tsek + 1) = SetIDRow("EndPointID").ToString
                    tsek = tsek + 2
                Next

                'Finding unique start and end nodes
                Dim lista1 As New List(Of Integer)
                ' Keeps ids that occur exactly once, meaning the open ends of the chain. In the
                ' example above only 5 and 12 remain.
                For Each Item In snsekv
                    If (Array.IndexOf(snsekv, Item) = Array.LastIndexOf(snsekv, Item)) Then lista1.Add(Item)
                Next

                ' Exactly two open ends means a simple chain, which becomes one row from the first
                ' segment's start type to the last segment's end type. The ninth column is set
                ' True for it.
                If (lista1.Count = 2) Then
                    Dim SetIDRowStart As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(0))(0)
                    Dim SetIDRowEnd As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(ElemIDs.Count - 1))(0)

                    Dim ISetID As Integer
                    If dtCrossSection.Select("Id = " & SetIDRowStart("Section")).Count = 1 Then
                        ISetID = SetIDRowStart("Section")
                    Else
                        ISetID = dtCrossSection.Rows(0).Item("Id")
                        bSectionNotSUpported = True
                    End If

                    Dim StartNode As Integer = lista1(0)
                    Dim EndNode As Integer = lista1(1)

                    dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowStart("StartPointTypeName"), StartNode, SetIDRowEnd("EndPointTypeName"), EndNode, ISetID, SetIDRowStart("Angle"), CentralNode, True, "", Name)
                Else
                    ' If the segments do not form a simple chain, consecutive pairs are compared
                    ' instead. Collinear pairs with the same section that share an end become one
                    ' row, but only if segment A touches the central node. A pair with a different
                    ' angle exports segment B alone. A collinear pair with a different section
                    ' adds nothing. One member can therefore produce several rows with the same
                    ' Id.
                    For kl = 0 To ElemIDs.Count - 2
                        Dim SetIDRowA As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(kl))(0)
                        Dim SetIDRowB As DataRow = dtLineSegment3D.Select("Id = " & ElemIDs(kl + 1))(0)
                        If (SetIDRowA("Angle") = SetIDRowB("Angle")) Then
                            If SetIDRowA("Section") = SetIDRowB("Section") Then
                                If SetIDRowA("EndPointID") = SetIDRowB("StartPointID") Then
                                    If SetIDRowA("EndPointID").ToString = CentralNode Or SetIDRowA("StartPointID").ToString = CentralNode Then
                                        dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowA("StartPointTypeName"), SetIDRowA("StartPointID"), SetIDRowB("EndPointTypeName"), SetIDRowB("EndPointID"), SetIDRowA("Section"), SetIDRowA("Angle"), CentralNode, True, "", Name)
                                    End If
                                ElseIf SetIDRowA("StartPointID") = SetIDRowB("EndPointID") Then
                                    If SetIDRowA("EndPointID").ToString = CentralNode Or SetIDRowA("StartPointID").ToString = CentralNode Then
                                        dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowB("StartPointTypeName"), SetIDRowB("StartPointID"), SetIDRowA("EndPointTypeName"), SetIDRowA("EndPointID"), SetIDRowB("Section"), SetIDRowB("Angle"), CentralNode, True, "", Name)
                                    End If
                                End If
                            End If
                        Else
                            Dim CentNode As Integer = IIf(SetIDRowB("StartPointID").ToString = CentralNode Or (SetIDRowB("EndPointID").ToString = CentralNode) _
                                                          Or (SetIDRowA("StartPointID").ToString = CentralNode) Or (SetIDRowA("EndPointID").ToString = CentralNode), CentralNode, 0)
                            dtMergedLineSegment3D.Rows.Add(SetMemID, SetIDRowB("StartPointTypeName"), SetIDRowB("StartPointID"), SetIDRowB("EndPointTypeName"),
                                                           SetIDRowB("EndPointID"), SetIDRowB("Section"), SetIDRowB("Angle"), CentNode, False, "", Name)
                        End If
                    Next
                End If
            End If
        Next

        ' Merged rows so far hold imported point ids. Here they are switched to the new ids
        ' through OldId, so every referenced point must exist in dtNewPoint3D.
        For Each ROM In dtMergedLineSegment3D.Rows

            Dim SetIDRow1 As DataRow() = dtNewPoint3D.Select("OldId = " & ROM.Item("StartPointID"))
            ROM.Item("StartPointID") = SetIDRow1(0).Item("Id")

            SetIDRow1 = dtNewPoint3D.Select("OldId = " & ROM.Item("EndPointID"))
            ROM.Item("EndPointID") = SetIDRow1(0).Item("Id")
        Next

        ' Import loads from RFEM 
        If ImportLoads Then
            ' Each load group becomes a permanent IDEA load case, added both to the full list and
            ' to the selected list under its own Id.
            For Each lg In dtLoadGroup.Rows
                dtLoadCaseIdea.Rows.Add(lg.Item("Id"), lg.Item("Name"), "Permanent", "PermanentStandard", "Standard", "LoadGroup", lg.Item("Id"))
                dtSelectedLoadCaseIdea.Rows.Add(lg.Item("Id"), lg.Item("Name"), "Permanent", "PermanentStandard", "Standard", "LoadGroup", lg.Item("Id"))
            Next

            For Each izd In dtLoadCase.Rows
                Dim Faktor As Integer = 0
                Dim LMW As String = ""
                Dim countI As Integer = 0
                ' The multipliers are positional: the n-th term of Description uses the n-th
                ' comma-separated multiplier, so there must be at least as many multipliers as
                ' terms.
                Dim aLoadMult() As String = izd.Item("LoadMultiplier").ToString.Split(",")
                Dim LoadCases() As String = izd.Item("Description").ToString.Split("+")

                For Each Lcase As String In LoadCases
                    For Each lg In dtLoadGroup.Rows
                        Dim Lgtok As String = lg.Item("ShortForm").ToString
                        Dim Lgtoknm As String = lg.Item("Name").ToString
                        ' The first load group whose ShortForm or Name occurs inside the term
                        ' supplies the group id.
                        If ((Lcase.ToString.Contains(Lgtok)) Or (Lcase.ToString.Contains(Lgtoknm))) Then
                            Faktor = lg.Item("Id")
                            Exit For
                        End If
                    Next
                    ' Builds pairs of group id and multiplier. For example, "G+Q" with multipliers
                    ' "1.35,1.5" and group ids 1 and 2 gives "1-1.35,2-1.5".
                    LMW = LMW + Faktor.ToString + "-" + aLoadMult(countI).ToString + IIf((countI + 1) < LoadCases.Length, ",", "")
                    countI = countI + 1
                Next
                izd.Item("LoadMultiplierWithLcaseID") = LMW
            Next
            For Each zIp In dtELEMANALRES.Rows
                If Not bIsGenFile Then
                    ' Result rows are tied to load groups by exact name. For non-generated files a
                    ' matching group is required.
                    Dim lcom() As DataRow = dtLoadGroup.Select("Name='" & zIp("LcomName") & "'")
                    zIp.Item("LcomID") = lcom(0).Item("Id")
                Else
                    Dim lcom() As DataRow = dtLoadGroup.Select("Name='" & zIp("LcomName") & "'")
                    ' For generated files, a result whose combination name has no matching group
                    ' falls back to the first load group.
                    If (lcom.Count = 0) Then
                        Dim lcomFF As DataRow = dtLoadGroup.Rows(0)
                        zIp.Item("LcomID") = lcomFF.Item("Id")
                    Else
                        zIp.Item("LcomID") = lcom(0).Item("Id")
                    End If
                End If
            Next

            For IloadCase = 0 To dtELEMANALRES.Rows.Count - 1
                Dim eFI As DataRow = dtELEMANALRES.Rows(IloadCase)

                Dim mPI() As DataRow = dtMergedLineSegment3D.Select("Id = " & eFI.Item("ElemId"))
                ' Results are taken only for elements with exactly one merged row, so members
                ' split into several rows get no forces.
                If mPI.Count <> 1 Then Continue For
                Dim pI() As DataRow = dtNewPoint3D.Select("Id = " & CInt(mPI(0).Item("StartPointID")))
                Dim pII() As DataRow = dtNewPoint3D.Select("Id = " & CInt(mPI(0).Item("EndPointID")))

                Dim OpLength As Double = 0.0
                Dim ElemTypeN As String = ""
                ' Element type and length are worked out from the imported point ids, so
                ' GetElemType sees the original geometry.
                If pII.Count = 1 And pI.Count = 1 Then
                    Dim nOIds As Integer = pI(0).Item("OldId")
                    Dim nOIdf As Integer = pII(0).Item("OldId")
                    ElemTypeN = GetElemType(nOIds, nOIdf, 0, 0, OpLength, False)
                End If

                Dim AnalStartPoint, AnalEndPoint As Boolean
                ' New id 1 is always the central node, so these flags mark which end of the
                ' element lies at the joint.
                AnalStartPoint = IIf(CInt(mPI(0).Item("StartPointID")) = 1, True, False)
                AnalEndPoint = IIf(CInt(mPI(0).Item("EndPointID")) = 1, True, False)
                If mPI.Count = 1 Then
                    ' Each result row is split into two rows: position 0 holds the I-end forces
                    ' with the start flag, and position 1 holds the J-end forces with the end
                    ' flag.
                    dtELEMANALRES1.Rows.Add(eFI.Item("ElemId"), eFI.Item("LcomID"), 0, eFI.Item("UnqID"), eFI.Item("GroupID"), eFI.Item("FxI"), eFI.Item("FyI"), eFI.Item("FzI"), eFI.Item("MxI"), eFI.Item("MyI"), eFI.Item("MzI"), ElemTypeN, AnalStartPoint)
                    dtELEMANALRES1.Rows.Add(eFI.Item("ElemId"), eFI.Item("LcomID"), 1, eFI.Item("UnqID"), eFI.Item("GroupID"), eFI.Item("FxJ"), eFI.Item("FyJ"), eFI.Item("FzJ"), eFI.Item("MxJ"), eFI.Item("MyJ"), eFI.Item("MzJ"), ElemTypeN, AnalEndPoint)
                End If
            Next

        End If
        'checking the Central NODE
        '***************************
        'Define nodes from line 3d
        Dim mergNodes(2 * dtMergedLineSegment3D.Rows.Count) As Integer

        ' mergNodes collects the merged rows' new end-point ids, plus one trailing 0 slot.
        ' allEndpoints holds the same ids as pairs for the connectivity check.
        Dim jc As Integer = 0
        Dim allEndpoints As New List(Of (Integer, Integer))

        For Each mergedRow As Object In dtMergedLineSegment3D.Rows
            Dim nizEST() As DataRow = dtNewPoint3D.Select("Id = " & mergedRow("StartPointID"))
            Dim nizEND() As DataRow = dtNewPoint3D.Select("Id = " & mergedRow("EndPointID"))
            Dim Snode As Integer = nizEST(0).Item("Id")
            Dim Enode As Integer = nizEND(0).Item("Id")
            allEndpoints.Add((Snode, Enode))
            Dim OpLength As Double = 0.0
            Dim ElemTypeN As String = ""
            Dim nOIds As Integer = nizEST(0).Item("OldId")
            Dim nOIdf As Integer = nizEND(0).Item("OldId")
            Dim elemArg1 As Integer = 0
            Dim elemArg2 As Integer = 0
            ElemTypeN = GetElemType(nOIds, nOIdf, elemArg1, elemArg2, OpLength, False)

            ' Columns and column braces are collected so that joints with more than one column can
            ' be detected below.
            If ElemTypeN = "COLUMN" Or ElemTypeN = "COLUMNBRACE" Then
                dtColumnMerged.Rows.Add(mergedRow("Id"), mergedRow("StartPointID"), mergedRow("EndPointID"))
            End If

            ' The i-counters are form-level fields, so their values carry over from any earlier
            ' call, and row order decides which member is marked. Each type is marked only while
            ' certain other counters are still 0. For example, BEAM then COLUMN marks both, but
            ' COLUMN then BEAM marks only the column.
            If ElemTypeN = "COLUMN" And iCOl = 0 And iColBrace = 0 Then
                mergedRow("IsBearing") = "true"
                iCOl = iCOl + 1
            End If

            If ElemTypeN = "BEAM" And iCOl = 0 And iBeam = 0 And iBeamBrc = 0 Then
                mergedRow("IsBearing") = "true"
                iBeam = iBeam + 1
            End If

            If ElemTypeN = "COLUMNBRACE" And iCOl = 0 And iBeam = 0 And iColBrace = 0 Then
                mergedRow("IsBearing") = "true"
                iColBrace = iColBrace + 1
            End If

            If ElemTypeN = "BEAMBRACE" And iCOl = 0 And iBeam = 0 And iBeamBrc = 0 Then
                mergedRow("IsBearing") = "true"
                iBeamBrc = iBeamBrc + 1
            End If

            mergNodes(jc) = mergedRow("StartPointID")
            jc = jc + 1
            mergNodes(jc) = mergedRow("EndPointID")
            jc = jc + 1
        Next

        'the central point analysis
        Dim areConnected = CheckConnectivity(allEndpoints)
        ' A failed connectivity check closes the form and returns False without looking at the
        ' central node.
        If (areConnected = False) Then
            MsgBox("Please select group of elements such that there is one single connection joint node.", MsgBoxStyle.Exclamation)
            Me.Close()
            CompileXMLData = False
        Else
            ' filter is applied again, now to the merged ids. The node it returns must still be
            ' the original central node when more than one column row exists.
            Dim smergNodes As Integer = filter(mergNodes)
            Dim mergnizstart() As DataRow = dtNewPoint3D.Select("Id = " & smergNodes)

            If mergnizstart.Count > 0 Then
                ' The comparison uses OldId because CentralNode holds an imported point id, while
                ' smergNodes is a new id.
                Dim IsCentN As Boolean = IIf(CentralNode = mergnizstart(0).Item("OldId"), True, False)
                If dtColumnMerged.Rows.Count > 1 And Not IsCentN Then
                    'merged some beam with multiple columns (sometimes happening at the roof)
                    'this is not handled in IdeaStatica for now
                    MsgBox("Please select group of elements such that there is one single connection joint node.", MsgBoxStyle.Exclamation)
                    Me.Close()
                    CompileXMLData = False
                Else
                    ' True is returned when there is at most one column row, or when the merged
                    ' members still meet at the original central node.
                    CompileXMLData = True
                End If
            Else
                ' If the node chosen from the merged ids has no point row, the joint is rejected
                ' in the same way.
                MsgBox("Please select group of elements such that there is one single connection joint node.", MsgBoxStyle.Exclamation)
                Me.Close()
                CompileXMLData = False
            End If
        End If

    End Function
End Class
