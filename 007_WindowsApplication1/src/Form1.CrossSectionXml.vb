Imports System.IO
Imports System.Data.OleDb
Imports System.Data
Imports System.Xml
Imports System.Xml.Serialization
Imports Newtonsoft
Imports Newtonsoft.Json
Imports UnitsNet
Imports UnitsNet.Units
Imports IdeaRS.OpenModel
Imports IdeaStatiCa.Plugin
Imports IdeaRS.OpenModel.CrossSection
Imports IdeaRS.OpenModel.Geometry3D

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses further down bind these four controls' events to
    ''' the handler subs. Without it, the Handles clauses would not compile.
    ''' </summary>
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label

    'Code Block for exporting XML file '
    Private Function WriteParamsBasedOnShape(ByRef xmlwriter As XmlTextWriter, _
                                      ByVal CSType As String, ByVal row As DataRow)
        ' Opens the Parameters wrapper that the last WriteEndElement of this method closes.
        ' WriteCrossSection calls this between CrossSectionType and Material, so the writer must
        ' already be inside an open per-row CrossSection element when this runs.
        xmlwriter.WriteStartElement("Parameters")
        ' The type is matched as exact text. A type that matches no branch still produces a
        ' Parameters element, but an empty one.
        If (CSType = "RolledU") Then
            ' Every Parameter follows the same steps: open the element, set xsi:type to
            ' ParameterDouble or ParameterBool, write the Name and Value children, then close it.
            ' The order of Parameter elements inside a branch is the order the output carries.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            ' CDbl parses the cell text using the current culture. An empty or DBNull cell becomes
            ' "" and CDbl("") throws InvalidCastException, which stops the export partway through
            ' an open element. WriteElementString then formats the Double back to text, also using
            ' the current culture, which Form1_Load sets to the invariant one.
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            ' For RolledU the D column is written under the name D, while RolledI, RolledT and the
            ' double-U shapes write the same column under the name H.
            xmlwriter.WriteElementString("Name", "D")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tw")
            ' tw and tf keep their column names for RolledU. Other shapes map these two columns to
            ' s and t, Bw and Tt, Tw and Tf, or to radii, depending on the branch.
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tf")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "rw")
            ' For RolledU the radii and taper are fixed at zero. Only B, D, tw and tf are read
            ' from the row.
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "rf")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tapperF")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledDoubleUo") Or (CSType = "RolledDoubleUc") Then
            ' Both double-U variants write the same seven parameters. Distance comes from C and H
            ' from D. Bt and Bb both read B, and Tt and Tb both read tf, so the top and bottom
            ' flanges always come out identical.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Distance")
            xmlwriter.WriteElementString("Value", CDbl(row("C").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "H")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Bt")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Bb")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Bw")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Tt")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Tb")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledI") Then
            ' RolledI reads four columns, B, D, tw and tf, and writes them as B, H, s and t. Its
            ' radii and taper are constants, so the rw and C columns are never read for this
            ' shape.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "H")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "s")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "t")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r2")
            ' WriteElementString takes a String, so 0.0 is converted implicitly and written as
            ' "0". That is the same text the integer 0 produces for tapperF and for the other
            ' fixed zeros in this method.
            xmlwriter.WriteElementString("Value", 0.0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r1")
            xmlwriter.WriteElementString("Value", 0.0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tapperF")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "BoxFl") Then
            ' BoxFl writes seven parameters from five columns. B feeds both flange widths and tf
            ' feeds both flange thicknesses, so the upper and lower flanges always match. D, C and
            ' tw supply the web height, distance and thickness.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "UpperFlangeWidth")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "BottomFlangeWidth")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "WebHeight")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "WebDistance")
            xmlwriter.WriteElementString("Value", CDbl(row("C").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "WebThickness")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "UpperFlangeThickness")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "BottomFlangeThickness")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledAngle") Then
            ' RolledAngle reads B, D, tf, rw and C from the row, so a row of this type needs
            ' numeric text in all five. An empty cell in any of them makes CDbl throw before
            ' Parameters is closed.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "D")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "t")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            ' Unlike RolledU, which writes rw as a constant 0, angles take rw from the row. Only
            ' RolledAngle and RolledDoubleLt read the rw column at all.
            xmlwriter.WriteElementString("Name", "rw")
            xmlwriter.WriteElementString("Value", CDbl(row("rw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r2")
            ' r2 is fixed at 0 for both angle shapes, whatever the row holds.
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "C")
            ' C is read for angles, for the double-U shapes and for BoxFl. RolledU, RolledI,
            ' RolledT, RolledCHS and RolledRHS never read it, so it may be empty on rows of those
            ' types.
            xmlwriter.WriteElementString("Value", CDbl(row("C").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            ' A Boolean parameter uses the ParameterBool type and a literal lowercase "false".
            ' That is the lexical form xs:boolean accepts, and no column is consulted for it.
            xmlwriter.WriteAttributeString("xsi:type", "ParameterBool")
            xmlwriter.WriteElementString("Name", "MirrorZ")
            xmlwriter.WriteElementString("Value", "false")
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledDoubleLt") Then
            ' RolledDoubleLt reuses columns. D feeds both D and H, tf feeds both t and TH, and C
            ' feeds both C and Distance, so each pair is always written equal. SH and r2 are
            ' constants.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "D")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "H")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "t")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "TH")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "rw")
            xmlwriter.WriteElementString("Value", CDbl(row("rw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r2")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            ' SH is written as the constant 0 on every RolledDoubleLt row.
            xmlwriter.WriteElementString("Name", "SH")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "C")
            xmlwriter.WriteElementString("Value", CDbl(row("C").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterBool")
            xmlwriter.WriteElementString("Name", "Mirror")
            xmlwriter.WriteElementString("Value", "false")
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Distance")
            xmlwriter.WriteElementString("Value", CDbl(row("C").ToString()))
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledT") Then
            ' RolledT maps B, D, tw and tf to B, H, Tw and Tf, then adds three radii and two
            ' tapers that take no value from the row.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "H")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Tw")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "Tf")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "R")
            ' The three T radii are written as 0.0001, not zero. Under the invariant culture set
            ' in Form1_Load, the Double converts to the text "0.0001". R1 and R2 below use the
            ' same constant.
            xmlwriter.WriteElementString("Value", 0.0001)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "R1")
            xmlwriter.WriteElementString("Value", 0.0001)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "R2")
            xmlwriter.WriteElementString("Value", 0.0001)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tapperF")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "tapperW")
            xmlwriter.WriteElementString("Value", 0)
            xmlwriter.WriteEndElement()

        ElseIf (CSType = "RolledCHS") Then

            ' RolledCHS writes only two parameters, R and t, so of the dimension columns only B
            ' and D are read for circular sections.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "R")
            ' R is written as half the row's B value, and t takes the row's D value. For example,
            ' B = 168.3 gives R = 84.15.
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()) / 2)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "t")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
        ElseIf (CSType = "RolledRHS") Then
            ' RolledRHS writes six parameters in the order D, B, t, r1, r2, d, and they draw on
            ' only four columns: B, D, tf and tw.
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "D")
            ' For RolledRHS the columns cross over: the row's B becomes parameter D, and the row's
            ' D becomes parameter B on the next step. Keep both mappings in step if either one
            ' changes.
            xmlwriter.WriteElementString("Value", CDbl(row("B").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "B")
            xmlwriter.WriteElementString("Value", CDbl(row("D").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "t")
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r1")
            ' r1 takes its value from tf, while r2 and d both take theirs from tw. None of the RHS
            ' parameters read the rw or C columns.
            xmlwriter.WriteElementString("Value", CDbl(row("tf").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "r2")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()
            xmlwriter.WriteStartElement("Parameter")
            xmlwriter.WriteAttributeString("xsi:type", "ParameterDouble")
            xmlwriter.WriteElementString("Name", "d")
            xmlwriter.WriteElementString("Value", CDbl(row("tw").ToString()))
            xmlwriter.WriteEndElement()

        End If
        ' This closes Parameters on every path, including the path where no shape branch matched.
        xmlwriter.WriteEndElement()
        ' Every path that does not throw returns True. With no declared return type the method
        ' returns Object, and WriteCrossSection discards the value, so failures show up only as
        ' exceptions.
        Return True
    End Function
    ''' <summary>
    ''' Writes an outer CrossSection element that holds one CrossSection child per table row, in row
    ''' order. dtCrossSection must be set first, or the loop throws NullReferenceException. An empty
    ''' table writes only the empty outer element.
    ''' </summary>
    Private Function WriteCrossSection(ByRef xmlwriter As XmlTextWriter)
        ' The wrapper and its children share the element name CrossSection, so anything reading
        ' the output can tell them apart only by nesting depth.
        xmlwriter.WriteStartElement("CrossSection")

        ' Every row needs the columns Id, Name, CrossSectionType and MaterialID, plus the
        ' dimension columns that its shape branch reads.
        For Each row In dtCrossSection.Rows
            xmlwriter.WriteStartElement("CrossSection")
            ' The xsi prefix only resolves for readers if the XML Schema instance namespace is
            ' declared on an enclosing element.
            xmlwriter.WriteAttributeString("xsi:type", "CrossSectionParameter")
            ' Id and Name go through ToString, so a DBNull cell becomes an empty element instead
            ' of an error. That differs from the dimension columns, which are parsed with CDbl.
            xmlwriter.WriteElementString("Id", row("Id").ToString())
            xmlwriter.WriteElementString("Name", row("Name").ToString())
            ' Every row gets rotation 0 and IsInPrincipal false. Neither value is read from the
            ' table.
            xmlwriter.WriteElementString("CrossSectionRotation", 0)
            xmlwriter.WriteElementString("IsInPrincipal", "false")
            ' The same CrossSectionType text is written here and passed unchanged as the selector
            ' below, so the emitted type always names the parameter set that follows it.
            xmlwriter.WriteElementString("CrossSectionType", row("CrossSectionType").ToString())
            ' Within each section the child order is fixed: the scalar fields first, then
            ' Parameters, then Material.
            WriteParamsBasedOnShape(xmlwriter, row("CrossSectionType").ToString(), row)

            ' Material is written after Parameters returns, so it always follows the shape
            ' parameters inside each section.
            xmlwriter.WriteStartElement("Material")
            ' Every row is tagged MatSteel whatever its data holds. The row's MaterialID is copied
            ' as text.
            xmlwriter.WriteElementString("TypeName", "MatSteel")
            xmlwriter.WriteElementString("Id", row("MaterialID").ToString())
            xmlwriter.WriteEndElement()
            ' This closes the per-row CrossSection element opened at the top of the loop.
            xmlwriter.WriteEndElement()
        Next
        ' This runs only after every row finished without an exception. WriteEndElement closes
        ' whatever element is innermost, so the opens and closes inside the loop must stay
        ' balanced for this call to close the wrapper rather than a child.
        xmlwriter.WriteEndElement()
        ' When the method returns, the result is always True. A bad row surfaces as an exception
        ' from CDbl or the writer, never as False.
        Return True
    End Function
    Private Function RemoveUnreqElem(path As String)
        ' XElement.Load reads the whole file at path and throws if the file is missing or is not
        ' well-formed XML. Reaching the Return therefore means the file parsed.
        Dim xml = XElement.Load(path)
        Return True
    End Function

    ''' <summary>
    ''' Removes only the space character U+0020, so tabs and line breaks stay in the result. Mid is
    ''' 1-based, which is why the loop runs from 1 to Len. Nothing or "" returns "", because
    ''' Len(Nothing) is 0. For example, "HE 200 A" becomes "HE200A".
    ''' </summary>
    Function AllTrim(ByVal GeVar As String) As String
        Dim n As Integer
        Dim strTrimTemp As String
        strTrimTemp = ""

        ' Len is evaluated once, when the For loop starts, so the bound stays fixed at the input
        ' length while characters are copied.
        For n = 1 To Len(GeVar)
            If Mid(GeVar, n, 1) <> " " Then
                ' Each kept character is appended with &, so the result keeps the input's order
                ' with only the space characters removed.
                strTrimTemp = strTrimTemp & Mid(GeVar, n, 1)
            End If
        Next
        ' Assigning to the function name sets the return value. No Return statement is used, so
        ' this is the value the caller gets.
        AllTrim = strTrimTemp
    End Function

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Removes every character for which Char.IsWhiteSpace is true, including tabs, line breaks and
    ''' non-breaking spaces. For example, "HE 200" followed by a tab and "A" becomes "HE200A". A
    ''' Nothing argument throws ArgumentNullException from Where.
    ''' </summary>
    Public Function RemoveWhitespace(ByVal fullString As String) As String
        ' Where walks the string as a sequence of Char, ToArray collects the kept characters, and
        ' the String constructor builds the result from that array.
        Return New String(fullString.Where(Function(x) Not Char.IsWhiteSpace(x)).ToArray())
    End Function

End Class
