<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListView1 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents CheckBoxImportLoads As CheckBox
    Friend WithEvents CheckBoxWorstCase As CheckBox
    Friend WithEvents ButtonExport As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New Label()
        Me.TextBox1 = New TextBox()
        Me.Label2 = New Label()
        Me.TextBox2 = New TextBox()
        Me.ListView1 = New ListView()
        Me.ColumnHeader1 = New ColumnHeader()
        Me.CheckBoxImportLoads = New CheckBox()
        Me.CheckBoxWorstCase = New CheckBox()
        Me.ButtonExport = New Button()
        Me.ProgressBar1 = New ProgressBar()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Input file"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New Point(110, 9)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New Size(390, 20)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Output folder"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New Point(110, 37)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Size(390, 20)
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.Add(Me.ColumnHeader1)
        Me.ListView1.HeaderStyle = ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New Point(12, 68)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New Size(488, 220)
        Me.ListView1.View = View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Load combinations"
        Me.ColumnHeader1.Width = 460
        '
        'CheckBoxImportLoads
        '
        Me.CheckBoxImportLoads.AutoSize = True
        Me.CheckBoxImportLoads.Checked = True
        Me.CheckBoxImportLoads.Location = New Point(12, 298)
        Me.CheckBoxImportLoads.Name = "CheckBoxImportLoads"
        Me.CheckBoxImportLoads.Text = "Import loads"
        '
        'CheckBoxWorstCase
        '
        Me.CheckBoxWorstCase.AutoSize = True
        Me.CheckBoxWorstCase.Location = New Point(130, 298)
        Me.CheckBoxWorstCase.Name = "CheckBoxWorstCase"
        Me.CheckBoxWorstCase.Text = "Worst case instead of the ticked combinations"
        '
        'ButtonExport
        '
        Me.ButtonExport.Enabled = False
        Me.ButtonExport.Location = New Point(425, 294)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New Size(75, 23)
        Me.ButtonExport.Text = "Export"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New Point(12, 328)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New Size(488, 20)
        '
        'Form1
        '
        Me.ClientSize = New Size(512, 360)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.CheckBoxImportLoads)
        Me.Controls.Add(Me.CheckBoxWorstCase)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Joint export to IDEA StatiCa"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
