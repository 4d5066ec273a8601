' Lists every way to choose pick of pickFrom zero-based indices, with or without repetition, as
' ascending index arrays in lexicographic order. The constructor checks and stores the sizes,
' LongCount computes the total, and the iterator advances one array like an odometer.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq

Public Class Combinations
    Implements IReadOnlyCollection(Of Integer())

    Private choose As Integer, total As Integer, repetition As Boolean

    Public Sub New(pick As Integer, pickFrom As Integer, allowRepetition As Boolean)

        If pick <= 0 Then Throw New ArgumentException("Number of items to pick must be a positive integer", "pick")

        If pickFrom <= 0 Then Throw New ArgumentException("Number of items to pick from must be a positive integer", "pickFrom")

        If Not (allowRepetition) And pick > pickFrom Then Throw New ArgumentException("Number of items to pick must not exceed the number of items to pick from", "pick")

        Me.repetition = allowRepetition
        Me.choose = pick
        Me.total = pickFrom

    End Sub

    Public ReadOnly Property LongCount() As Long

        Get

            Dim result As Long = 1
            ' Gives C(total, choose), or C(total+choose-1, choose) with repetition; each step
            ' leaves C(choose+index, index), so the division is exact: 2 of 4 gives 3, then 6.
            For index As Long = 1 To total - (If(repetition, 1, choose))
                result *= choose + index
                result \= index
            Next index
            Return result

        End Get

    End Property

    Public ReadOnly Property Count() As Integer Implements IReadOnlyCollection(Of Integer()).Count
        Get
            ' CInt throws OverflowException above Integer.MaxValue.
            Return CInt(LongCount)
        End Get
    End Property

    Public Iterator Function GetEnumerator() As IEnumerator(Of Integer()) Implements IEnumerable(Of Integer()).GetEnumerator

        Dim indices(choose - 1) As Integer
        Dim rightEdgeIndex As Integer

        If Not repetition Then
            indices = Enumerable.Range(0, choose).ToArray()
        End If

        rightEdgeIndex = choose - 1

        Do

            ' The same array is yielded each time and then changed, so callers keeping results
            ' must copy them.
            Yield indices

            If indices(0) = total - (If(repetition, 1, choose)) Then Exit Do
            Dim clockIndex As Integer = rightEdgeIndex

            ' Finds the rightmost position below its maximum (total-choose+position, or total-1
            ' with repetition): [0,3] of 4 moves to position 0.
            Do While indices(rightEdgeIndex) = total - (If(repetition, 1, choose - rightEdgeIndex))
                rightEdgeIndex -= 1
            Loop

            indices(rightEdgeIndex) += 1

            ' Later positions restart one above their left neighbour, or equal with repetition,
            ' giving [1,2].
            If rightEdgeIndex <> clockIndex Then

                Do

                    rightEdgeIndex += 1
                    indices(rightEdgeIndex) = indices(rightEdgeIndex - 1) + (If(repetition, 0, 1))
                Loop While rightEdgeIndex <> choose - 1
            End If
        Loop

    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

End Class
