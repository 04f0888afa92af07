' MATLAB programs (named with Windows paths, as the Post Processor writes them) run through the Octave
' stand-in: one multiple-input item at a time with an input variable, and the template of MatLab > Create
' MatLab Template, run again over the files the runs before left in FileExchange.
Public Class MatLabTests

    <Fact>
    Public Sub MatLabOneItemAtATimeRunsOncePerItemWithAnInputVariable()
        Dim d As String = NewDir("ml13")
        Dim Program As String = Path.Combine(d, "Scale.m")
        ' Row 2 of the parameters is the first input after the program: the variable Gain.
        File.WriteAllText(Program, "P = Read_MUF_Binary('FileExchange\Input\MatLabParameters.variables_binary');" & vbLf &
                                   "X = Read_MUF_Binary('FileExchange\Input\MatLabMultipleInputMatrix1.complex_binary');" & vbLf &
                                   "X(:, 2:end) = P(2, 2) * X(:, 2:end);" & vbLf &
                                   "Write_MUF_Binary('FileExchange\Output\Scaled.complex_binary', X);" & vbLf)
        Dim Gain As String = Param(Path.Combine(d, "Gain.parameter"), 3)
        Dim Inputs As String() = {WriteMatrix(Path.Combine(d, "a.complex"), 2, 3, Function(r, c) r + 0.1 * c),
                                  WriteMatrix(Path.Combine(d, "b.complex"), 2, 3, Function(r, c) -r - 0.1 * c)}
        ' Generic, "MatLab Postprocessor (one multiple-input measurement at a time)"; MatLab > Add to input
        ' list adds the variable, whose row then gets its .parameter.
        Dim f As New PostProcessor.PostProcessor
        f.Show()
        f.StartNewMenu(7, 13)
        f.StuffMainFile(Program, 0)
        ControlOf(Of TextBox)(f, "UserTextInput").Text = Program
        f.AddMatLabVariable("Gain")
        f.StuffMainFile(Gain, 1)
        For Each m As String In Inputs
            f.StuffMultipleMeasurementsFile(m)
        Next
        f.SaveMenuHere(Path.Combine(d, "ml.post"))
        f.Close()
        Dim Doc As New XmlDocument
        Doc.Load(Path.Combine(d, "ml.post"))
        CType(Doc.DocumentElement.SelectSingleNode("MenuStripItems/CloseCalculators"), XmlElement).SetAttribute("Checked", "True")
        Dim Results As String = Path.Combine(d, "Results")
        Answer({}, Sub() RunPost(Doc, Results, "ml", 0))
        ' One run per item, in the item's folder, on that item only.
        For Each Name As String In {"a", "b"}
            Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, Name, "ml_0.complex"))
            Dim s As Double = If(Name = "a", 1, -1)
            For r As Integer = 1 To 2
                Assert.True(Near(r, M(r, 1)) And Near(3 * s * (r + 0.2), M(r, 2)) And Near(3 * s * (r + 0.3), M(r, 3)), $"{Name} row {r}: {M(r, 2)} {M(r, 3)}")
            Next
        Next
    End Sub

    <Fact>
    Public Sub MatLabTemplateRunsInOctaveAndRunsAgainOverTheFilesLeftInFileExchange()
        Dim d As String = NewDir("mltemplate")
        Dim Data As String = WriteMatrix(Path.Combine(d, "data.complex"), 2, 3, Function(r, c) r + 0.1 * c)
        Dim Script As String = Path.Combine(d, "calc.m")
        Dim f As New PostProcessor.PostProcessor
        f.Show()
        Dim Messages As New List(Of String)
        ' MatLab > Select > all multiple-input items at once, a saved menu, then MatLab > Create MatLab
        ' Template: it runs an example, writes the template and opens it (with no desktop program here).
        Answer({Script}, Sub()
                             Item(Of ToolStripMenuItem)(f, "AllMultipleinputItemsAtOnceToolStripMenuItem").PerformClick()
                             f.StuffMultipleMeasurementsFile(Data)
                             Item(Of ToolStripMenuItem)(f, "CloseCalculators").Checked = True
                             Item(Of ToolStripMenuItem)(f, "RunCalculationsInParallel").Checked = False
                             Item(Of ToolStripTextBox)(f, "NumberMonteCarloSimulations").Text = "0"
                             f.SaveMenuHere(Path.Combine(d, "t.post"))
                             Try
                                 Item(Of ToolStripMenuItem)(f, "CreateMatLabTemplateToolStripMenuItem").PerformClick()
                             Catch ex As ComponentModel.Win32Exception
                             End Try
                         End Sub, messages:=Messages)
        ' The user's code below the template's marker line.
        File.AppendAllText(Script, "X_all{1}(:, 2:end) = 2 * X_all{1}(:, 2:end);" & vbLf &
                                   "cnt = Write_MUF_Binary('FileExchange\Output\Twice.complex_binary', X_all{1});" & vbLf)
        ' What MatLab > Run MatLab Post Processor runs (the open, which throws here, is followed by a check that enables it).
        Answer({}, Sub() f.RunCalculation(), messages:=Messages)
        ' The MATLAB instructions and the example run's note (no error box).
        Assert.Equal(2, Messages.Count)
        Assert.Equal("", ControlOf(Of TextBox)(f, "ErrorReportTextBox").Text)
        f.Close()
        Dim M As RealMatrix = ReadMatrix(Path.Combine(d, "t_post_Results", "t_0.complex"))
        For r As Integer = 1 To 2
            Assert.True(Near(r, M(r, 1)) And Near(2 * (r + 0.2), M(r, 2)) And Near(2 * (r + 0.3), M(r, 3)), $"row {r}: {M(r, 2)} {M(r, 3)}")
        Next
    End Sub
End Class
