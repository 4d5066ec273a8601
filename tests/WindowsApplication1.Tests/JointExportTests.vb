Imports System.Reflection
Imports System.Threading
Imports WindowsApplication1
Imports Xunit

''' <summary>
''' Drives Form1 as the program's start does: the input file goes where the command line puts it,
''' the window loads the model, every listed combination is ticked and Export is clicked. Message
''' boxes are closed by a timer and their texts returned.
''' </summary>
Public Class JointExportTests

    ''' <summary>
    ''' Each test gets its own temporary folder holding copies of every file in the output's data
    ''' folder, so a product1.xml written by one test can never be read by another.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "wa1-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Return dir
    End Function

    ''' <summary>
    ''' Searches child controls at any depth and takes the first match; if no control has that name,
    ''' indexing the empty result throws.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs the whole window on its own thread and returns the text of every message box shown
    ''' meanwhile; an exception on that thread is stored in failure and rethrown here, wrapped, on
    ''' the test thread.
    ''' </summary>
    Private Shared Function Export(input As String, Optional importLoads As Boolean = True, Optional culture As String = "") As List(Of String)
        Dim messages As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(
            Sub()
                Try
                    ' Only the window's thread gets the culture, so a culture such as de-DE checks
                    ' how the export writes numbers; the parsing below still runs under the test
                    ' thread's culture.
                    If culture <> "" Then Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
                    Using form As New Form1()
                        ' A Forms timer ticks on the window's thread, and it still fires while a
                        ' modal message box blocks the code that opened it, so its handler can
                        ' close that box.
                        Dim closer As New System.Windows.Forms.Timer() With {.Interval = 100}
                        AddHandler closer.Tick,
                            Sub()
                                ' Every open form other than Form1 counts as a message box; ToList
                                ' copies the list first because closing a form changes
                                ' Application.OpenForms.
                                For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot form).ToList()
                                    ' Takes the value of a private instance field with this name
                                    ' when the box's type has one, and otherwise the box's title.
                                    Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                    messages.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                                    box.Close()
                                Next
                            End Sub
                        closer.Start()
                        ' The path is set before Show, so the model load that runs when the window
                        ' first appears reads it.
                        Find(Of TextBox)(form, "TextBox1").Text = input
                        form.Show()
                        ' If loading already closed the window, nothing is ticked or clicked, and
                        ' only the messages gathered so far are returned.
                        If Not form.IsDisposed Then
                            For Each item As ListViewItem In Find(Of ListView)(form, "ListView1").Items
                                item.Checked = True
                            Next
                            Find(Of CheckBox)(form, "CheckBoxImportLoads").Checked = importLoads
                            Find(Of Button)(form, "ButtonExport").PerformClick()
                        End If
                        closer.Stop()
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ' Windows Forms controls and message boxes need a single-threaded apartment. A background
        ' thread cannot keep the test process alive if the window hangs.
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Assert.True(ui.Join(TimeSpan.FromSeconds(90)), "the window did not finish in time")
        If failure IsNot Nothing Then Throw New Exception("export failed", failure)
        Return messages
    End Function

    ''' <summary>
    ''' Returns the same-named children of the list under OpenModel; for example, Items(doc,
    ''' "Point3D") yields each Point3D inside OpenModel/Point3D.
    ''' </summary>
    Private Shared Function Items(doc As XDocument, list As String) As List(Of XElement)
        Return doc.Root.Element("OpenModel").Element(list).Elements(list).ToList()
    End Function

    Private Shared Function Param(section As XElement, name As String) As Double
        ' Takes the first Parameter anywhere below the section whose Name matches; a parameter
        ' without a Name element is skipped rather than failing.
        Return CDbl(section.Descendants("Parameter").First(Function(p) p.Element("Name")?.Value = name).Element("Value").Value)
    End Function

    Private Shared Function FirstN(doc As XDocument, memberId As String) As Double
        ' Finds the first result whose Member Id matches, then reads N from the first section
        ' result inside it.
        Dim result = doc.Descendants("ResultOnMember").First(Function(r) r.Element("Member").Element("Id").Value = memberId)
        Return CDbl(result.Descendants("SectionResultBase").First().Element("N").Value)
    End Function

    ' Gen mode: joint.mjd with joint.jalnodex (mm, IPE300 by name, two combinations ticked, N of
    ' member 1 start 10 kN in newtons, its sign flipped as member 1 ends at the joint). Other mode:
    ' model.xml with model.mdgnresult (cm, IPE300 by name, column M1 in two segments whose sections
    ' differ, so its upper one goes out; N of member M1 the larger of Left 10 and right 12), once
    ' more under a culture with a decimal comma. Node 3 is (5, 0, 3) m in all.
    <Theory>
    <InlineData("joint.mjd", 3, "IPE300", 0.15, 0.3, "sLCB1,sLCB2", "ECEN", -10000.0)>
    <InlineData("model.xml", 2, "IPE300", 0.15, 0.3, "LC1", "American", 12.0)>
    <InlineData("model.xml", 2, "IPE300", 0.15, 0.3, "LC1", "American", 12.0, "de-DE")>
    Public Sub ExportWritesTheJoint(input As String, members As Integer, profile As String, b As Double, h As Double,
                                    loadCases As String, country As String, n As Double, Optional culture As String = "")
        Dim dir = NewFolder()
        Dim messages = Export(Path.Combine(dir, input), culture:=culture)

        ' Any message box during a good export fails the test, errors and notices alike.
        Assert.Empty(messages)
        Dim doc = XDocument.Load(Path.Combine(dir, "product1.xml"))
        Assert.Equal(members, Items(doc, "Member1D").Count)
        Assert.Equal(members, doc.Descendants("ConnectedMember").Count())
        Dim n3 = Items(doc, "Point3D").Single(Function(p) p.Element("Name").Value = "N3")
        Assert.Equal({5.0, 0.0, 3.0}, {CDbl(n3.Element("X").Value), CDbl(n3.Element("Y").Value), CDbl(n3.Element("Z").Value)})
        Dim section = Items(doc, "CrossSection").Single()
        Assert.Equal(profile, section.Element("Name").Value)
        ' Compared to six decimal places, so 0.15 must come out of the mm and cm inputs alike.
        Assert.Equal(b, Param(section, "B"), 6)
        Assert.Equal(h, Param(section, "H"), 6)
        Assert.Equal(loadCases.Split(","c), Items(doc, "LoadCase").Select(Function(c) c.Element("Name").Value))
        Assert.Equal({"Psi0", "Psi1", "Psi2"}, Items(doc, "LoadGroup").First().Elements().Select(Function(e) e.Name.LocalName).Where(Function(name) name.StartsWith("Psi")))
        Assert.Equal(country, doc.Descendants("CountryCode").Single().Value)
        Assert.Equal(n, FirstN(doc, "1"))
    End Sub

    <Fact>
    Public Sub SelectionWithoutOneJointIsRefusedAndWritesNothing()
        Dim dir = NewFolder()
        ' Copying the model file under the new name gives apart.mjd a partner, so the refusal can
        ' come only from its elements.
        File.Copy(Path.Combine(dir, "joint.jalnodex"), Path.Combine(dir, "apart.jalnodex"))
        ' Two hand-written elements which, by the expected message, do not meet in one joint node;
        ' loads are left out so that only the selection matters.
        File.WriteAllText(Path.Combine(dir, "apart.mjd"), "*ELEMENT" & vbLf & "1 BEAM 1 1 0 1 2" & vbLf & "4 BEAM 1 1 0 3 5" & vbLf & "*ENDDATA" & vbLf)

        Dim messages = Export(Path.Combine(dir, "apart.mjd"), importLoads:=False)

        ' Assert.Single also proves that exactly one box appeared.
        Assert.Contains("one single connection joint node", Assert.Single(messages))
        Assert.False(File.Exists(Path.Combine(dir, "product1.xml")))
    End Sub

    <Fact>
    Public Sub MjdWithoutItsModelIsReported()
        Dim dir = NewFolder()
        ' Renaming the model file leaves joint.mjd without its partner; the text must match
        ' exactly, and no product1.xml may appear.
        File.Move(Path.Combine(dir, "joint.jalnodex"), Path.Combine(dir, "other.jalnodex"))

        Dim messages = Export(Path.Combine(dir, "joint.mjd"))

        Assert.Equal({"Dgnsults Not Found"}, messages)
        Assert.False(File.Exists(Path.Combine(dir, "product1.xml")))
    End Sub

End Class
