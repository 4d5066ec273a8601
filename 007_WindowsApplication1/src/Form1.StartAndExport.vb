Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Units, flags and counters"

    ' Set by the Unit sections (Form1.MjdSectionTables, Form1.JalnodexSectionTables) and read wherever a value is converted.
    Public LengthUnitDivider As Double
    Public LengthMultiplier As Double
    Public StructureLenMultiplier As Double
    Public EValueMultiplier As Double
    Public fyfuValueMultiplier As Double
    Public ForceMultiplier As Double
    Public UnitMassMultiplier As Double
    Public WeightMultiplier As Double
    Public DgnForceMultiplier As Double
    Public DgnLenMultiplier As Double

    Public LoadCaseName As String
    Public bFileWithSlab As Boolean
    Public iLastNodeNo As Integer
    Public bConsiderSelfWeight As Boolean
    Public bSectionNotSUpported As Boolean
    Public iCOl, iBeam, iColBrace, iBeamBrc As Integer

    ''' <summary>
    ''' Stays True while STEELDESIGNRESULT lists the first block of combinations.
    ''' </summary>
    Public UniqueComboflag As Boolean = True
    ''' <summary>Combination name to its id.</summary>
    Public LCIDtoNameList As New Dictionary(Of String, Integer)
    ''' <summary>Combination id to its name.</summary>
    Public LCNametoIDList As New Dictionary(Of Integer, String)

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Returns whichever value has the larger magnitude, with its sign: (-5, 3) gives -5.
    ''' </summary>
    Private Function GetMaxWithSign(ByVal l As Double, ByVal r As Double) As Double
        Return If(Math.Abs(r) > Math.Abs(l), r, l)
    End Function

    ''' <summary>
    ''' Maps a design code text (AISC, CSA, IS 800, AS 4100, GB, SP/SNiP, HK, SIA, EN) to the
    ''' CountryCode of OriginSettings; Eurocode (ECEN) when nothing else fits.
    ''' </summary>
    Private Function GetCountryCode(ByVal code As String) As String
        Dim c As String = AllTrim(code).ToUpper
        If c.Contains("AISC") Or c.Contains("ASTM") Or c.Contains("LRFD") Or c.Contains("ASD") Then Return "American"
        If c.Contains("CSA") Or c.StartsWith("CAN") Then Return "Canada"
        If c.StartsWith("IS") Then Return "India"
        If c.StartsWith("AS") Then Return "Australia"
        If c.StartsWith("GB") Then Return "CHN"
        If c.StartsWith("SP") Or c.Contains("SNIP") Then Return "RUS"
        If c.StartsWith("HK") Then Return "HKG"
        If c.StartsWith("SIA") Then Return "SIA"
        Return "ECEN"
    End Function

    ''' <summary>
    ''' The CODE=x value of a Gen DGN-STEEL section (EN05, AISC-LRFD16, IS800 …), mapped as in
    ''' GetCountryCode.
    ''' </summary>
    Private Function GetCountryCodeGen(ByVal code As String) As String
        Return GetCountryCode(code)
    End Function

    ''' <summary>
    ''' True for the profiles that are not symmetric about their Y axis (channel, angle).
    ''' </summary>
    Private Function MirrorYCrossSection(ByVal CSType As String) As Boolean
        Return CSType = "RolledU" Or CSType = "RolledAngle"
    End Function

    ''' <summary>
    ''' Joins two collinear segments A and B that share a node into one: the start is A's free end
    ''' and the end is B's free end. Segments with no shared node keep A's start and B's end.
    ''' </summary>
    Private Sub GetCorrectStartEndElem(ByVal aStart As Integer, ByVal aEnd As Integer, ByVal bStart As Integer, ByVal bEnd As Integer,
                                       ByVal central As Integer, ByRef StartNode As Integer, ByRef EndNode As Integer)
        Dim common As Integer = If(aStart = bStart Or aStart = bEnd, aStart, aEnd)
        If common <> bStart And common <> bEnd Then
            StartNode = aStart
            EndNode = bEnd
        Else
            StartNode = If(aStart = common, aEnd, aStart)
            EndNode = If(bStart = common, bEnd, bStart)
        End If
    End Sub

    ''' <summary>
    ''' True when the members (node pairs) form one connected group; False for none.
    ''' </summary>
    Private Function CheckConnectivity(ByVal edges As List(Of (Integer, Integer))) As Boolean
        If edges.Count = 0 Then Return False
        Dim parent As New Dictionary(Of Integer, Integer)
        Dim find As Func(Of Integer, Integer) =
            Function(n)
                If Not parent.ContainsKey(n) Then parent(n) = n
                While parent(n) <> n
                    n = parent(n)
                End While
                Return n
            End Function
        For Each edge In edges
            parent(find(edge.Item1)) = find(edge.Item2)
        Next
        Return parent.Keys.Select(Function(n) find(n)).Distinct().Count() = 1
    End Function

