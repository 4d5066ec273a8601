' Drives the export of data read from a given path into an XML file, keeping its working data in
' form-level DataTables that several methods fill and read. AddColumnsToDatatable gives every
' table its typed schema on first use and empties the rows on later runs, so it has to run before
' rows are added to them. GenerateIdeaXML runs the export in a fixed order: ReadMDGNRESULT,
' CompileXMLData, then two writer passes into product1.xml under CurrentDir, with bIsGenFile
' choosing the writer pair and ProgressBar1 showing each stage. Smaller helpers format a Root
' object as JSON text, make random four-character names, and pull a number out of size or section
' text.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.ExceptionServices.FirstChanceExceptionEventArgs
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography

Imports Newtonsoft.Json
Imports System.Security.Policy

Partial Public Class Form1
    Inherits Form

#Region "Properties"

    ''' <summary>
    ''' Folder that GenerateIdeaXML creates product1.xml in; the file name is appended with its own
    ''' backslash separator.
    ''' </summary>
    Public CurrentDir As String
    Public CountryCode As String

    ''' <summary>
    ''' Every DataTable field below is shared across the form's methods and gets its columns in
    ''' AddColumnsToDatatable; a later call there keeps each schema and only drops the rows.
    ''' </summary>
    Public dtOriginSettings As DataTable
    Public dtPoint3D As DataTable
    Public dtNewPoint3D As DataTable
    Public dtLineSegment3D As DataTable
    Public dtMergedLineSegment3D As DataTable
    Public dtPolyLine3D As DataTable
    Public dtMatSteel As DataTable
    Public dtCrossSection As DataTable
    Public dtElement1D As DataTable

    Public dtMember1D As DataTable

    Public dtConnectionPoint As DataTable
    Public dtELEMANALRES As DataTable

    Public dtELEMANALRESMDGN As DataTable
    Public dtELEMANALRES1 As DataTable

    Public dtColumn As DataTable
    Public dtColumnMerged As DataTable

    Public dtLoadCombimnation As DataTable
    Public dtLoadGroup As DataTable
    Public dtLoadCase As DataTable
    Public dtJALNODEXLoadCase As DataTable
    Public dtLoadCaseIdea As DataTable

    Public dtCombiInput As DataTable

    Public ElemNo As Integer
    ''' <summary>
    ''' Chooses the writer pair in GenerateIdeaXML: False uses WriteFinalXML and WriteFinalXMLR,
    ''' True uses the _MJD variants. Both passes read the flag separately, so it has to stay the
    ''' same between them.
    ''' </summary>
    Public bIsGenFile As Boolean

    ''' <summary>
    ''' GenerateIdeaXML sets this bar to 15, 30, 50, 70 and 80 as its stages go by.
    ''' </summary>
    Friend WithEvents ProgressBar1 As ProgressBar

#End Region

