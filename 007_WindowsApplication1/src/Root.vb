' The member load record that JSONManuallySer (Form1.vb) writes as JSON: one member with its
' forces on segments and its forces in percent on segments.

Public Class Root
    Public Property id As Integer
    Public Property name As String
    Public Property checkEquilibrium As Boolean
    Public Property percentageLoad As Boolean
    Public Property forcesOnSegments As List(Of ForcesOnSegment)
    Public Property forcesPercentageOnSegments As List(Of ForcesOnSegment)
End Class

Public Class ForcesOnSegment
    Public Property beamSegmentId As Integer
    Public Property position As Double
    Public Property n As Double
    Public Property qy As Double
    Public Property qz As Double
    Public Property mx As Double
    Public Property my As Double
    Public Property mz As Double
    Public Property absPosition As Double
    Public Property forceIn As Integer
End Class
