' Reads text exports of a structural model and of its results, cuts them into blocks that begin at
' lines starting with "*", and passes each block's lines on to table-filling routines. The read
' functions store the file's lines in completeFile. GetSectionIndexes and the split functions then
' scan that shared array, not their txt argument, so a file must be read before any split runs.
' bIsGenFile and bRunningJALNODEX decide which AddDataToCorrectDB variant receives each block.
' Helper functions turn section names into width, depth and thicknesses, and look up cross-section
' names in a DataTable.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Norbevia Gen Export"


    ''' <summary>
    ''' Lines of the last file read. Every section scan below indexes this array directly.
    ''' </summary>
    Dim completeFile As String()
    ''' <summary>
    ''' Receives the return value of the split functions, which never add to their result list, so
    ''' this ends up as an empty array.
    ''' </summary>
    Dim sectionsPostSplitting As String()()

    ''' <summary>
    ''' Picks a thickness from the upper-cased name and the value GetNumerical returns for it.
    ''' Substring tests run in a fixed order: "IS" first, then "PFC", "WB", "WC", "U", "P", and "C"
    ''' last, so "PFC200" reaches the PFC table and not the P one. Names matching none of these, or
    ''' over a table's last limit without an Else, return 0.
    ''' </summary>
    Private Function GetThickness(ByVal str As String) As Double
        Dim thickness As Double = 0

        ' Upper-casing makes every substring test below ignore case.
        str = str.ToUpper

        If str.Contains("IS") Then

            ' Within the IS family the first matching limit wins. For example, if GetNumerical
            ' gives 150 for "ISJ150", it fails "<= 125" and gets 3.6. An ISI name over 125 matches
            ' no branch and keeps 0.
            If str.Contains("ISJ") And GetNumerical(str) <= 125 Then
                thickness = 3
            ElseIf str.Contains("ISJ") And GetNumerical(str) <= 175 Then
                thickness = 3.6
            ElseIf str.Contains("ISJ") Then
                thickness = 4.1
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 75 Then
                thickness = 3.7
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 100 Then
                thickness = 4
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 125 Then
                thickness = 4.4
            ElseIf str.Contains("ISI") And GetNumerical(str) <= 125 Then
                thickness = 4.4
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 150 Then
                thickness = 4.8
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 175 Then
                thickness = 5.1
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 200 Then
                thickness = 5.5
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 225 Then
                thickness = 5.8
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 250 Then
                thickness = 6.1
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 300 Then
                thickness = 6.7
            ElseIf str.Contains("ISL") And GetNumerical(str) <= 350 Then
                thickness = 7.4
            ElseIf str.Contains("ISL") Then
                thickness = 8
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 75 Then
                thickness = 4.8
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 100 Then
                thickness = 5
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 125 Then
                thickness = 5.3
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 150 Then
                thickness = 5.7
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 175 Then
                thickness = 6
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 200 Then
                thickness = 6.2
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 225 Then
                thickness = 6.5
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 250 Then
                thickness = 7.2
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 300 Then
                thickness = 7.8
            ElseIf str.Contains("ISM") And GetNumerical(str) <= 350 Then
                thickness = 8.3
            ElseIf str.Contains("ISM") Then
                thickness = 8.8

            End If
        ElseIf str.Contains("PFC") Then

            ' Over 380 no branch matches and the thickness stays 0.
            If str.Contains("PFC") And GetNumerical(str) <= 75 Then
                thickness = 3.8
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 100 Then
                thickness = 4.2
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 125 Then
                thickness = 4.7
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 200 Then
                thickness = 6
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 230 Then
                thickness = 6.5
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 300 Then
                thickness = 8
            ElseIf str.Contains("PFC") And GetNumerical(str) <= 380 Then
                thickness = 10

            End If

        ElseIf str.Contains("WB") Then

            If str.Contains("WB") And GetNumerical(str) <= 1200 Then
                ' Thickness is a thirtieth of the value, capped at 7. For example, 150 gives 5 and
                ' 300 gives 10, which is capped to 7. Values over 1200 leave 0.
                thickness = Math.Min(7, GetNumerical(str) / 30)
            End If
        ElseIf str.Contains("WC") Then

            If str.Contains("WC") And GetNumerical(str) <= 1200 Then
                thickness = Math.Min(7, GetNumerical(str) / 30)
            End If
        ElseIf str.Contains("U") Then

            ' This branch catches any remaining name containing "U", including ones that also
            ' contain "P" or "C". Unlike the families above, its Else gives 18 to anything over
            ' 380.
            If str.Contains("U") And GetNumerical(str) <= 50 Then
                thickness = 7
            ElseIf str.Contains("U") And GetNumerical(str) <= 65 Then
                thickness = 7.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 80 Then
                thickness = 8
            ElseIf str.Contains("U") And GetNumerical(str) <= 100 Then
                thickness = 8.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 120 Then
                thickness = 9
            ElseIf str.Contains("U") And GetNumerical(str) <= 140 Then
                thickness = 10
            ElseIf str.Contains("U") And GetNumerical(str) <= 160 Then
                thickness = 10.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 180 Then
                thickness = 11
            ElseIf str.Contains("U") And GetNumerical(str) <= 200 Then
                thickness = 11.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 220 Then
                thickness = 12.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 240 Then
                thickness = 13
            ElseIf str.Contains("U") And GetNumerical(str) <= 260 Then
                thickness = 14
            ElseIf str.Contains("U") And GetNumerical(str) <= 280 Then
                thickness = 15
            ElseIf str.Contains("U") And GetNumerical(str) <= 300 Then
                thickness = 16
            ElseIf str.Contains("U") And GetNumerical(str) <= 320 Then
                thickness = 17.5
            ElseIf str.Contains("U") And GetNumerical(str) <= 380 Then
                thickness = 16
            Else
                thickness = 18
            End If

        ElseIf str.Contains("P") Then

            If str.Contains("P") And GetNumerical(str) <= 50 Then
                ' Up to 50 the value itself is used, capped at 7. For example, 5 gives 5 and 40
                ' gives 7.
                thickness = Math.Min(7, CDbl(GetNumerical(str)))
            ElseIf str.Contains("P") And GetNumerical(str) <= 65 Then
                thickness = 7.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 80 Then
                thickness = 8
            ElseIf str.Contains("P") And GetNumerical(str) <= 100 Then
                thickness = 8.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 120 Then
                thickness = 9
            ElseIf str.Contains("P") And GetNumerical(str) <= 140 Then
                thickness = 10
            ElseIf str.Contains("P") And GetNumerical(str) <= 160 Then
                thickness = 10.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 180 Then
                thickness = 11
            ElseIf str.Contains("P") And GetNumerical(str) <= 200 Then
                thickness = 11.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 220 Then
                thickness = 12.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 240 Then
                thickness = 13
            ElseIf str.Contains("P") And GetNumerical(str) <= 260 Then
                thickness = 14
            ElseIf str.Contains("P") And GetNumerical(str) <= 280 Then
                thickness = 15
            ElseIf str.Contains("P") And GetNumerical(str) <= 300 Then
                thickness = 16
            ElseIf str.Contains("P") And GetNumerical(str) <= 320 Then
                thickness = 17.5
            ElseIf str.Contains("P") And GetNumerical(str) <= 380 Then
                thickness = 16
            Else
                thickness = 18
            End If

        Else
            ' Only reached when none of the other letters matched. A "C" name over 50 keeps 0.
            If str.Contains("C") Then
                If str.Contains("C") And GetNumerical(str) <= 50 Then
                    thickness = Math.Min(7, CDbl(GetNumerical(str)))
                End If
            End If
        End If

        Return thickness
    End Function


    ''' <summary>
    ''' Set to True only while ReadJALNODEX runs its split, so that SplitCompleteText sends every
    ''' block to AddDataToCorrectDB even for generated files.
    ''' </summary>
    Public bRunningJALNODEX As Boolean
    ''' <summary>
    ''' Set by ReadJALNODEX: 1 when a .jalnodex file replaced the .mjd path, 2 when a .mct file did.
    ''' </summary>
    Public iFileType As Integer
    ''' <summary>
    ''' Splits the lower-cased name on "x" and fills B, D, tw and tf by the number of pieces. For
    ''' example, "200x100x6" gives three pieces: B from "200", D = 100 and tw from "6", with tf = 0.
    ''' Pieces with "/" or "-" go through ComputeString. Any other piece count leaves the ByRef
    ''' arguments unchanged. The function always returns True.
    ''' </summary>
    Private Function GetBDtfromName(strname As String, ByRef B As Double, ByRef D As Double, ByRef tw As Double, ByRef tf As Double)
        Dim elem() = strname.ToLower.Split("x")


        If elem.Count = 1 Then
            ' With a single piece, B and D are both the same value, and tw comes from the
            ' name-based thickness table.
            B = CDbl(GetNumerical(elem(0)).ToString)
            D = B
            tw = CDbl(GetThickness(elem(0)).ToString)
            tf = 0

        ElseIf elem.Count = 2 Then
            B = CDbl(GetNumerical(elem(0)).ToString)
            D = B
            If elem(1).ToString.Contains("/") Or elem(1).ToString.Contains("-") Then
                tw = ComputeString(elem(1).ToString)
            Else
                tw = CDbl(GetNumerical(elem(1)).ToString)
            End If
            tf = 0

        ElseIf elem.Count = 3 Then
            B = CDbl(GetNumerical(elem(0)).ToString)
            If elem(1).ToString.Contains("/") Or elem(1).ToString.Contains("-") Then
                D = ComputeString(elem(1).ToString)
            Else
                ' D is converted with CDbl directly, so this piece must be a plain number, with no
                ' letters.
                D = CDbl(elem(1).ToString)
            End If
            If elem(2).ToString.Contains("/") Or elem(2).ToString.Contains("-") Then
                tw = ComputeString(elem(2).ToString)
            Else
                tw = CDbl(GetNumerical(elem(2)).ToString)
            End If
            tf = 0

        ElseIf elem.Count = 4 Then

            B = CDbl(GetNumerical(elem(0)).ToString)
            If elem(1).ToString.Contains("/") Or elem(1).ToString.Contains("-") Then
                D = ComputeString(elem(1).ToString)
            Else
                D = CDbl(elem(1).ToString)
            End If
            If elem(2).ToString.Contains("/") Or elem(2).ToString.Contains("-") Then
                tw = ComputeString(elem(2).ToString)
            Else
                tw = CDbl(GetNumerical(elem(2)).ToString)
            End If
            ' Only the four-piece form sets a flange thickness.
            tf = CDbl(GetNumerical(elem(3)).ToString)

            ' For names whose first piece contains "c", width and depth are swapped after parsing.
            If elem(0).Contains("c") Then
                Dim tB As Double = D
                D = B
                B = tB
            End If

        End If

        Return True
    End Function

    Private Function ReadJALNODEX(ByVal Path As String)

        ' The extension test is case-sensitive. A .mjd path is swapped for the .jalnodex file beside
        ' it, or else the .mct file. Other paths are read as given and leave bIsGenFile and
        ' iFileType unchanged.
        If IO.Path.GetExtension(Path) = ".mjd" Then
            ' Sibling paths are built from the same folder and base name. The .jalnodex file is
            ' preferred over .mct when both exist.
            Dim mgtpath As String = IO.Path.GetDirectoryName(Path) + "\" + IO.Path.GetFileNameWithoutExtension(Path) + ".jalnodex"
            Dim mgtpathCivil As String = IO.Path.GetDirectoryName(Path) + "\" + IO.Path.GetFileNameWithoutExtension(Path) + ".mct"
            If File.Exists(mgtpath) Then
                Path = mgtpath
                bIsGenFile = True
                iFileType = 1
                Me.Text = "norbevia Gen to Idea Statica Export"
            ElseIf File.Exists(mgtpathCivil) Then
                Path = mgtpathCivil
                bIsGenFile = True
                iFileType = 2
                Me.Text = "Civil NX to Idea Statica Export"
            Else
                ' Neither sibling exists, so the user gets a message box and nothing is read.
                MsgBox("Dgnsults Not Found")
                Return False
            End If
        End If

        File.ReadAllLines(Path)

        completeFile = File.ReadAllLines(Path)

        ' The flag only routes dispatch during this split, and it is cleared again afterwards.
        bRunningJALNODEX = True
        sectionsPostSplitting = SplitCompleteText(completeFile)
        bRunningJALNODEX = False

        Return True
    End Function


    ''' <summary>
    ''' Loads the file into completeFile and splits it. When bIsGenFile is True and bRunningJALNODEX
    ''' is False, each block goes to AddDataToCorrectDBMJD.
    ''' </summary>
    Private Function ReadMJD(ByVal Path As String)

        File.ReadAllLines(Path)

        completeFile = File.ReadAllLines(Path)

        sectionsPostSplitting = SplitCompleteText(completeFile)


        Return True
    End Function

    Private Function ReadMDGNRESULT(ByVal Path As String)
        ' For non-generated inputs the results file replaces ".xml" in the path; String.Replace is
        ' case-sensitive and replaces every occurrence. Generated inputs use the path as given.
        Dim pathdg As String = IIf(Not bIsGenFile, Path.Replace(".xml", ".mdgnresult"), Path)

        If File.Exists(pathdg) = False Then
            MsgBox("Dgnsults Not Found")
            Return False
        End If

        File.ReadAllLines(pathdg)

        completeFile = File.ReadAllLines(pathdg)
        ' Generated files are re-read and split as model files through ReadMJD. Other files use
        ' the results splitter, which looks up each block's member.
        If Not bIsGenFile Then

            sectionsPostSplitting = SplitCompleteTextMDGN(completeFile)
        Else

            ReadMJD(Path)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scans completeFile, not a parameter, and returns the indexes of lines that start with "*",
    ''' in file order.
    ''' </summary>
    Private Function GetSectionIndexes() As List(Of Integer)

        Dim indexes As New List(Of Integer)
        For i = 0 To completeFile.Count - 1
            If completeFile(i).StartsWith("*") Then
                indexes.Add(i)
            End If
        Next

        Return indexes
    End Function

    ''' <summary>
    ''' Collects the lines after index i up to the next "*" line. The loop stops at Length - 1, so
    ''' the array's final element is never added.
    ''' </summary>
    Private Function GetSectionText(ByVal i As Integer, ByVal temptxtarray As String()) As String()

        Dim listofstr As New List(Of String)

        Dim j = i
        j += 1
        While j < temptxtarray.Length - 1 And temptxtarray(j).StartsWith("*") = False
            listofstr.Add(temptxtarray(j))
            j += 1
        End While

        Return listofstr.ToArray
    End Function

