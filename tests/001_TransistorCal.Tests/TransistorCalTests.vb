''' <summary>
''' Tests drive the TransistorCal forms through their named controls and menu items, then read back
''' the files the forms save and compare them with known values. Each instance gets its own
''' temporary folder, and xUnit builds a new instance for each test. Save writes two-port data there
''' at the two frequencies in Freqs. Calculated builds a raw measurement as BoxA cascaded with the
''' DUT and then BoxB, and clicks Calculate. Removing both boxes should therefore give the DUT back,
''' within the absolute tolerance of 1e-9 that Near applies. The partial class in the other test
''' file uses the same fields and helpers.
''' </summary>
Public Class TransistorCalTests
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "TransistorCal" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' With two frequencies, the files that hold 12 rows per frequency have 24 rows.
    ''' </summary>
    Private Shared ReadOnly Freqs As Double() = {1, 2}

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Private Shared Function TwoPort(s11 As Complex, s21 As Complex, s12 As Complex, s22 As Complex) As ComplexMatrix
        Dim S As New ComplexMatrix(2, 2)
        ' Indices are 1-based. The argument order s11, s21, s12, s22 is not row order, so S(2, 1)
        ' takes the second argument.
        S(1, 1) = s11 : S(2, 1) = s21 : S(1, 2) = s12 : S(2, 2) = s22
        Return S
    End Function

    ''' <summary>Writes S at every test frequency as frequency, S11, S21, S12, S22 (real, imaginary).</summary>
    Private Function Save(name As String, S As ComplexMatrix) As String
        ' There are 9 columns: the frequency followed by real and imaginary parts of four
        ' S-parameters. The same S is written at every frequency. The full path is returned so
        ' callers can put it straight into a text box.
        Dim A As New RealMatrix(Freqs.Length, 9)
        For i = 1 To Freqs.Length
            A(i, 1) = Freqs(i - 1)
            A.SMatrix(i) = S
        Next
        Dim p = Path.Combine(Dir, name)
        Write(A, p)
        Return p
    End Function

    ''' <summary>
    ''' BoxA and BoxB are reciprocal (S21 = S12). The DUT has S21 = 2+1i and S12 = 0.05+0.01i, so an
    ''' exchange of S21 and S12 anywhere in the chain fails the checks.
    ''' </summary>
    Private ReadOnly BoxA As ComplexMatrix = TwoPort(New Complex(0.1, 0.05), New Complex(0.9, -0.1), New Complex(0.9, -0.1), New Complex(0.05, -0.02))
    Private ReadOnly BoxB As ComplexMatrix = TwoPort(New Complex(0.08, 0.03), New Complex(0.85, 0.2), New Complex(0.85, 0.2), New Complex(-0.04, 0.06))
    Private ReadOnly DUT As ComplexMatrix = TwoPort(New Complex(0.3, -0.2), New Complex(2, 1), New Complex(0.05, 0.01), New Complex(0.4, 0.1))

    ''' <summary>
    ''' Runs Calculate with the two error boxes, the DUT measured between them and, if given, a
    ''' perturbed DUT measured the same way.
    ''' </summary>
    Private Function Calculated(Optional PerturbedDUT As Object = Nothing) As Form
        Dim form As New TransistorCal.Form1()
        form.Show()
        Item(Of ComboBox)(form, "ComboBoxEmbedNetwork").SelectedIndex = 0
        Item(Of TextBox)(form, "TextEmbed_SP1").Text = Save("A.s2p", BoxA)
        Item(Of TextBox)(form, "TextEmbed_SP2").Text = Save("B.s2p", BoxB)
        Item(Of ComboBox)(form, "ComboBoxTotal").SelectedIndex = 0
        Item(Of TextBox)(form, "TextTotal_S").Text = Save("Raw.s2p", CascadeSParams(CascadeSParams(BoxA, DUT), BoxB))
        If PerturbedDUT IsNot Nothing Then
            ' The perturbed DUT is cascaded between the same boxes, so only the DUT change
            ' separates the two raw files.
            Item(Of TextBox)(form, "TextBoxTotal_SDUTPert").Text = Save("RawPert.s2p", CascadeSParams(CascadeSParams(BoxA, CType(PerturbedDUT, ComplexMatrix)), BoxB))
        End If
        Item(Of ComboBox)(form, "ComboBoxSwitch").SelectedIndex = 1
        Dim Calculate = Item(Of Button)(form, "ButtonCalculate")
        ' Calculate must be enabled once the inputs are filled; a disabled button ignores
        ' PerformClick.
        Assert.True(Calculate.Enabled)
        Answer({}, Sub() Calculate.PerformClick())
        Return form
    End Function

    Private Shared Sub Near(expected As Double, actual As Double, what As String)
        Assert.True(Math.Abs(expected - actual) < 0.000000001, $"{what}: expected {expected}, got {actual}")
    End Sub

    <Fact>
    Public Sub CalculateRemovesTwoErrorBoxesAndResultsSaveWritesTheDUT()
        Dim form = Calculated()
        Dim outFile = Path.Combine(Dir, "Corrected.s2p")
        Answer({outFile}, Sub() Item(Of ToolStripMenuItem)(form, "SummaryToolStripMenuItem1").PerformClick())
        form.Close()

        Dim Result As New RealMatrix(1, 1, ".s2p")
        Read(Result, outFile)
        ' There is one row per frequency, and every real and imaginary part is then checked in
        ' each row.
        Assert.Equal(Freqs.Length, Result.NRows)
        For i = 1 To Freqs.Length
            Dim S = Result.SMatrix(i)
            For r = 1 To 2
                For c = 1 To 2
                    Near(DUT.Re(r, c), S.Re(r, c), $"Re S{r}{c} at row {i}")
                    Near(DUT.Im(r, c), S.Im(r, c), $"Im S{r}{c} at row {i}")
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub APerturbedDUTMeasurementGivesItsDeviationAsAJsigmaColumn()
        Dim Perturbed = DUT + TwoPort(New Complex(0.01, 0), New Complex(0, -0.02), New Complex(0.003, 0.001), New Complex(-0.005, 0.004))
        Dim form = Calculated(Perturbed)
        ' Four paths are answered in order, and only the second (Jsigma.txt) is read back.
        Dim Saved = {"Jsigma.bin", "Jsigma.txt", "JsigmaBD.bin", "JsigmaBD.txt"}.Select(Function(f) Path.Combine(Dir, "Saved" & f)).ToArray()
        Answer(Saved, Sub() Item(Of ToolStripMenuItem)(form, "JsigmaMatricesToolStripMenuItem").PerformClick())
        form.Close()

        Dim Jsigma As New RealMatrix(1, 1)
        Read(Jsigma, Saved(1))
        ' Only the first 8 of the 12 rows per block are checked. For i = 1 and k = 2, rows 17 and
        ' 18 hold S21 at 2 GHz, where the deviation is 0 - 0.02i.
        Assert.Equal(12 * Freqs.Length, Jsigma.NRows)
        ' Rows per frequency: Re/Im of S11, S12, S21, S22.
        Dim Order = {(1, 1), (1, 2), (2, 1), (2, 2)}
        For i = 0 To Freqs.Length - 1
            For k = 0 To 3
                Dim d = Perturbed(Order(k).Item1, Order(k).Item2) - DUT(Order(k).Item1, Order(k).Item2)
                Near(d.Re, Jsigma(12 * i + 2 * k + 1, 1), $"Re row {12 * i + 2 * k + 1}")
                Near(d.Im, Jsigma(12 * i + 2 * k + 2, 1), $"Im row {12 * i + 2 * k + 2}")
            Next
        Next
    End Sub
    <Fact>
    Public Sub TheMenuFileKeepsTheSettingsThroughNewAndOpen()
        Dim form As New TransistorCal.Form1()
        form.Show()
        ' Non-default choices are used so the reset by New and the restore by Open can each be
        ' seen.
        Item(Of ComboBox)(form, "ComboBoxEmbedNetwork").SelectedIndex = 4
        Item(Of TextBox)(form, "TextEmbed_Pads").Text = Save("Pads.s2p", BoxA)
        Item(Of ComboBox)(form, "ComboBoxSwitch").SelectedIndex = 0
        Dim MenuFile = Path.Combine(Dir, "Problem.cdp")
        Answer({MenuFile}, Sub() Item(Of ToolStripMenuItem)(form, "SaveAsToolStripMenuItem").PerformClick())
        Answer({}, Sub() Item(Of ToolStripMenuItem)(form, "NewToolStripMenuItem").PerformClick())
        ' After New, the embedding choice returns to index 0 and the pads path is empty.
        Assert.Equal(0, Item(Of ComboBox)(form, "ComboBoxEmbedNetwork").SelectedIndex)
        Assert.Equal("", Item(Of TextBox)(form, "TextEmbed_Pads").Text)
        Answer({MenuFile}, Sub() Item(Of ToolStripMenuItem)(form, "OpenToolStripMenuItem").PerformClick())
        form.Close()
        Assert.Equal(4, Item(Of ComboBox)(form, "ComboBoxEmbedNetwork").SelectedIndex)
        Assert.Equal(Path.Combine(Dir, "Pads.s2p"), Item(Of TextBox)(form, "TextEmbed_Pads").Text)
        ' The switch choice is restored as 0, as set before saving.
        Assert.Equal(0, Item(Of ComboBox)(form, "ComboBoxSwitch").SelectedIndex)
    End Sub

    <Fact>
    Public Sub CombiningSolutionsPlotsTheSpreadBetweenThemAsTheBetweenCurve()
        ' Two solutions at one frequency: every value 1 and 3, within columns all 0.5, so the
        ' between deviations are -1 and 1 (spread sqrt(2)) while the within curves give 0.5.
        Dim Column = Function(n As Integer, v As Double)
                         Dim M As New RealMatrix(n, 1)
                         M.Fill(v)
                         Return M
                     End Function
        ' This gives two folders, Solution1 and Solution3. Each holds one frequency and 12-row
        ' Solution, Jsigma and JsigmaBD columns.
        Dim Folders = {1.0, 3.0}.Select(Function(v)
                                            Dim f = Path.Combine(Dir, "Solution" & v)
                                            Directory.CreateDirectory(f)
                                            Write(Column(1, 1), Path.Combine(f, "Freq.txt"))
                                            Write(Column(12, v), Path.Combine(f, "Solution.txt"))
                                            Write(Column(12, 0.5), Path.Combine(f, "Jsigma.txt"))
                                            Write(Column(12, 0), Path.Combine(f, "JsigmaBD.txt"))
                                            Return f
                                        End Function).ToArray()
        Dim form As New TransistorCal.CombineSolution()
        form.Show()
        For Each f In Folders
            ' Each folder is added through its own AddToList click and answer.
            Answer({f}, Sub() Item(Of Button)(form, "AddToList").PerformClick())
        Next
        Answer({}, Sub() Item(Of Button)(form, "Calculate").PerformClick())
        Dim Plots = Application.OpenForms.OfType(Of Plot).ToArray()
        For Each Axis In {"Standard Deviation of Transmission Coefficients", "Standard Deviation of U"}
            ' The plots are told apart by their y-axis titles, and both the transmission and U
            ' plots get the same checks.
            Dim Pane = Item(Of Object)(Plots.First(Function(p) Item(Of Object)(p, "ZedGraphControl1").GraphPane.YAxis.Title.Text = Axis), "ZedGraphControl1").GraphPane
            Near(Math.Sqrt(2), Pane.CurveList("Reproducability (between)").Points(0).Y, Axis)
            Near(0.5, Pane.CurveList("Repeatability of mean (within)").Points(0).Y, Axis)
        Next
        ' ToArray copies the list first, because closing a form changes Application.OpenForms
        ' while it is being enumerated.
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
    End Sub
End Class
