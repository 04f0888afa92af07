' The About box of every program (Help > About). This file is not part of CustomFormControls: each
' program compiles it through a link in its .vbproj,
'   <Compile Include="..\..\002_CustomFormControls\src\AboutBox\AboutBox1.vb" Link="AboutBox1.vb" />
' so My.Application.Info describes the program that shows it.
Imports System.Windows.Forms

''' <summary>
''' A fixed-size dialog built entirely in code: four one-line labels stacked above a read-only
''' description box and an OK button, all filled from the program's assembly information when the
''' form loads.
''' </summary>
Public Class AboutBox1
    Inherits Form

    Private LabelProductName As New Label
    Private LabelVersion As New Label
    Private LabelCopyright As New Label
    Private LabelCompanyName As New Label
    Private TextBoxDescription As New TextBox
    Private WithEvents OKButton As New Button

    Public Sub New()
        Dim Top As Integer = 12
        ' Each label gets a 20-pixel row and the next starts 26 pixels lower, so after the four
        ' labels Top is 12 + 4 × 26 = 116, where the description box begins.
        For Each L As Label In {LabelProductName, LabelVersion, LabelCopyright, LabelCompanyName}
            L.SetBounds(12, Top, 396, 20)
            L.AutoEllipsis = True
            Controls.Add(L)
            Top += 26
        Next
        TextBoxDescription.SetBounds(12, Top, 396, 90)
        TextBoxDescription.Multiline = True
        TextBoxDescription.ReadOnly = True
        TextBoxDescription.ScrollBars = ScrollBars.Vertical
        TextBoxDescription.TabStop = False
        Controls.Add(TextBoxDescription)
        OKButton.Text = "&OK"
        ' The button returns Cancel and is both AcceptButton and CancelButton, so Enter, Escape
        ' and a click all close the box the same way.
        OKButton.DialogResult = DialogResult.Cancel
        OKButton.SetBounds(333, Top + 100, 75, 23)
        Controls.Add(OKButton)
        AcceptButton = OKButton
        CancelButton = OKButton
        ' The height follows Top: 116 + 135 = 251 leaves room below the 90-pixel box (ending at
        ' 206) for the button at 116 + 100 = 216, which is 23 pixels high.
        ClientSize = New Drawing.Size(420, Top + 135)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim ApplicationTitle As String = My.Application.Info.Title
        ' An empty Title falls back to the assembly name without its extension, and the product
        ' label falls back to that same title.
        If ApplicationTitle = "" Then ApplicationTitle = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        Text = "About " & ApplicationTitle
        LabelProductName.Text = If(My.Application.Info.ProductName <> "", My.Application.Info.ProductName, ApplicationTitle)
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
        LabelCopyright.Text = My.Application.Info.Copyright
        LabelCompanyName.Text = My.Application.Info.CompanyName
        TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Close()
    End Sub
End Class