#End Region


#Region "norbevia Gen files handling"

    ''' <summary>
    ''' Walks consecutive pairs of header indexes. Each block runs from its header to the line
    ''' before the next header, with ";" lines and empty lines dropped. Text after the last header
    ''' is not sent, and with fewer than two headers nothing is sent. The txt argument is not read.
    ''' </summary>
    Private Function SplitCompleteText(ByVal txt As String()) As String()()

        Dim listofsections As New List(Of String())

        Dim sectionsStartIndexes As List(Of Integer) = GetSectionIndexes()

        For i = 0 To sectionsStartIndexes.Count - 2

            Dim text As New List(Of String)
            For j = sectionsStartIndexes(i) To sectionsStartIndexes(i + 1) - 1

                If completeFile(j).StartsWith(";") = False AndAlso completeFile(j).Length > 0 Then
                    text.Add(completeFile(j))
                End If

            Next


            ' Non-generated files, and generated ones while ReadJALNODEX is running, go to
            ' AddDataToCorrectDB. Only other generated-file reads go to the MJD variant.
            If bIsGenFile = False Then
                AddDataToCorrectDB(text)
            Else
                If bRunningJALNODEX Then
                    AddDataToCorrectDB(text)
                Else
                    AddDataToCorrectDBMJD(text)
                End If
            End If
        Next


        Return listofsections.ToArray

    End Function

    ''' <summary>
    ''' Adds the last line's index as an end marker, then walks blocks backwards. The inner bound is
    ''' inclusive, so a block also holds the next header line. With three headers only block 0 is
    ''' sent. With two headers the loop range is empty. With one header, block 0 runs to the last
    ''' line. With four headers the marker makes five indexes, ii becomes 5, and blocks 3 down to 0
    ''' are sent.
    ''' </summary>
    Private Function SplitCompleteTextMDGN(ByVal txt As String()) As String()()
        Dim listofsections As New List(Of String())

        Dim sectionsStartIndexes As List(Of Integer) = GetSectionIndexes()
        Dim ii As Integer = 0
        If sectionsStartIndexes.Count = 3 Then

            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = 2
        ElseIf sectionsStartIndexes.Count = 2 Then
            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = 1
        Else
            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = sectionsStartIndexes.Count
        End If

        For i = ii - 2 To 0 Step -1

            Dim text As New List(Of String)
            For j = sectionsStartIndexes(i) To sectionsStartIndexes(i + 1)

                If completeFile(j).StartsWith(";") = False AndAlso completeFile(j).Length > 0 Then
                    text.Add(completeFile(j))
                End If

            Next


            ' text(0) is always the header, because a "*" line is neither empty nor a ";" line.
            Dim strname As String = text(0).ToString.TrimStart("*")

            If bIsGenFile = False Then
                ' Single quotes are doubled so that the name stays one literal inside the
                ' DataTable.Select filter. Blocks with no matching member are skipped.
                Dim drrow() As DataRow = dtMember1D.Select("NameOrig='" + strname.Replace("'", "''") + "'")
                If drrow.Count > 0 Then
                    ' ElemNo must be set before the call below, so the handler knows which member
                    ' the block belongs to.
                    ElemNo = drrow(0)("Id").ToString
                    AddDataToCorrectDBMDGN(text)
                End If
            Else
                AddDataToCorrectDBMJD(text)
            End If
        Next


        Return listofsections.ToArray

    End Function


    ''' <summary>
    ''' Uses the same end-marker and reverse walk as SplitCompleteTextMDGN. Only blocks whose header
    ''' contains "Truss force" (case-sensitive) are sent to the MJD handler.
    ''' </summary>
    Private Function SplitCompleteTextMJD(ByVal txt As String()) As String()()

        Dim listofsections As New List(Of String())

        Dim sectionsStartIndexes As List(Of Integer) = GetSectionIndexes()
        Dim ii As Integer = 0
        If sectionsStartIndexes.Count = 3 Then

            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = 2
        ElseIf sectionsStartIndexes.Count = 2 Then
            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = 1
        Else
            sectionsStartIndexes.Add(completeFile.Count - 1)
            ii = sectionsStartIndexes.Count
        End If

        For i = ii - 2 To 0 Step -1


            Dim text As New List(Of String)
            For j = sectionsStartIndexes(i) To sectionsStartIndexes(i + 1)

                If completeFile(j).StartsWith(";") = False AndAlso completeFile(j).Length > 0 Then
                    text.Add(completeFile(j))
                End If

            Next

            If text(0).ToString.TrimStart("*").Contains("Truss force") Then
                AddDataToCorrectDBMJD(text)
            End If
        Next


        Return listofsections.ToArray


    End Function

    ''' <summary>
    ''' Separates the header line from the body lines and passes both to GetDatatableName. An empty
    ''' body is still passed on.
    ''' </summary>
    Private Function AddDataToCorrectDB(text As List(Of String))

        Dim Data As New List(Of String)
        For i = 1 To text.Count - 1
            Data.Add(text(i))
        Next

        GetDatatableName(text(0), Data)

        Return True
    End Function

    Private Function AddDataToCorrectDBMJD(text As List(Of String))

        Dim Data As New List(Of String)


        For i = 1 To text.Count - 1

            Data.Add(text(i))

        Next


        ' Header-only blocks are skipped, unlike in AddDataToCorrectDB.
        If Data.Count > 0 Then
            GetDatatableNameMJD(text(0), Data)
        End If


        Return True
    End Function


    ''' <summary>
    ''' Keeps every body line in Data and also copies lines containing "Pos Index :" into Results,
    ''' so those lines are passed twice.
    ''' </summary>
    Private Function AddDataToCorrectDBMDGN(text As List(Of String))

        Dim Data As New List(Of String)
        Dim Results As New List(Of String)

        For i = 1 To text.Count - 1
            Data.Add(text(i))
            If text(i).Contains("Pos Index :") Then
                Results.Add(text(i))
            End If


        Next

        GetDatatableNameMDGN(text(0), Data, Results)


        Return True
    End Function