#End Region

#Region "Start and export"

    ''' <summary>
    ''' Takes the input file from the command line (a .mjd with its .jalnodex or .mct beside it, or
    ''' a model *.xml with its .mdgnresult), reads the model and lists its load combinations.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The input files and the XML write numbers with a decimal point, whatever the system's
        ' culture.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        EXEPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        Dim args() As String = Environment.GetCommandLineArgs()
        If TextBox1.Text = "" AndAlso args.Length > 1 Then TextBox1.Text = args(1)
        If TextBox1.Text = "" Then Return
        TextBox1.Text = Path.GetFullPath(TextBox1.Text)
        TextBox2.Text = Path.GetDirectoryName(TextBox1.Text)

        dtOriginSettings = New DataTable : dtPoint3D = New DataTable : dtNewPoint3D = New DataTable
        dtLineSegment3D = New DataTable : dtMergedLineSegment3D = New DataTable : dtPolyLine3D = New DataTable
        dtMatSteel = New DataTable : dtCrossSection = New DataTable : dtElement1D = New DataTable
        dtMember1D = New DataTable : dtConnectionPoint = New DataTable : dtELEMANALRES = New DataTable
        dtELEMANALRESMDGN = New DataTable : dtELEMANALRES1 = New DataTable : dtColumn = New DataTable
        dtColumnMerged = New DataTable : dtLoadCombimnation = New DataTable : dtLoadGroup = New DataTable
        dtLoadCase = New DataTable : dtJALNODEXLoadCase = New DataTable : dtLoadCaseIdea = New DataTable
        dtCombiInput = New DataTable
        AddColumnsToDatatable()
        dtSelectedLoadCaseIdea = dtLoadCaseIdea.Clone()
        dtSelectedLoadCombination = dtLoadCombimnation.Clone()
        axisdir = New Dictionary(Of Integer, Integer)
        LcombList = New List(Of String)

        If ReadJALNODEX(TextBox1.Text) Then
            ButtonExport.Enabled = True
            CheckBoxWorstCase.Checked = ListView1.Items.Count = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes product1.xml into the output folder with the ticked combinations (or the worst case).
    ''' </summary>
    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ButtonExport.Enabled = False
        CurrentDir = TextBox2.Text
        ImportLoads = CheckBoxImportLoads.Checked
        ConsiderWorstCase = CheckBoxWorstCase.Checked
        iUseVersion = 2
        For Each item As ListViewItem In ListView1.Items
            If item.Checked Then
                LcombList.Add(item.Text)
                For Each row As DataRow In dtLoadCombimnation.Select("LCom = '" & item.Text.Replace("'", "''") & "'")
                    dtSelectedLoadCombination.ImportRow(row)
                Next
            End If
        Next
        Select Case CountryCode
            Case "American" : strMatSteelType = "MatSteelAISC"
            Case "Canada" : strMatSteelType = "MatSteelCISC"
            Case "Australia" : strMatSteelType = "MatSteelAUS"
            Case "RUS" : strMatSteelType = "MatSteelRUS"
            Case "CHN" : strMatSteelType = "MatSteelCHN"
            Case "India" : strMatSteelType = "MatSteelIND"
            Case "HKG" : strMatSteelType = "MatSteelHKG"
            Case Else : strMatSteelType = "MatSteelEc2"
        End Select

        If GenerateIdeaXML(TextBox1.Text) Then
            ProgressBar1.Value = 100
        End If
    End Sub

#End Region

End Class
