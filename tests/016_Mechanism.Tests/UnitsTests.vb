''' <summary>
''' Drives the Parameter form's File menu: choose unit index 2, save, New, Open the same file and
''' save again. It checks that New clears the unit, Open restores it as mm, and the file on disk
''' still holds mm. Answer is given the file name for the menu click that it wraps.
''' </summary>
Public Class UnitsTests
    <Fact>
    Public Sub UnitsShowTheUnitHeldAfterNewAndReopen()
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "016_units.parameter")
        Using Form As New Mechanism.Parameter
            ' The form is shown before its controls are looked up and clicked.
            Form.Show()
            Dim Units = Item(Of ComboBox)(Form, "Units")
            ' Index 2 is the unit that reads mm after reopening.
            Units.SelectedIndex = 2
            Answer({FileName}, Sub() Item(Of ToolStripMenuItem)(Form, "SaveToolStripMenuItem").PerformClick())
            ' New leaves the box blank with no unit, as at start.
            Item(Of ToolStripMenuItem)(Form, "NewToolStripMenuItem").PerformClick()
            ' Index and text are compared as strings in one array.
            Assert.Equal({"-1", ""}, {Units.SelectedIndex.ToString, Units.Text})
            Answer({FileName}, Sub() Item(Of ToolStripMenuItem)(Form, "OpenToolStripMenuItem").PerformClick())
            Assert.Equal("mm", Units.Text)
            ' Saved again with no file name offered; the file read below must still hold mm.
            Item(Of ToolStripMenuItem)(Form, "SaveToolStripMenuItem").PerformClick()
        End Using
        Dim Doc As New XmlDocument
        Doc.Load(FileName)
        File.Delete(FileName)
        Assert.Equal("mm", Doc.SelectSingleNode("/Parameter/Controls/Units/@ControlText").Value)
    End Sub
End Class
