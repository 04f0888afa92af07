Imports System.Reflection

Public Class ParameterViewerTests
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function ParameterFile(Dir As String, Name As String, Value As String, UnitsIndex As Integer) As String
        Dim FileName = Path.Combine(Dir, Name & ".parameter")
        File.WriteAllText(FileName, "<Parameter><MenuStripTextBoxes><UpperGaussianLimit Text=""3.0""/><LowerGaussianLimit Text=""3.0""/></MenuStripTextBoxes>" &
            "<MenuStripItems><OverrideUniqueName Checked=""True""/></MenuStripItems><Controls>" &
            "<MechanismValue ControlText=""" & Value & """/><Units SelectedIndex=""" & UnitsIndex & """/>" &
            "<MechanismName ControlText=""" & Name & """/><DescriptiveName ControlText=""" & Name & """/>" &
            "<MakeMeRandom Checked=""False""/><AllowCalAlgToVary Checked=""True""/><dof ControlText=""Infinite""/>" &
            "<DistributionType SelectedIndex=""3""/><DistributionLimits ControlText=""0.1""/></Controls></Parameter>")
        Return FileName
    End Function

    ''' <summary>Answers the file dialog the action opens: picks the filter, types the path and presses Save.</summary>
    Friend Shared Sub Answer(FileName As String, FilterIndex As Integer, Action As Action)
        Dim Answered As Boolean = False
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                    If Answered OrElse f.GetType().Name <> "DialogForm" Then Continue For
                    Answered = True
                    Dim dlg = f.GetType().GetField("owner", Flags).GetValue(f)
                    CType(GetType(FileDialog).GetField("fileTypeComboBox", Flags).GetValue(dlg), ComboBox).SelectedIndex = FilterIndex - 1
                    CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(dlg), ComboBox).Text = FileName
                    CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(dlg), Button).PerformClick()
                Next
            End Sub
        t.Start()
        Try
            Action()
        Finally
            t.Dispose()
        End Try
        Assert.True(Answered)
    End Sub

    <Fact>
    Public Sub SaveAsCsvExportsOneRowPerParameter()
        Dim Dir = Path.Combine(Path.GetTempPath(), "PV" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Try
            Using Viewer As New Global.ParameterViewer.ParameterViewer
                Viewer.Show()
                Viewer.AddFileToParameterViewer(ParameterFile(Dir, "Length", "2.5", 2))
                Viewer.AddFileToParameterViewer(ParameterFile(Dir, "Bias", "40", 12))
                Dim CsvFile = Path.Combine(Dir, "summary.csv")
                Dim SaveAs = CType(Viewer.GetType().GetProperty("SaveAsToolStripMenuItem", Flags).GetValue(Viewer), ToolStripMenuItem)
                Answer(CsvFile, 2, Sub() SaveAs.PerformClick())
                Dim Csv = File.ReadAllLines(CsvFile)
                Dim Header = Csv(2).Split(","c)
                Dim Rows = Csv.Skip(4).Select(Function(l) l.Split(","c)).ToArray()
                Assert.Equal(2, Rows.Length)
                Assert.All(Rows, Sub(r) Assert.Equal(Header.Length, r.Length))
                ' Each value under its own header: mean with units, dof, numeric mean, override flag.
                Dim Column = Function(Row As Integer, Name As String) Rows(Row)(Array.IndexOf(Header, Name))
                Assert.Equal(Path.Combine(Dir, "Length.parameter"), Column(0, "Location"))
                Assert.Equal({"2.5  mm", "Infinite", "no", "2.5", "True"}, {Column(0, "Mean value"), Column(0, "Deg. of freedom"), Column(0, "Random"), Column(0, "Numeric mean"), Column(0, "OverrideUniqueName")})
                Assert.Equal({"Bias", " mV", "0.001"}, {Column(1, "Name"), Column(1, "Units"), Column(1, "Conversion factor")})
            End Using
        Finally
            Directory.Delete(Dir, True)
        End Try
    End Sub
End Class
