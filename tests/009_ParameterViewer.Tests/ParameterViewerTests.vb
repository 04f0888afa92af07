Imports System.Reflection

Public Class ParameterViewerTests
    ''' <summary>
    ''' Nonpublic instance members, for the menu items and the list reached by reflection.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Writes Name.parameter in Dir with the given value and units index and returns its path;
    ''' writing the same name again overwrites the file, which the valve timer below relies on.
    ''' </summary>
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

    ''' <summary>
    ''' Runs Test on a shown viewer with an empty folder of its own, deleted afterwards.
    ''' </summary>
    Private Shared Sub InViewer(Test As Action(Of String, Global.ParameterViewer.ParameterViewer))
        ' A fresh GUID-named folder for each call, so runs don't share files.
        Dim Dir = Path.Combine(Path.GetTempPath(), "PV" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Try
            ' The viewer is disposed at End Using, before Finally deletes the folder, even when
            ' Test throws.
            Using Viewer As New Global.ParameterViewer.ParameterViewer
                Viewer.Show()
                Test(Dir, Viewer)
            End Using
        Finally
            Directory.Delete(Dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsCsvExportsOneRowPerParameter()
        InViewer(Sub(Dir, Viewer)
            ' Per the assertions below, units index 2 shows as mm, and index 12 shows as mV with
            ' conversion factor 0.001.
            Viewer.AddFileToParameterViewer(ParameterFile(Dir, "Length", "2.5", 2))
            Viewer.AddFileToParameterViewer(ParameterFile(Dir, "Bias", "40", 12))
            Dim CsvFile = Path.Combine(Dir, "summary.csv")
            Dim SaveAs = CType(Viewer.GetType().GetProperty("SaveAsToolStripMenuItem", Flags).GetValue(Viewer), ToolStripMenuItem)
            Answer({CsvFile}, Sub() SaveAs.PerformClick(), 2)
            Dim Csv = File.ReadAllLines(CsvFile)
            ' The header is the third line and the parameter rows start at the fifth.
            Dim Header = Csv(2).Split(","c)
            ' A plain comma split: the written values contain no commas, so each row should have
            ' as many fields as the header.
            Dim Rows = Csv.Skip(4).Select(Function(l) l.Split(","c)).ToArray()
            Assert.Equal(2, Rows.Length)
            Assert.All(Rows, Sub(r) Assert.Equal(Header.Length, r.Length))
            ' Each value under its own header: mean with units, dof, numeric mean, override flag.
            Dim Column = Function(Row As Integer, Name As String) Rows(Row)(Array.IndexOf(Header, Name))
            Assert.Equal(Path.Combine(Dir, "Length.parameter"), Column(0, "Location"))
            Assert.Equal({"2.5  mm", "Infinite", "no", "2.5", "True"}, {Column(0, "Mean value"), Column(0, "Deg. of freedom"), Column(0, "Random"), Column(0, "Numeric mean"), Column(0, "OverrideUniqueName")})
            Assert.Equal({"Bias", " mV", "0.001"}, {Column(1, "Name"), Column(1, "Units"), Column(1, "Conversion factor")})
        End Sub)
    End Sub

    <Fact>
    Public Sub AddingAParameterFileThatIsNotXmlReportsItAndAddsNoRow()
        InViewer(Sub(Dir, Viewer)
            Dim Broken = Path.Combine(Dir, "Broken.parameter")
            File.WriteAllText(Broken, "not a parameter menu")
            Dim Messages As New List(Of String)
            ' A load retried without end would hang the test; a valid file written after 30 s ends
            ' such a loop, so that the test fails instead.
            Using Valve As New Timer With {.Interval = 30000}
                ' A Windows Forms timer ticks on the UI thread while a message box's loop runs, so
                ' it can fire during the blocking add.
                AddHandler Valve.Tick, Sub()
                                           Valve.Stop()
                                           ' The same name, so this overwrites Broken.parameter
                                           ' with a valid menu.
                                           ParameterFile(Dir, "Broken", "1", 2)
                                       End Sub
                Valve.Start()
                ' Messages receives each message shown; the assertion below requires exactly one.
                Answer({}, Sub() Viewer.AddFileToParameterViewer(Broken), messages:=Messages)
            End Using
            Assert.Single(Messages)
            Assert.Empty(CType(Viewer.GetType().GetField("flvHorizFiles", Flags).GetValue(Viewer), ListView).Items)
        End Sub)
    End Sub

    <Fact>
    Public Sub SaveStillWritesTheMenuOnceAnIncompleteFormIsAccepted()
        InViewer(Sub(Dir, Viewer)
            Dim Length = ParameterFile(Dir, "Length", "2.5", 2)
            Viewer.AddFileToParameterViewer(Length)
            Dim MenuFile = Path.Combine(Dir, "List.parameterviewer")
            Dim Menu = Function(Name As String) CType(Viewer.GetType().GetProperty(Name, Flags).GetValue(Viewer), ToolStripMenuItem)
            Answer({MenuFile}, Sub() Menu("SaveAsToolStripMenuItem").PerformClick(), 1)
            ' After this the saved list refers to a file that no longer exists.
            File.Delete(Length)
            ' The user answers OK to the question on the now incomplete form, then saves again.
            Using Ok As New Timer With {.Interval = 50}
                AddHandler Ok.Tick, Sub()
                                        ' ToArray copies the forms first, because closing them
                                        ' changes Application.OpenForms; setting DialogResult on a
                                        ' modal form closes it.
                                        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.GetType().Name = "MessageBoxForm").ToArray()
                                            f.DialogResult = DialogResult.OK
                                        Next
                                    End Sub
                Ok.Start()
                Menu("SaveToolStripMenuItem").PerformClick()
                ' Empties the menu file, so the final check sees only what the second Save writes.
                File.WriteAllText(MenuFile, "")
                Menu("SaveToolStripMenuItem").PerformClick()
            End Using
            Assert.Contains("Length.parameter", File.ReadAllText(MenuFile))
        End Sub)
    End Sub
End Class
