' Classifies structural elements from their node ids, measures node-to-node lengths, and reads
' per-position force results out of text lines. GetElemType and GetLength both look nodes up by Id
' in the form-level table dtPoint3D and use its Floor and X, Y, Z columns. StringBetweenChars and
' StringBetweenString cut field values out of "label : value," text. GetDatatableNameMDGN uses
' them to turn the five force items at the first and last positions into one dtELEMANALRES row and
' a matching dtLoadGroup row, both keyed by ElemNo.
Imports System.Data
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Collections.Generic
Imports System.Data.OleDb


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two-node shapes (third and fourth ids both 0, third id 180, or bTENSTR set) become BEAM,
    ''' BEAMBRACE, COLUMN or COLUMNBRACE, and the rest become SLAB or WALL. An empty string comes
    ''' back when any needed node id does not match exactly one row. AngleXY is written only for
    ''' BEAMBRACE.
    ''' </summary>
    Private Function GetElemType(ByVal iN1 As Integer,        ' Get Element Type from input information (node number, coordinate X, Y, Z)
                        ByVal iN2 As Integer,
                        ByVal iN3 As Integer,
                        ByVal iN4 As Integer,
                         ByRef AngleXY As Double,
                         Optional ByRef bTENSTR As Boolean = False) As String
        Dim sElemType = ""
        ' And binds tighter than Or, so this reads (iN3 = 0 And iN4 = 0) Or iN3 = 180 Or bTENSTR.
        If iN3 = 0 And iN4 = 0 Or iN3 = 180 Or bTENSTR Then                                                   ' Case beam
            Dim drResult1() As DataRow = dtPoint3D.Select("Id='" & iN1 & "'")
            Dim drResult2() As DataRow = dtPoint3D.Select("Id='" & iN2 & "'")
            If drResult1.Count = 1 And drResult2.Count = 1 Then
                '----------------------------
                Dim Orginfloor As Integer = CInt(drResult1(0)("Floor"))
                Dim tmpfloor As Integer = CInt(drResult2(0)("Floor"))

                ' Both ends on one floor means a member lying in plan; otherwise it runs between
                ' floors and is judged by its slope.
                If Orginfloor = tmpfloor Then                                                               ' Check element coordinates
                    ' Values pass through ToString and are converted back to Double implicitly, so
                    ' they follow the current culture's number format.
                    Dim xStartX As Double = drResult2.ElementAt(0)("X").ToString()
                    Dim xStartY As Double = drResult2.ElementAt(0)("Y").ToString()
                    Dim xStartZ As Double = drResult2.ElementAt(0)("Z").ToString()
                    Dim xEndX As Double = drResult1.ElementAt(0)("X").ToString()
                    Dim xEndY As Double = drResult1.ElementAt(0)("Y").ToString()
                    Dim xEndZ As Double = drResult1.ElementAt(0)("Z").ToString()
                    Dim a As Double = xStartX - xEndX
                    Dim b As Double = xStartY - xEndY
                    ' Atan2(dx, dy) gives the plan angle measured from the Y axis, folded to
                    ' 0..180 by Abs. Example: dx = 5, dy = 0 gives 90 (BEAM), while dx = 3, dy = 3
                    ' gives 45 (BEAMBRACE, AngleXY = 45).
                    Dim vAngle = Math.Abs((Math.Atan2(a, b)) * (180 / Math.PI))
                    ' The comparison is exact, so a member a hair off the axes, for example at
                    ' 89.9999 degrees, is typed BEAMBRACE.
                    If vAngle = 90 Or vAngle = 0 Or vAngle = 180 Then                                      ' Check element angle
                        sElemType = "BEAM"
                    Else
                        sElemType = "BEAMBRACE"
                        AngleXY = vAngle
                    End If
                Else
                    Dim xStartX As Double = drResult2.ElementAt(0)("X").ToString()
                    Dim xStartY As Double = drResult2.ElementAt(0)("Y").ToString()
                    Dim xStartZ As Double = drResult2.ElementAt(0)("Z").ToString()
                    Dim xEndX As Double = drResult1.ElementAt(0)("X").ToString()
                    Dim xEndY As Double = drResult1.ElementAt(0)("Y").ToString()
                    Dim xEndZ As Double = drResult1.ElementAt(0)("Z").ToString()

                    Dim vx As Double = xStartX - xEndX
                    Dim vy As Double = xStartY - xEndY
                    Dim vz As Double = xStartZ - xEndZ
                    ' Asin(dz / length) is the slope against the horizontal plane, 0..90 after
                    ' Abs. Example: dx = 0, dy = 0, dz = 3 gives 90 (COLUMN), while dx = 3, dy =
                    ' 0, dz = 3 gives 45 (COLUMNBRACE).
                    Dim Angle = Math.Abs((Math.Asin((vz) / (Math.Sqrt((Math.Pow(vx, 2) + Math.Pow(vy, 2) + Math.Pow(vz, 2))))) * (180 / Math.PI)))
                    If Angle = 90 Or Angle = 0 Or Angle = 180 Then                                         ' Check element angle
                        sElemType = "COLUMN"
                    Else
                        sElemType = "COLUMNBRACE"
                    End If
                End If
            End If
        Else                                                                                                 ' case Slab & Wall
            Dim drResult1() As DataRow = dtPoint3D.Select("Id='" & iN1 & "'")
            Dim drResult2() As DataRow = dtPoint3D.Select("Id='" & iN2 & "'")
            Dim drResult3() As DataRow = dtPoint3D.Select("Id='" & iN3 & "'")
            Dim drResult4() As DataRow = dtPoint3D.Select("Id='" & iN4 & "'")
            ' A nonzero fourth id means a four-node panel; otherwise three nodes form a triangle.
            If iN4 <> 0 Then
                If drResult1.Count = 1 And drResult2.Count = 1 And drResult3.Count = 1 And drResult4.Count = 1 Then
                    ' The panel is a SLAB only if all four nodes share one Floor value; any
                    ' difference makes it a WALL.
                    Dim Orginfloor As Integer = CInt(drResult1(0)("Floor"))
                    Dim tmpfloor As Integer = CInt(drResult2(0)("Floor"))
                    Dim endfloor As Integer = CInt(drResult3(0)("Floor"))
                    Dim tmpendfloor As Integer = CInt(drResult4(0)("Floor"))

                    '----------------------------
                    If Orginfloor = tmpfloor And
                        endfloor = tmpendfloor AndAlso
                       tmpfloor = endfloor Then                                                                 ' Check element coordinates
                        sElemType = "SLAB"
                    Else
                        sElemType = "WALL"
                    End If
                End If
            Else
                ' The same rule applies to a triangle: three equal floors give SLAB, otherwise
                ' WALL, and a node that is not found leaves the result empty.
                If drResult1.Count = 1 And drResult2.Count = 1 And drResult3.Count = 1 Then
                    Dim Orginfloor As Integer = CInt(drResult1(0)("Floor"))
                    Dim tmpfloor As Integer = CInt(drResult2(0)("Floor"))
                    Dim endfloor As Integer = CInt(drResult3(0)("Floor"))
                    '----------------------------
                    If Orginfloor = tmpfloor AndAlso tmpfloor = endfloor Then                                   ' Check element coordinates
                        sElemType = "SLAB"
                    Else
                        sElemType = "WALL"
                    End If
                End If
            End If
        End If
        Return sElemType
    End Function

    ''' <summary>
    ''' Returns the straight-line distance between two nodes in dtPoint3D, using the first matching
    ''' row for each. If either id is not found, x, y and z stay 0 and the result is 0. Example:
    ''' (0,0,0) to (3,4,0) gives (9 + 16 + 0) ^ 0.5 = 5.
    ''' </summary>
    Private Function GetLength(ByVal nodestart As Integer,                                                ' Get length of element from node number
                               ByVal nodeend As Integer) As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim drstart() As DataRow = dtPoint3D.Select("Id='" & nodestart & "'")
        Dim drend() As DataRow = dtPoint3D.Select("Id='" & nodeend & "'")
        If (drstart.Length > 0 And drend.Length > 0) Then
            x = (drend(0)("x") - drstart(0)("x")) ^ 2
            y = (drend(0)("y") - drstart(0)("y")) ^ 2
            z = (drend(0)("z") - drstart(0)("z")) ^ 2
        End If
        Return (x + y + z) ^ 0.5
    End Function

    ''' <summary>
    ''' Returns the text after the first start and before the first ending; the parameters are
    ''' untyped, so the calls are late-bound. If start is absent, IndexOf gives -1 and the cut
    ''' begins at 0; if ending is absent, the cut runs to the end. ending must not come before
    ''' start, or Substring gets a negative length and throws. Example: "Pos Index : 3, x" with ":"
    ''' and "," gives " 3".
    ''' </summary>
    Public Function StringBetweenChars(ByVal fullText, ByVal start,
                                       ByVal ending) As String
        Dim startIndex As Integer = fullText.IndexOf(start) + 1
        Dim endingIndex As Integer = fullText.IndexOf(ending)
        If (endingIndex <> -1) Then
            Dim output As String = fullText.Substring(startIndex,
                                                      endingIndex - startIndex)
            Return output
        Else
            Dim output As String = fullText.Substring(startIndex,
                                                      fullText.Length - startIndex)
            Return output
        End If
    End Function

    ''' <summary>
    ''' Reads the number between the first a and the last b. It returns 0 when either marker is
    ''' missing, when they leave no room between them, or when the text is not numeric. The matched
    ''' string is converted to Double on return. Example: "x, Left : 12.5, right : 4" with ", Left
    ''' :" and ", right" gives 12.5.
    ''' </summary>
    Public Function StringBetweenString(ByVal value As String, ByVal a As String, ByVal b As String) As Double
        Dim posA As Integer = value.IndexOf(a)
        Dim posB As Integer = value.LastIndexOf(b)
        If posA = -1 Then
            Return 0
        End If
        If posB = -1 Then
            Return 0
        End If
        Dim adjustedPosA As Integer = posA + a.Length
        If adjustedPosA >= posB Then
            Return 0
        End If
        If IsNumeric(value.Substring(adjustedPosA, posB - adjustedPosA)) Then
            Return value.Substring(adjustedPosA, posB - adjustedPosA)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Walks the result lines in order, keeping the five current force values for the position
    ''' block being read. Values at the position matching posCount's first entry become the start
    ''' set, and those at its last entry become the end set. The first time a Position Data End line
    ''' (or the brace shortcut) arrives with any nonzero start or end value, rows are added to
    ''' dtELEMANALRES and dtLoadGroup and the loop stops, so each call adds at most one pair of
    ''' rows.
    ''' </summary>
    Private Function GetDatatableNameMDGN(ByVal firststring As String,
                                          ByVal Data As List(Of String),
                                          ByVal posCount As List(Of String)) As DataTable
        ' Nothing for a Double is 0, so all start and end values begin at 0.
        Dim Palgen As Double = Nothing
        Dim Palgen_1 As Double = Nothing
        Dim Palgen_e As Double = Nothing
        Dim Myy As Double = Nothing
        Dim Myy1 As Double = Nothing
        Dim Myy_e As Double = Nothing
        Dim Mzz As Double = Nothing
        Dim Msz1 As Double = Nothing
        Dim Msz_e As Double = Nothing
        Dim Vy As Double = Nothing
        Dim Vy1 As Double = Nothing
        Dim Vy_e As Double = Nothing
        Dim Vz As Double = Nothing
        Dim Vz1 As Double = Nothing
        Dim Vz_e As Double = Nothing


        Dim dt As New DataTable
        Dim iIndex As Integer = 0
        Dim iIndex_data As Integer = 0
        Dim dts As DataTable = dtOriginSettings
        Dim pos As String = ""
        For Each Linedata As String In Data
            If Linedata.Contains("Key :") Then
                Dim LCType As Integer = CInt(StringBetweenString(Linedata, ", Position :", ", Critical"))

            ElseIf Linedata.Contains("Pos Index :") Then
                ' A new position block: its whole line is kept in pos for matching against
                ' posCount, and the five current values are reset so one block's results do not
                ' carry into the next.
                Dim temp = AllTrim(Linedata).Split(CChar(","))
                ' The text between the first ':' and the first ',' is converted to Integer; for
                ' example, "Pos Index : 0, ..." gives 0.
                iIndex = StringBetweenChars(Linedata, ":", ",")
                Palgen = 0
                Myy = 0
                Mzz = 0
                Vy = 0
                Vz = 0
                pos = Linedata.ToString
            ElseIf Linedata.Contains("Item :") And Not Linedata.Contains(": ITEM NONE :") Then
                Dim temp = AllTrim(Linedata).Split(CChar(","))
                ' Each item line fills one of the five values from its Left and right fields via
                ' GetMaxWithSign and adds one to the iIndex_data item count.
                If Linedata.Contains("Item : Axial") Then
                    Dim mydouble As String = StringBetweenString(Linedata, "Lcom :", ", Left")
                    Dim mydoublel As Double = StringBetweenString(Linedata, ", Left :", ", right")
                    Dim mydoubler As Double = StringBetweenString(Linedata, ", right :", ", STATUS:")
                    Palgen = GetMaxWithSign(mydoublel, mydoubler)
                    iIndex_data = iIndex_data + 1
                ElseIf Linedata.Contains("Item : Bending-y") Then
                    Dim mydouble As String = StringBetweenString(Linedata, "Lcom :", ", Left")
                    Dim mydoublel As Double = StringBetweenString(Linedata, ", Left :", ", right")
                    Dim mydoubler As Double = StringBetweenString(Linedata, ", right :", ", STATUS:")
                    Myy = GetMaxWithSign(mydoublel, mydoubler)
                    iIndex_data = iIndex_data + 1
                ElseIf Linedata.Contains("Item : Bending-z") Then
                    Dim mydouble As String = StringBetweenString(Linedata, "Lcom :", ", Left")
                    Dim mydoublel As Double = StringBetweenString(Linedata, ", Left :", ", right")
                    Dim mydoubler As Double = StringBetweenString(Linedata, ", right :", ", STATUS:")
                    Mzz = GetMaxWithSign(mydoublel, mydoubler)
                    iIndex_data = iIndex_data + 1
                ElseIf Linedata.Contains("Shear-y") Then
                    Dim mydouble As String = StringBetweenString(Linedata, "Lcom :", ", Left")
                    Dim mydoublel As Double = StringBetweenString(Linedata, ", Left :", ", right")
                    Dim mydoubler As Double = StringBetweenString(Linedata, ", right :", ", STATUS:")
                    Vy = GetMaxWithSign(mydoublel, mydoubler)
                    iIndex_data = iIndex_data + 1
                ElseIf Linedata.Contains("Shear-z") Then
                    Dim mydouble As String = StringBetweenString(Linedata, "Lcom :", ", Left")
                    Dim mydoublel As Double = StringBetweenString(Linedata, ", Left :", ", right")
                    Dim mydoubler As Double = StringBetweenString(Linedata, ", right :", ", STATUS:")
                    Vz = GetMaxWithSign(mydoublel, mydoubler)
                    iIndex_data = iIndex_data + 1
                End If
            End If
            ' Every fifth item closes a full set of five values. The check runs on every line, so
            ' the set is copied again on later lines until the count moves on. pos is compared
            ' whole against posCount entries, and posCount must hold at least one entry by then.
            ' With a single entry, first and last match the same line, so the ElseIf is never
            ' reached and the end values are not set here.
            If iIndex_data > 0 And iIndex_data Mod (5) = 0 Then
                If String.Equals(pos, posCount(0).ToString()) Then
                    Palgen_1 = Palgen
                    Myy1 = Myy
                    Msz1 = Mzz
                    Vy1 = Vy
                    Vz1 = Vz
                ElseIf String.Equals(pos, posCount(posCount.Count - 1).ToString()) Then
                    Palgen_e = Palgen
                    Myy_e = Myy
                    Msz_e = Mzz
                    Vy_e = Vy
                    Vz_e = Vz
                End If
            End If
            Dim checkvbe0 As Boolean = False
            ' For a brace (firststring containing "brace" in any case), the row can be written as
            ' soon as the first item is read. At position index 0, that first state is copied to
            ' both ends while the other four values are still 0.
            If (iIndex_data = 1 And firststring.ToLower.Contains("brace")) Then
                If iIndex = 0 Then
                    Palgen_1 = Palgen
                    Myy1 = Myy
                    Msz1 = Mzz
                    Vy1 = Vy
                    Vz1 = Vz
                    Palgen_e = Palgen
                    Myy_e = Myy
                    Msz_e = Mzz
                    Vy_e = Vy
                    Vz_e = Vz

                End If
                checkvbe0 = True
            End If
            ' The sum of absolute start and end values works as a nonzero test: an all-zero result
            ' writes nothing and parsing continues.
            If (Linedata.Contains("Position Data End") Or
                    checkvbe0 = True) AndAlso
                    (Math.Abs(Palgen_1) + Math.Abs(Vy1) + Math.Abs(Vz1) + 0 + Math.Abs(Myy1) + Math.Abs(Msz1) + Math.Abs(Palgen_e) + Math.Abs(Vy_e) + Math.Abs(Vz_e) + Math.Abs(0) + Math.Abs(Myy_e) + Math.Abs(Msz_e)) <> 0 Then
                Dim elemshigh As String = "LComElem" & ElemNo
                ' The columns go element number, name, then start axial, Vy, Vz, 0, My, Mz, and
                ' the same six for the end, with the fourth slot of each set fixed at 0.
                dtELEMANALRES.Rows.Add(ElemNo, elemshigh, Palgen_1, Vy1, Vz1, 0, Myy1, Msz1, Palgen_e, Vy_e, Vz_e, 0, Myy_e, Msz_e)
                ' The new load group takes the next Id after the current maximum. Compute over an
                ' empty table gives DBNull, which CInt cannot convert, so dtLoadGroup needs at
                ' least one row.
                Dim maxid As Integer = CInt(dtLoadGroup.Compute("MAX(Id)", ""))
                dtLoadGroup.Rows.Add(maxid + 1, "LComElem" & ElemNo, "Standard", "Permanent", 1, 1, 1, 1)
                ' Leaving the loop at the first written row means later positions in Data are not
                ' read.
                Exit For
            End If
        Next
    End Function
End Class