#Region "Datatables"


    ''' <summary>
    ''' Tries an exact CrossSectionName match first, with quotes doubled. On no match, it strips the
    ''' name to digits, '.', uppercase 'X' and '/'. For example, "RHS 200X100X6" becomes
    ''' "200X100X6". When exactly three parts remain, every row containing all three substrings in
    ''' any position is returned. A lowercase "x" is dropped here, so such names do not split.
    ''' </summary>
    Private Function likes(ByVal dt As DataTable, ByVal column As String, ByVal value As String)

        Dim drrow() As DataRow = dt.Select("CrossSectionName='" + value.Replace("'", "''") + "'")

        If drrow.Count = 0 Then
            value = Join(value.Where(Function(c) Char.IsDigit(c) OrElse c = "."c OrElse c = "X"c OrElse c = "/"c).Select(Function(c) c.ToString()).ToArray(), "")

            Dim filterstr() As String = value.Split("X")
            If filterstr.Length = 3 Then
                ' The parts hold only digits, '.' and '/', so no quote can end up inside the LIKE
                ' patterns.
                drrow = dt.Select("CrossSectionName LIKE '%" + filterstr(0) + "%' AND CrossSectionName LIKE '%" + filterstr(1) + "%' AND CrossSectionName LIKE '%" + filterstr(2) + "%'")
            End If


        End If

        Return drrow

    End Function

    ''' <summary>
    ''' Returns an empty string unless the upper-cased code contains "S" and GetNumerical gives a
    ''' positive value.
    ''' </summary>
    Private Function GetCorrectSteelName(strSteelCodeName As String) As String
        Dim str As String = ""

        If strSteelCodeName.ToUpper.Contains("S") And GetNumerical(strSteelCodeName) > 0 Then

            str = "S " + GetNumerical(strSteelCodeName)

        End If

        Return str
    End Function

#End Region


#End Region

End Class
