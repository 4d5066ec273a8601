' Turns section names and value lists into dimensions and numbers: it extracts digit runs from a
' name, looks a name up in a comma-separated sectlist.txt file, takes the most frequent value of a
' list and thins a comma-separated integer list. The lookup reads the shared fields EXEPath and
' UnitCrossSectionMultiplier, so both must hold usable values before it is called, and it returns
' its results through ByRef arguments. The other helpers depend only on their arguments, but the
' filter overloads sort the collection they are given.
Imports System.IO
Imports System.Runtime.InteropServices
Imports UnitsNet
Imports UnitsNet.Units
Imports IdeaRS.OpenModel.Geometry2D
Imports IdeaStatiCa.Import.DBModel
Imports System.ServiceModel
Imports System.Text
Imports IdeaRS.OpenModel
Imports IdeaStatiCa.Plugin

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Folder that GetCorrectDimensionfromDB reads sectlist.txt from.
    ''' </summary>
    Public EXEPath As String
    ''' <summary>
    ''' Divisor applied to every dimension read from sectlist.txt, e.g. 200 with a multiplier of
    ''' 1000 gives 0.2.
    ''' </summary>
    Public UnitCrossSectionMultiplier As Double

    ''' <summary>
    ''' Returns the digit runs of str joined by single commas, with no leading or trailing comma, so
    ''' "HEA 200x10" gives "200,10".
    ''' </summary>
    Private Function GetListOfDecimals(str As String) As String
        Dim result As New List(Of Decimal)
        Dim tempNumber As Integer
        Dim read As Boolean = False
        Dim stream As String = ""
        ' Search for numbers in text.
        For i As Integer = 0 To str.Length - 1
            If IsNumeric(str.Chars(i)) Or str(i) = "." Or str(i) = "+" Or str(i) = "-" Then
                If read Then
                    If Integer.TryParse(str(i), tempNumber) Or str(i) = "." Then
                        stream += str(i)
                    ElseIf str(i) = "+" Or str(i) = "-" Then
                        stream += str(i)
                    Else
                        read = False
                        result.Add(Decimal.Parse(stream))
                        stream = ""
                    End If
                Else
                    ' The first numeric-type character is kept only if it is a digit, so a leading
                    ' sign or point is lost; after that, '.', '+' and '-' stay inside the runs.
                    read = True
                    If Integer.TryParse(str(i), tempNumber) Then
                        stream += str(i)
                    End If
                End If
            Else
                ' A non-numeric character adds a comma only after some digits and only once per
                ' gap, which collapses a separator such as " x " into one comma.
                If stream = "" OrElse stream.Last = "," Then
                Else
                    stream += ","
                End If
            End If
        Next
        If stream <> "" AndAlso stream.Last = "," Then
            stream = stream.Remove(stream.LastIndexOf(","))
        End If
        Return stream

    End Function
    ''' <summary>
    ''' Writes the matched section's dimensions through the ByRef arguments; they keep their
    ''' passed-in values when no line matches, and the result is True either way.
    ''' </summary>
    Private Function GetCorrectDimensionfromDB(Name As String, ByRef B As Double, ByRef D As Double, Optional ByRef tf As Double = 0, Optional ByRef tw As Double = 0, Optional ByRef r2 As Double = 0) As Boolean


        Dim NameToSearch As String
        ' "Custom(IPE200)" is searched as "IPE200", the text after the first "(" with trailing ")"
        ' removed.
        If Name.Contains("(") And Name.Contains(")") Then
            NameToSearch = Name.Split("(")(1).TrimEnd(")")
        Else
            NameToSearch = Name
        End If


        Dim readText As String() = File.ReadAllLines(EXEPath + Path.DirectorySeparatorChar + "sectlist.txt")
        For Each line In readText

            ' Lines containing "**" are skipped. Each matching line overwrites the outputs, so the
            ' last match wins, unless a line's name equals the searched name, which ends the search.
            If Not line.Contains("**") AndAlso (line.Contains(NameToSearch) Or RemoveWhitespace(line.ToLower).Contains(NameToSearch.ToLower)) Then
                Dim line_Array() As String = line.Split(",")
                ' Field 1 is B, 2 is D, 3 is tw and 4 is tf (the reverse of the parameter order);
                ' the last field is r2 only when it comes after field 4.
                ' "IPE200,100,200,5.6,8.5,12" with multiplier 1000 gives B 0.1, D 0.2, tw 0.0056,
                ' tf 0.0085 and r2 0.012.
                For i = 1 To line_Array.Length - 1
                    If i = 1 Then

                        B = line_Array(i).ToString / UnitCrossSectionMultiplier
                    ElseIf i = 2 Then
                        D = line_Array(i).ToString / UnitCrossSectionMultiplier
                    ElseIf i = 3 Then
                        tw = line_Array(i).ToString / UnitCrossSectionMultiplier
                    ElseIf i = 4 Then
                        tf = line_Array(i).ToString / UnitCrossSectionMultiplier
                    ElseIf i = line_Array.Length - 1 Then
                        r2 = line_Array(i).ToString / UnitCrossSectionMultiplier
                    End If
                Next
                ' An exact match, ignoring case and whitespace, stops the scan so that a later
                ' line that only contains the name cannot overwrite it.
                If RemoveWhitespace(line_Array(0).ToLower) = RemoveWhitespace(NameToSearch.ToLower) Then Exit For
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sorts the caller's array in place and returns its most frequent value; only a strictly
    ''' larger count replaces the answer, so on a tie the smallest value wins, e.g. {3,1,3,1,2}
    ''' gives 1. The array must not be empty.
    ''' </summary>
    Public Shared Function filter(ByVal RepeatedVals() As Integer) As Integer
        Array.Sort(RepeatedVals)
        Dim occurred, prevVal, answer As Double
        Dim occurs, maxOccurs As Integer
        Dim counter As Integer
        prevVal = RepeatedVals(0)
        For counter = 0 To RepeatedVals.Count - 1
            occurred = RepeatedVals(counter)
            If occurred = prevVal Then
                occurs = occurs + 1
            Else
                If occurs > maxOccurs Then
                    answer = prevVal : maxOccurs = occurs
                End If
                occurs = 1 : prevVal = occurred
            End If
        Next
        If occurs > maxOccurs Then
            answer = prevVal : maxOccurs = occurs
        End If
        Return answer
    End Function
    ''' <summary>
    ''' Same search for an ArrayList, also sorted in place; its elements must be comparable with
    ''' each other and convertible to Double.
    ''' </summary>
    Public Shared Function filter(ByVal RepeatedVals As ArrayList) As Integer
        RepeatedVals.Sort()
        Dim occurred, prevVal, answer As Double
        Dim occurs, maxOccurs As Integer
        Dim counter As Integer
        prevVal = RepeatedVals(0)
        For counter = 0 To RepeatedVals.Count - 1
            occurred = RepeatedVals(counter)
            If occurred = prevVal Then
                occurs = occurs + 1
            Else
                If occurs > maxOccurs Then
                    answer = prevVal : maxOccurs = occurs
                End If
                occurs = 1 : prevVal = occurred
            End If
        Next
        If occurs > maxOccurs Then
            answer = prevVal : maxOccurs = occurs
        End If
        Return answer
    End Function

    ''' <summary>
    ''' Keeps the first occurrence of each token, then drops every value first seen at an interior
    ''' position, so "10,20,30" gives "10,30" and "10,20,30,10" gives "10".
    ''' </summary>
    Function RemoveDuplicates(ByVal items As String) As String
        Dim noDupes As New Text.StringBuilder
        Dim myhelp As Array
        Dim sections As New List(Of Integer)
        myhelp = Split(items, ",")
        For i As Integer = 0 To myhelp.Length - 1
            ' Wrapping both sides in commas matches whole tokens, so "2" is not found inside "20".
            If ("," & noDupes.ToString).IndexOf("," & myhelp(i).ToString & ",") = -1 Then
                If i > 0 And i < myhelp.Length - 1 Then
                    sections.Add(CInt(myhelp(i)))
                End If
                noDupes.Append(myhelp(i).ToString & ",")
            End If
        Next

        Dim Str As String = noDupes.ToString.Substring(0, noDupes.ToString.LastIndexOf(","))

        Dim goodItems As New List(Of Integer)
        Dim itemArray As Array = Str.Split(",")
        For Each s As Integer In itemArray
            goodItems.Add(s)
        Next


        ' One Remove per value is enough because goodItems holds each value once.
        For Each val As Integer In sections
            goodItems.Remove(val)
        Next
        Return String.Join(",", goodItems)
    End Function


End Class