#Region "Functions"

    ''' <summary>
    ''' Builds a one-element JSON array from a Root by filling a fixed template with String.Format;
    ''' doubled braces are the Format escape for literal JSON braces. Each of forcesOnSegments and
    ''' forcesPercentageOnSegments must hold at least two items, otherwise the index access throws,
    ''' and items past the second are left out of the text.
    ''' </summary>
    Private Function JSONManuallySer(ByRef responseMessage As Root) As String
        ' Placeholder numbering: 0 to 3 take the header fields, 4 to 13 and 14 to 23 the two force
        ' entries, 24 to 33 and 34 to 43 the two percentage entries, ten fields each in the same
        ' order as the argument list below.
        Dim s As String =
                "[
  {{
    ""id"": {0},
    ""name"": ""{1}"",
    ""checkEquilibrium"": {2},
    ""percentageLoad"": {3},
    ""forcesOnSegments"": [
      {{
        ""beamSegmentId"": {4},
        ""position"": {5},
        ""n"": {6},
        ""qy"": {7},
        ""qz"": {8},
        ""mx"": {9},
        ""my"": {10},
        ""mz"": {11},
        ""absPosition"": {12},
        ""forceIn"": {13}
      }},
      {{
        ""beamSegmentId"": {14},
        ""position"": {15},
        ""n"": {16},
        ""qy"": {17},
        ""qz"": {18},
        ""mx"": {19},
        ""my"": {20},
        ""mz"": {21},
        ""absPosition"": {22},
        ""forceIn"": {23}
      }}
    ],
    ""forcesPercentageOnSegments"": [
      {{
        ""beamSegmentId"": {24},
        ""position"": {25},
        ""n"": {26},
        ""qy"": {27},
        ""qz"": {28},
        ""mx"": {29},
        ""my"": {30},
        ""mz"": {31},
        ""absPosition"": {32},
        ""forceIn"": {33}
      }},
      {{
        ""beamSegmentId"": {34},
        ""position"": {35},
        ""n"": {36},
        ""qy"": {37},
        ""qz"": {38},
        ""mx"": {39},
        ""my"": {40},
        ""mz"": {41},
        ""absPosition"": {42},
        ""forceIn"": {43}
      }}
    ]
  }}
]"

        For Each segment As ForcesOnSegment In responseMessage.forcesOnSegments
        Next

        ' InvariantCulture keeps a dot as the decimal separator on any machine locale, so 12.5 is
        ' never written as 12,5, which JSON would reject. Forces, moments and absPosition are
        ' rounded to one decimal with Math.Round's default banker's rounding, e.g. 3.14159 becomes
        ' 3.1 and 0.25 becomes 0.2, while position and forceIn go in unrounded. ToLower turns
        ' Boolean text such as True into the JSON literal true.
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, s,
                             responseMessage.id,
                             responseMessage.name,
                             responseMessage.checkEquilibrium.ToString.ToLower,
                             responseMessage.percentageLoad.ToString.ToLower,
                             responseMessage.forcesOnSegments(0).beamSegmentId,
                             responseMessage.forcesOnSegments(0).position,
                             Math.Round(responseMessage.forcesOnSegments(0).n, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).qy, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).qz, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).mx, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).my, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).mz, 1),
                             Math.Round(responseMessage.forcesOnSegments(0).absPosition, 1),
                             responseMessage.forcesOnSegments(0).forceIn,
                             responseMessage.forcesOnSegments(1).beamSegmentId,
                             responseMessage.forcesOnSegments(1).position,
                             Math.Round(responseMessage.forcesOnSegments(1).n, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).qy, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).qz, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).mx, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).my, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).mz, 1),
                             Math.Round(responseMessage.forcesOnSegments(1).absPosition, 1),
                             responseMessage.forcesOnSegments(1).forceIn,
                             responseMessage.forcesPercentageOnSegments(0).beamSegmentId,
                             responseMessage.forcesPercentageOnSegments(0).position,
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).n, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).qy, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).qz, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).mx, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).my, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).mz, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(0).absPosition, 1),
                             responseMessage.forcesPercentageOnSegments(0).forceIn,
                             responseMessage.forcesPercentageOnSegments(1).beamSegmentId,
                             responseMessage.forcesPercentageOnSegments(1).position,
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).n, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).qy, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).qz, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).mx, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).my, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).mz, 1),
                             Math.Round(responseMessage.forcesPercentageOnSegments(1).absPosition, 1),
                             responseMessage.forcesPercentageOnSegments(1).forceIn).ToString()

    End Function

    ''' <summary>
    ''' Each of the four characters is picked independently and uniformly from the 62 in chars,
    ''' giving 62^4 = 14,776,336 possible names; the same name can come up twice and nothing here
    ''' checks for that.
    ''' </summary>
    Public Function GenerateRandomName() As String
        ' Chuỗi chứa các ký tự A-Z, a-z và 0-9
        Dim chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        ' Enumerable.Repeat yields the chars string four times and each copy is mapped to the
        ' character at a random index from 0 to 61, since Next excludes its upper bound s.Length,
        ' so the result always has length four.
        Dim randomGen As New Random()

        ' Chọn ngẫu nhiên 4 ký tự từ chuỗi chars
        Dim result As New String(Enumerable.Repeat(chars, 4).Select(Function(s) s(randomGen.Next(s.Length))).ToArray())
        Return result
    End Function

    ''' <summary>
    ''' Runs the export stages in a fixed order and gives True on success or False when
    ''' CompileXMLData fails. It is declared without a return type, so the caller gets an Object
    ''' holding that Boolean.
    ''' </summary>
    Private Function GenerateIdeaXML(ByVal Path As String)

        ' Refresh forces an immediate repaint so the bar shows progress while the long steps below
        ' still hold the thread.
        ProgressBar1.Value = 15
        ProgressBar1.Refresh()
        ' ReadMDGNRESULT gets the caller's path first, CompileXMLData runs only after it, and the
        ' same path is passed on to both writer passes.
        ReadMDGNRESULT(Path)

        ProgressBar1.Value = 30
        ProgressBar1.Refresh()

        ' When compiling fails, the method returns before product1.xml is opened and the progress
        ' bar stays at 30.
        If CompileXMLData() = False Then
            Return False
        End If

        ' The file is created, or an existing product1.xml overwritten, only after compiling
        ' succeeded; Encoding.Unicode writes UTF-16 text, and this one writer instance is handed
        ' to both passes below.
        Dim xmlwriter As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(CurrentDir & "\product1.xml", System.Text.Encoding.Unicode)

        ProgressBar1.Value = 50
        ProgressBar1.Refresh()

        ' The first pass writes through xmlwriter before the second pass continues on the same
        ' writer, so the order of these two blocks sets the order of content in the file.
        If bIsGenFile = False Then
            WriteFinalXML(xmlwriter, Path)
        Else
            WriteFinalXML_MJD(xmlwriter, Path)
        End If

        ProgressBar1.Value = 70
        ProgressBar1.Refresh()

        ' This pass adds to what the first pass already wrote rather than starting a new file.
        If bIsGenFile = False Then
            WriteFinalXMLR(xmlwriter, Path)
        Else
            WriteFinalXMLR_MJD(xmlwriter, Path)
        End If

        ProgressBar1.Value = 80
        ProgressBar1.Refresh()

        Return True
    End Function

    ''' <summary>
    ''' Prepares every shared DataTable field for a new run: a table with no columns gets its full
    ''' typed schema, and a table that already has columns only loses its rows, so schemas are built
    ''' once and later runs start empty. The test looks only at Columns.Count, so a table that
    ''' already carries other columns is cleared but not given these. Each table must already be
    ''' instantiated, and the method always returns True.
    ''' </summary>
    Private Function AddColumnsToDatatable()

        ' Every setting, the creation date included, is stored as String.
        If dtOriginSettings.Columns.Count = 0 Then
            dtOriginSettings.Columns.Add("ProjectName", GetType(String))
            dtOriginSettings.Columns.Add("ProjectDescription", GetType(String))
            dtOriginSettings.Columns.Add("Author", GetType(String))
            dtOriginSettings.Columns.Add("DateOfCreate", GetType(String))
            dtOriginSettings.Columns.Add("CrossSectionConversionTable", GetType(String))
            dtOriginSettings.Columns.Add("CountryCode", GetType(String))
        Else
            dtOriginSettings.Rows.Clear()
        End If

        If dtPoint3D.Columns.Count = 0 Then
            dtPoint3D.Columns.Add("Id", GetType(Integer))
            dtPoint3D.Columns.Add("Name", GetType(String))
            dtPoint3D.Columns.Add("X", GetType(Double))
            dtPoint3D.Columns.Add("Y", GetType(Double))
            dtPoint3D.Columns.Add("Z", GetType(Double))
            dtPoint3D.Columns.Add("Floor", GetType(Integer))
        Else
            dtPoint3D.Rows.Clear()
        End If

        If dtNewPoint3D.Columns.Count = 0 Then
            dtNewPoint3D.Columns.Add("Id", GetType(Integer))
            dtNewPoint3D.Columns.Add("Name", GetType(String))
            dtNewPoint3D.Columns.Add("X", GetType(Double))
            dtNewPoint3D.Columns.Add("Y", GetType(Double))
            dtNewPoint3D.Columns.Add("Z", GetType(Double))
            dtNewPoint3D.Columns.Add("OldId", GetType(Integer))
        Else
            dtNewPoint3D.Rows.Clear()
        End If

        ' dtLineSegment3D and dtMergedLineSegment3D share their first seven columns in the same
        ' order; the merged table replaces RemoveNode with ConnectionPoint, IsContinuous as
        ' Integer, IsBearing as String and NameStr.
        If dtLineSegment3D.Columns.Count = 0 Then
            dtLineSegment3D.Columns.Add("Id", GetType(Integer))
            dtLineSegment3D.Columns.Add("StartPointTypeName", GetType(String))
            dtLineSegment3D.Columns.Add("StartPointID", GetType(Integer))
            dtLineSegment3D.Columns.Add("EndPointTypeName", GetType(String))
            dtLineSegment3D.Columns.Add("EndPointID", GetType(Integer))
            dtLineSegment3D.Columns.Add("Section", GetType(Integer))
            dtLineSegment3D.Columns.Add("Angle", GetType(Double))
            dtLineSegment3D.Columns.Add("RemoveNode", GetType(Integer))
        Else
            dtLineSegment3D.Rows.Clear()
        End If

        If dtMergedLineSegment3D.Columns.Count = 0 Then
            dtMergedLineSegment3D.Columns.Add("Id", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("StartPointTypeName", GetType(String))
            dtMergedLineSegment3D.Columns.Add("StartPointID", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("EndPointTypeName", GetType(String))
            dtMergedLineSegment3D.Columns.Add("EndPointID", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("Section", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("Angle", GetType(Double))
            dtMergedLineSegment3D.Columns.Add("ConnectionPoint", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("IsContinuous", GetType(Integer))
            dtMergedLineSegment3D.Columns.Add("IsBearing", GetType(String))
            dtMergedLineSegment3D.Columns.Add("NameStr", GetType(String))
        Else
            dtMergedLineSegment3D.Rows.Clear()
        End If

        ' Each end of a row refers to another element by a type name plus an Integer ID, the same
        ' pairing dtLineSegment3D uses for its start and end points.
        If dtPolyLine3D.Columns.Count = 0 Then
            dtPolyLine3D.Columns.Add("Id", GetType(Integer))
            dtPolyLine3D.Columns.Add("ReferenceElementStartTypeName", GetType(String))
            dtPolyLine3D.Columns.Add("ReferenceElementStartID", GetType(Integer))
            dtPolyLine3D.Columns.Add("ReferenceElementEndTypeName", GetType(String))
            dtPolyLine3D.Columns.Add("ReferenceElementEndID", GetType(Integer))
        Else
            dtPolyLine3D.Rows.Clear()
        End If

        ' E, G and UnitMass are String columns while Poisson, fy and fu are Double, so those three
        ' keep whatever text is stored; ThermalExpansion is a Long column and holds whole numbers
        ' only.
        If dtMatSteel.Columns.Count = 0 Then
            dtMatSteel.Columns.Add("Id", GetType(Integer))
            dtMatSteel.Columns.Add("Name", GetType(String))
            dtMatSteel.Columns.Add("E", GetType(String))
            dtMatSteel.Columns.Add("G", GetType(String))
            dtMatSteel.Columns.Add("Poisson", GetType(Double))
            dtMatSteel.Columns.Add("UnitMass", GetType(String))
            dtMatSteel.Columns.Add("SpecificHeat", GetType(Double))
            dtMatSteel.Columns.Add("ThermalExpansion", GetType(Long))
            dtMatSteel.Columns.Add("ThermalConductivity", GetType(Integer))
            dtMatSteel.Columns.Add("IsDefaultMaterial", GetType(Boolean))
            dtMatSteel.Columns.Add("OrderInCode", GetType(Integer))
            dtMatSteel.Columns.Add("fy", GetType(Double))
            dtMatSteel.Columns.Add("fu", GetType(Double))
            dtMatSteel.Columns.Add("fy40", GetType(Double))
            dtMatSteel.Columns.Add("fu40", GetType(Double))
            dtMatSteel.Columns.Add("DiagramType", GetType(String))
        Else
            dtMatSteel.Rows.Clear()
        End If

        ' The geometry columns B, D, tf, tw, rw and C are Double; MaterialID is an Integer column
        ' kept next to the MaterialName text.
        If dtCrossSection.Columns.Count = 0 Then
            dtCrossSection.Columns.Add("Id", GetType(Integer))
            dtCrossSection.Columns.Add("Name", GetType(String))
            dtCrossSection.Columns.Add("CrossSectionRotation", GetType(Double))
            dtCrossSection.Columns.Add("CrossSectionType", GetType(String))
            dtCrossSection.Columns.Add("MaterialName", GetType(String))
            dtCrossSection.Columns.Add("MaterialID", GetType(Integer))
            dtCrossSection.Columns.Add("B", GetType(Double))
            dtCrossSection.Columns.Add("D", GetType(Double))
            dtCrossSection.Columns.Add("tf", GetType(Double))
            dtCrossSection.Columns.Add("tw", GetType(Double))
            dtCrossSection.Columns.Add("rw", GetType(Double))
            dtCrossSection.Columns.Add("C", GetType(Double))
        Else
            dtCrossSection.Rows.Clear()
        End If
        If dtElement1D.Columns.Count = 0 Then
            dtElement1D.Columns.Add("Id", GetType(Integer))
            dtElement1D.Columns.Add("Name", GetType(String))
            dtElement1D.Columns.Add("CrossSectionBeginID", GetType(Integer))
            dtElement1D.Columns.Add("CrossSectionEndID", GetType(Integer))
            dtElement1D.Columns.Add("SegmentID", GetType(Integer))
            dtElement1D.Columns.Add("RotationRx", GetType(Double))
            dtElement1D.Columns.Add("Type", GetType(Double))
        Else
            dtElement1D.Rows.Clear()
        End If

        If dtMember1D.Columns.Count = 0 Then
            dtMember1D.Columns.Add("Id", GetType(Integer))
            dtMember1D.Columns.Add("Name", GetType(String))
            dtMember1D.Columns.Add("Namengen", GetType(String))
            dtMember1D.Columns.Add("NameOrig", GetType(String))
        Else
            dtMember1D.Rows.Clear()
        End If

        ' GammaQ, Dzeta, GammaGInf and GammaGSup are Double columns, while Relation, GroupType and
        ' ShortForm hold text.
        If dtLoadGroup.Columns.Count = 0 Then
            dtLoadGroup.Columns.Add("Id", GetType(Integer))
            dtLoadGroup.Columns.Add("Name", GetType(String))
            dtLoadGroup.Columns.Add("Relation", GetType(String))
            dtLoadGroup.Columns.Add("GroupType", GetType(String))
            dtLoadGroup.Columns.Add("GammaQ", GetType(Double))
            dtLoadGroup.Columns.Add("Dzeta", GetType(Double))
            dtLoadGroup.Columns.Add("GammaGInf", GetType(Double))
            dtLoadGroup.Columns.Add("GammaGSup", GetType(Double))
            dtLoadGroup.Columns.Add("ShortForm", GetType(String))
        Else
            dtLoadGroup.Rows.Clear()
        End If

        ' LoadMultiplier and LoadMultiplierWithLcaseID are String columns, so multipliers are kept
        ' as text rather than numbers.
        If dtLoadCase.Columns.Count = 0 Then
            dtLoadCase.Columns.Add("Id", GetType(Integer))
            dtLoadCase.Columns.Add("Name", GetType(String))
            dtLoadCase.Columns.Add("LoadMultiplier", GetType(String))
            dtLoadCase.Columns.Add("Description", GetType(String))
            dtLoadCase.Columns.Add("LoadMultiplierWithLcaseID", GetType(String))
            dtLoadCase.Columns.Add("STLDCASEName", GetType(String))
            dtLoadCase.Columns.Add("STLDCASEID", GetType(Integer))
        Else
            dtLoadCase.Rows.Clear()
        End If

        ' A row links to a load group by LoadGroupTypeName plus an Integer LoadGroupID, the same
        ' name-plus-id pairing the segment and polyline tables use.
        If dtLoadCaseIdea.Columns.Count = 0 Then
            dtLoadCaseIdea.Columns.Add("Id", GetType(Integer))
            dtLoadCaseIdea.Columns.Add("Name", GetType(String))
            dtLoadCaseIdea.Columns.Add("LoadType", GetType(String))
            dtLoadCaseIdea.Columns.Add("Type", GetType(String))
            dtLoadCaseIdea.Columns.Add("Variable", GetType(String))
            dtLoadCaseIdea.Columns.Add("LoadGroupTypeName", GetType(String))
            dtLoadCaseIdea.Columns.Add("LoadGroupID", GetType(Integer))
        Else
            dtLoadCaseIdea.Rows.Clear()
        End If

        If dtJALNODEXLoadCase.Columns.Count = 0 Then
            dtJALNODEXLoadCase.Columns.Add("Id", GetType(Integer))
            dtJALNODEXLoadCase.Columns.Add("Name", GetType(String))
            dtJALNODEXLoadCase.Columns.Add("ShortForm", GetType(String))
        Else
            dtJALNODEXLoadCase.Rows.Clear()
        End If

        ' CombiItemCoeff is a String column, like the load-case multipliers, while CombiItemId and
        ' CombiItemLoadCaseID are Integer.
        If dtCombiInput.Columns.Count = 0 Then
            dtCombiInput.Columns.Add("Id", GetType(Integer))
            dtCombiInput.Columns.Add("Name", GetType(String))
            dtCombiInput.Columns.Add("CombiItemId", GetType(Integer))
            dtCombiInput.Columns.Add("CombiItemLoadCase", GetType(String))
            dtCombiInput.Columns.Add("CombiItemLoadCaseID", GetType(Integer))
            dtCombiInput.Columns.Add("CombiItemCoeff", GetType(String))
            dtCombiInput.Columns.Add("Description", GetType(String))
            dtCombiInput.Columns.Add("TypeCombiEC", GetType(String))
            dtCombiInput.Columns.Add("TypeCalculationCombi", GetType(String))
        Else
            dtCombiInput.Rows.Clear()
        End If


        ' ConnectedMemberIsCont is the only Boolean column here; the node and the connected member
        ' are each given as a type name plus an Integer id.
        If dtConnectionPoint.Columns.Count = 0 Then
            dtConnectionPoint.Columns.Add("Id", GetType(Integer))
            dtConnectionPoint.Columns.Add("Name", GetType(String))
            dtConnectionPoint.Columns.Add("NodeTypeName", GetType(String))
            dtConnectionPoint.Columns.Add("NodeTypeId", GetType(Integer))
            dtConnectionPoint.Columns.Add("ConnectedMemberTypeName", GetType(String))
            dtConnectionPoint.Columns.Add("ConnectedMemberTypeId", GetType(Integer))
            dtConnectionPoint.Columns.Add("ConnectedMemberIsCont", GetType(Boolean))

        Else
            dtConnectionPoint.Rows.Clear()
        End If

        ' Six I-suffixed and six J-suffixed force and moment columns come first, all Double,
        ' followed by UnqID, SumForces, MajLoad, GroupID, LcomID and Counter.
        If dtELEMANALRES.Columns.Count = 0 Then
            dtELEMANALRES.Columns.Add("ElemId", GetType(Integer))
            dtELEMANALRES.Columns.Add("LcomName", GetType(String))
            dtELEMANALRES.Columns.Add("FxI", GetType(Double))
            dtELEMANALRES.Columns.Add("FyI", GetType(Double))
            dtELEMANALRES.Columns.Add("FzI", GetType(Double))
            dtELEMANALRES.Columns.Add("MxI", GetType(Double))
            dtELEMANALRES.Columns.Add("MyI", GetType(Double))
            dtELEMANALRES.Columns.Add("MzI", GetType(Double))
            dtELEMANALRES.Columns.Add("FxJ", GetType(Double))
            dtELEMANALRES.Columns.Add("FyJ", GetType(Double))
            dtELEMANALRES.Columns.Add("FzJ", GetType(Double))
            dtELEMANALRES.Columns.Add("MxJ", GetType(Double))
            dtELEMANALRES.Columns.Add("MyJ", GetType(Double))
            dtELEMANALRES.Columns.Add("MzJ", GetType(Double))
            dtELEMANALRES.Columns.Add("UnqID", GetType(Integer))
            dtELEMANALRES.Columns.Add("SumForces", GetType(Double))
            dtELEMANALRES.Columns.Add("MajLoad", GetType(String))
            dtELEMANALRES.Columns.Add("GroupID", GetType(Integer))
            dtELEMANALRES.Columns.Add("LcomID", GetType(Integer))
            dtELEMANALRES.Columns.Add("Counter", GetType(Integer))
        Else
            dtELEMANALRES.Rows.Clear()
        End If

        ' dtELEMANALRES1 and dtELEMANALRESMDGN share their first eleven columns in the same order,
        ' ElemId through Mz; this table adds IsBeamCol as String and IsPosNearCen as Boolean.
        If dtELEMANALRES1.Columns.Count = 0 Then
            dtELEMANALRES1.Columns.Add("ElemId", GetType(Integer))
            dtELEMANALRES1.Columns.Add("LcomID", GetType(Integer))
            dtELEMANALRES1.Columns.Add("ResultPos", GetType(Integer))
            dtELEMANALRES1.Columns.Add("UnqID", GetType(Integer))
            dtELEMANALRES1.Columns.Add("GroupID", GetType(Integer))
            dtELEMANALRES1.Columns.Add("Fx", GetType(Double))
            dtELEMANALRES1.Columns.Add("Fy", GetType(Double))
            dtELEMANALRES1.Columns.Add("Fz", GetType(Double))
            dtELEMANALRES1.Columns.Add("Mx", GetType(Double))
            dtELEMANALRES1.Columns.Add("My", GetType(Double))
            dtELEMANALRES1.Columns.Add("Mz", GetType(Double))
            dtELEMANALRES1.Columns.Add("IsBeamCol", GetType(String))
            dtELEMANALRES1.Columns.Add("IsPosNearCen", GetType(Boolean))
        Else
            dtELEMANALRES1.Rows.Clear()
        End If

        If dtELEMANALRESMDGN.Columns.Count = 0 Then
            dtELEMANALRESMDGN.Columns.Add("ElemId", GetType(Integer))
            dtELEMANALRESMDGN.Columns.Add("LcomID", GetType(Integer))
            dtELEMANALRESMDGN.Columns.Add("ResultPos", GetType(Integer))
            dtELEMANALRESMDGN.Columns.Add("UnqID", GetType(Integer))
            dtELEMANALRESMDGN.Columns.Add("GroupID", GetType(Integer))
            dtELEMANALRESMDGN.Columns.Add("Fx", GetType(Double))
            dtELEMANALRESMDGN.Columns.Add("Fy", GetType(Double))
            dtELEMANALRESMDGN.Columns.Add("Fz", GetType(Double))
            dtELEMANALRESMDGN.Columns.Add("Mx", GetType(Double))
            dtELEMANALRESMDGN.Columns.Add("My", GetType(Double))
            dtELEMANALRESMDGN.Columns.Add("Mz", GetType(Double))

        Else
            dtELEMANALRESMDGN.Rows.Clear()
        End If

        ' Nineteen columns; start and end coordinates are kept as separate Double columns StrtX to
        ' StrtZ and EndX to EndY to EndZ rather than as point ids.
        If dtColumn.Columns.Count = 0 Then
            dtColumn.Columns.Add("Id", GetType(Integer))
            dtColumn.Columns.Add("Material", GetType(Integer))
            dtColumn.Columns.Add("CrossSection", GetType(Integer))
            dtColumn.Columns.Add("N1", GetType(Integer))
            dtColumn.Columns.Add("N2", GetType(Integer))
            dtColumn.Columns.Add("Angle", GetType(Double))
            dtColumn.Columns.Add("Length", GetType(Double))
            dtColumn.Columns.Add("CrossSectionType", GetType(String))
            dtColumn.Columns.Add("B", GetType(Double))
            dtColumn.Columns.Add("D", GetType(Double))
            dtColumn.Columns.Add("StrtX", GetType(Double))
            dtColumn.Columns.Add("StrtY", GetType(Double))
            dtColumn.Columns.Add("StrtZ", GetType(Double))
            dtColumn.Columns.Add("UnqLayName", GetType(String))
            dtColumn.Columns.Add("ConBeamX", GetType(Double))
            dtColumn.Columns.Add("ConBeamY", GetType(Double))
            dtColumn.Columns.Add("EndX", GetType(Double))
            dtColumn.Columns.Add("EndY", GetType(Double))
            dtColumn.Columns.Add("EndZ", GetType(Double))
        Else
            dtColumn.Rows.Clear()
        End If

        ' ID is spelled in capitals here, unlike Id elsewhere; DataTable column lookup by name
        ' ignores case when no other column differs only by case, so either spelling finds it.
        If dtLoadCombimnation.Columns.Count = 0 Then
            dtLoadCombimnation.Columns.Add("ID", GetType(Integer))
            dtLoadCombimnation.Columns.Add("LcomID", GetType(Integer))
            dtLoadCombimnation.Columns.Add("ElemNo", GetType(Integer))
            dtLoadCombimnation.Columns.Add("EndPos", GetType(Integer))
            dtLoadCombimnation.Columns.Add("LCom", GetType(String))
            dtLoadCombimnation.Columns.Add("Type", GetType(Integer))
            dtLoadCombimnation.Columns.Add("Fxx", GetType(Double))
            dtLoadCombimnation.Columns.Add("Fyy", GetType(Double))
            dtLoadCombimnation.Columns.Add("Fzz", GetType(Double))
            dtLoadCombimnation.Columns.Add("Mux", GetType(Double))
            dtLoadCombimnation.Columns.Add("Muy", GetType(Double))
            dtLoadCombimnation.Columns.Add("Muz", GetType(Double))
        Else
            dtLoadCombimnation.Rows.Clear()
        End If

        ' Only Id, N1 and N2 are kept, with N1 and N2 as Integer columns like those in dtColumn.
        If dtColumnMerged.Columns.Count = 0 Then
            dtColumnMerged.Columns.Add("Id", GetType(Integer))
            dtColumnMerged.Columns.Add("N1", GetType(Integer))
            dtColumnMerged.Columns.Add("N2", GetType(Integer))
        Else
            dtColumnMerged.Rows.Clear()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Extracts a number from text in one of three ways, tested in this order: text containing Is
    ''' keeps all of its digits, text containing a double quote is evaluated as a sum, and any other
    ''' text yields its first decimal number. The Is test is case-sensitive, so is or IS falls
    ''' through to the later branches.
    ''' </summary>
    Private Function GetNumerical(ByVal str As String) As String
        Dim number As String
        If str.Contains("Is") Then
            ' Digits are joined wherever they occur, so IsA12B3 gives 123, and a decimal point is
            ' dropped, turning Is 2.5 into 25; Char.IsNumber also accepts numeric characters
            ' outside 0 to 9.
            number = New String(str.Select(Function(c) c).Where(Function(c) Char.IsNumber(c)).ToArray)

        ElseIf str.Contains("""") Then
            ' Each quote becomes a plus and then all ASCII letters are removed, so 3"4 becomes
            ' 3+4, ComputeString returns 7 and that Double is turned back into the text 7 before
            ' returning early. Text that does not form an expression, such as 12" giving 12+,
            ' makes Compute throw.
            str = str.Replace("""", "+")
            Dim numbersStr = Regex.Replace(str, "[A-Za-z]", "")
            str = ComputeString(numbersStr)
            Return str
        Else

            Dim normString As String = New String(str.Select(Function(c) c).Where(Function(c) Char.IsNumber(c)).ToArray)
            ' Takes the first signed integer or decimal in the text: HEA 200.5 gives 200.5, -12x
            ' gives -12, 1.2.3 gives 1.2, and a bare .5 also matches.
            number = Regex.Match(str, "[-+]?([0-9]*\.[0-9]+|[0-9]+)").ToString
        End If

        Return number
    End Function

    Private Function ComputeString(ByVal str As String) As Double
        If str.Contains("""") Then

            str = str.Replace("""", "+")

        End If
        Dim dataTable As New DataTable
        Return Convert.ToDouble(dataTable.Compute(str, Nothing))
    End Function

#End Region

End Class
