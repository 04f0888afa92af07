Imports System.Collections.Generic
Imports System.Reflection
Imports ZedGraph
Imports Complex_Number_Class

''' <summary>
''' Each test runs on a fresh instance: the constructor writes a nominal two-port file and two
''' perturbed ones into a new folder, and Dispose closes every open form and deletes that folder.
''' The tests load these files into the Measurement form and drive it through private controls and
''' menu items reached by reflection. They then compare what it saves or plots with values worked
''' out here from the same numbers S2P writes.
''' </summary>
Public Class MeasurementTests
    Implements IDisposable
    ''' <summary>
    ''' Non-public instance members: Ctl finds the form's controls as properties with these flags,
    ''' and Synthesize and the New test read its list views as fields with them.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>
    ''' A 32-digit hexadecimal GUID in the name gives every test instance its own folder under the
    ''' test binaries, so one test's files never meet another's.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Meas" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' P1 moves the S21 real part by +0.02, and P2 moves it by -0.01 and the imaginary part by
    ''' +0.01; every expected uncertainty and covariance below comes from these deviations.
    ''' </summary>
    Private ReadOnly Nom, P1, P2 As String

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Nom = S2P("nom.s2p", 0, 0)
        P1 = S2P("p1.s2p", 0.02, 0)
        P2 = S2P("p2.s2p", -0.01, 0.01)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a snapshot because closing a form removes it from OpenForms, which would
        ' change the collection while it is being enumerated.
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
        Directory.Delete(Dir, True)
        ' Without MONO_IOMAP the program's backslash paths name entries beside Dir.
        For Each p In Directory.GetFileSystemEntries(AppDomain.CurrentDomain.BaseDirectory).Where(Function(e) Path.GetFileName(e).StartsWith(Path.GetFileName(Dir) & "\"))
            If Directory.Exists(p) Then Directory.Delete(p, True) Else File.Delete(p)
        Next
    End Sub

    ''' <summary>Three frequencies; S21 = 0.9 - 0.02 f + dR + j(-0.1 + dI), the rest fixed.</summary>
    Private Function S2P(name As String, dR As Double, dI As Double) As String
        ' Columns after the frequency are S11, S21, S12 and S22, each as real then imaginary; for
        ' example, at the first frequency with dR = 0.02 the S21 real part is 0.9 - 0.02 + 0.02 =
        ' 0.90, against 0.88 in the nominal file.
        Dim p = Path.Combine(Dir, name)
        ' Invariant formatting writes a decimal point whatever the machine's culture; the header
        ' is a Touchstone option line for GHz, S-parameters in real and imaginary form, and a 50
        ' ohm reference.
        File.WriteAllLines(p, {"# GHz S RI R 50"}.Concat(Enumerable.Range(1, 3).Select(
            Function(f) FormattableString.Invariant($"{f} 0.1 0.05 {0.9 - 0.02 * f + dR} {-0.1 + dI} 0.9 -0.1 0.12 0.04"))))
        Return p
    End Function

    Private Shared Function Ctl(Of T)(f As Form, name As String) As T
        ' GetProperty with Flags finds the control by its designer name, and the cast to T throws
        ' if the control is of another type.
        Return CType(f.GetType().GetProperty(name, Flags).GetValue(f), T)
    End Function

    Private Shared Function Load(p As String) As RealMatrix
        ' Read fills A from the file, and the tests index it from 1 with the frequency in column
        ' 1, so A(1, 4) and A(1, 5) are S21's real and imaginary parts at the first frequency.
        Dim A As New RealMatrix(1, 1)
        modComplexFunctions.Read(A, p)
        Return A
    End Function

    ''' <summary>The nominal file and the perturbed files stuffed in and saved as dut.meas, as 001 and 023 do.</summary>
    Private Function Loaded(ParamArray cv As String()) As Global.Measurement.Measurement
        ' Sensitivity files get the names m0, m1, ... in argument order; with no arguments the
        ' menu holds only the nominal file.
        Dim M As New Global.Measurement.Measurement
        M.Show()
        M.StartNewMenu("Tests", "1.0", "")
        M.StuffMainFile(Nom)
        For i = 0 To cv.Length - 1
            M.StuffCVFile(cv(i), "m" & i.ToString)
        Next
        ' The reopening tests read back the dut.meas saved here in Dir.
        M.SaveMenuHere(Path.Combine(Dir, "dut.meas"))
        Return M
    End Function

    ''' <summary>Chooses a parameter, a plot type and a curve set as the user does.</summary>
    Private Shared Sub Pick(M As Form, sParam As Integer, plotType As Integer, curves As Integer)
        ' Each SelectedIndex assignment raises that combo box's change event as a user's choice
        ' would, in the order parameter, plot type, curves; Pick(M, 1, 1, 1) selects S21, linear
        ' magnitude and the sensitivity-analysis curves.
        Ctl(Of ComboBox)(M, "SParamSelectComboBox").SelectedIndex = sParam
        Ctl(Of ComboBox)(M, "PlotTypeComboBox").SelectedIndex = plotType
        Ctl(Of ComboBox)(M, "SelectCurvesComboBox").SelectedIndex = curves
    End Sub

    ''' <summary>Synthesizes n Monte-Carlo files and returns S21 (re, im) of each at the first frequency.</summary>
    Private Shared Function Synthesize(M As Global.Measurement.Measurement, n As Integer) As Double()()
        ' The count is typed into the toolbar text box, as a user would, before the simulations
        ' are created.
        Ctl(Of ToolStripTextBox)(M, "NumberMCSims").Text = n.ToString
        M.CreateMonteCarloSimulations()
        ' The generated files are listed in this private list view, and the second column of each
        ' item holds the path that Load reads.
        Dim mc = CType(M.GetType().GetField("flvMonteCarloPerturbedSParams", Flags).GetValue(M), ListView)
        Return mc.Items.Cast(Of ListViewItem).Select(Function(it) Load(it.SubItems(1).Text)).
            Select(Function(A) New Double() {A(1, 4), A(1, 5)}).ToArray()
    End Function

    Private Shared Function Mag(re As Double, im As Double) As Double
        Return Math.Sqrt(re * re + im * im)
    End Function

    Private Shared Sub Near(expected As Double, actual As Double, tol As Double)
        Assert.True(Math.Abs(expected - actual) <= tol, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>Chooses S21, linear magnitude and the sensitivity-analysis curves, then checks what Save writes.</summary>
    Private Sub AssertS21Bounds(M As Global.Measurement.Measurement)
        ' Each expected row is frequency, nominal magnitude n, n ± u and n ± k u, where u is the
        ' root sum of squares of the two files' magnitude deviations from n.
        Pick(M, 1, 1, 1)
        Dim txt = Path.Combine(Dir, "s21.txt")
        M.SaveDataToDisk(txt)
        ' Lines starting with "!" are comment lines; each remaining line is split on tabs into
        ' numbers.
        Dim rows = File.ReadAllLines(txt).Where(Function(l) Not l.StartsWith("!")).
            Select(Function(l) l.Split(ControlChars.Tab).Select(Function(v) Double.Parse(v)).ToArray()).ToArray()
        Assert.Equal(3, rows.Length)
        Dim k = 1.9602 ' Student t at 97.5 % with 10000 degrees of freedom
        For f = 1 To 3
            Dim n = Mag(0.9 - 0.02 * f, -0.1)
            ' Worked for f = 1: n = |0.88 - 0.1j| = 0.885664, P1 gives |0.90 - 0.1j| = 0.905539
            ' and P2 gives |0.87 - 0.09j| = 0.874643, so u = sqrt(0.019875² + 0.011021²) ≈
            ' 0.022727.
            Dim u = Math.Sqrt((Mag(0.92 - 0.02 * f, -0.1) - n) ^ 2 + (Mag(0.89 - 0.02 * f, -0.09) - n) ^ 2)
            Dim expected = {f, n, n + u, n - u, n + k * u, n - k * u}
            For c = 0 To 5
                Near(expected(c), rows(f - 1)(c), 0.00001)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The new form gets all its state from the file through myOpenMenu, so any check on it tests
    ''' what the file keeps.
    ''' </summary>
    Private Function Reopened(file As String) As Global.Measurement.Measurement
        Dim M As New Global.Measurement.Measurement
        M.Show()
        M.myOpenMenu(file)
        Return M
    End Function

    <Fact>
    Public Sub OpenedMeasWritesThe95PercentBoundsOfTheS21Magnitude()
        ' The first form is closed, so only dut.meas carries the measurement to the reopened form.
        Loaded(P1, P2).Close()
        AssertS21Bounds(Reopened(Path.Combine(Dir, "dut.meas")))
    End Sub

    <Fact>
    Public Sub TwoEqualSensitivityItemsOfFourDegreesOfFreedomWidenTheBoundsByTheStudentTOfEight()
        Dim M As New Global.Measurement.Measurement
        M.Show()
        M.StartNewMenu("Tests", "1.0", "")
        M.StuffMainFile(Nom)
        ' The third argument gives each item 4 degrees of freedom; p1b holds the same numbers as
        ' P1, so the two deviations are equal.
        M.StuffCVFile(P1, "m0", 4)
        M.StuffCVFile(S2P("p1b.s2p", 0.02, 0), "m1", 4)
        M.SaveMenuHere(Path.Combine(Dir, "dut.meas"))
        Pick(M, 1, 1, 1)
        Dim txt = Path.Combine(Dir, "s21.txt")
        M.SaveDataToDisk(txt)
        Dim rows = File.ReadAllLines(txt).Where(Function(l) Not l.StartsWith("!")).
            Select(Function(l) l.Split(ControlChars.Tab).Select(Function(v) Double.Parse(v)).ToArray()).ToArray()
        ' Effective degrees of freedom (u² + u²)² / (u⁴ / 4 + u⁴ / 4) = 8.
        Dim k = 2.306004 ' Student t at 97.5 % with 8 degrees of freedom
        For f = 1 To 3
            Dim n = Mag(0.9 - 0.02 * f, -0.1)
            ' Two equal deviations add to sqrt(2) times one: at f = 1, 1.41421 × 0.019875 ≈
            ' 0.028107, so the upper bound is about 0.885664 + 2.306004 × 0.028107 ≈ 0.95048.
            Dim u = Math.Sqrt(2) * (Mag(0.92 - 0.02 * f, -0.1) - n)
            ' Only columns 4 and 5, the bounds scaled by k, are checked here.
            Near(n + k * u, rows(f - 1)(4), 0.00001)
            Near(n - k * u, rows(f - 1)(5), 0.00001)
        Next
        M.Close()
    End Sub

    <Fact>
    Public Sub ArchiveSavedAsHoldsTheDataWhenTheFilesAreGone()
        Dim A = Loaded(P1, P2)
        ' Answer is given this path together with the Save As click, so the archive is written
        ' here.
        Dim arch = Path.Combine(Dir, "dut.meas_archive")
        Answer({arch}, Sub() Ctl(Of ToolStripMenuItem)(A, "SaveAsToolStripMenuItem").PerformClick(), 2)
        A.Close()
        ' With the source files deleted, the reopened archive can give the same bounds only if it
        ' holds the data itself.
        For Each p In {Nom, P1, P2}
            File.Delete(p)
        Next
        AssertS21Bounds(Reopened(arch))
    End Sub

    <Fact>
    Public Sub NewEmptiesTheListsAndKeepsTheUnperturbedSlotForTheNextFile()
        Dim M = Loaded(P1, P2)
        ' New must empty the sensitivity list but leave one nominal item with an empty path, and
        ' StuffMainFile then fills that item.
        Ctl(Of ToolStripMenuItem)(M, "NewToolStripMenuItem").PerformClick()
        ' Reads a private ListView field by name with the same flags.
        Dim List = Function(n As String) CType(M.GetType().GetField(n, Flags).GetValue(M), ListView)
        Assert.Empty(List("flvPerturbedSParams").Items)
        Assert.Equal("", List("flvMeasSParams").Items(0).SubItems(1).Text)
        Assert.Equal("Corrected Measurement", M.Text)
        M.StuffMainFile(P1)
        Assert.Equal(P1, List("flvMeasSParams").Items(0).SubItems(1).Text)
        M.Close()
    End Sub

    <Fact>
    Public Sub MonteCarloFilesSynthesizedFromTheSensitivityAnalysisSpreadLikeIt()
        Dim M = Loaded(P1, P2)
        Dim pts = Synthesize(M, 200)
        Assert.Equal(200, pts.Length)
        Dim mean = pts.Average(Function(p) p(0))
        ' Sample standard deviation, with n - 1 = 199 in the denominator.
        Dim sd = Math.Sqrt(pts.Sum(Function(p) (p(0) - mean) ^ 2) / 199)
        ' The two real-part deviations, 0.02 and -0.01, combine to sqrt(0.0004 + 0.0001) ≈
        ' 0.02236, and the mean should sit at the nominal real part at 1 GHz, 0.88.
        Near(Math.Sqrt(0.02 ^ 2 + 0.01 ^ 2), sd, 0.004)
        Near(0.88, mean, 0.005)
        M.Close()
    End Sub

    <Fact>
    Public Sub KeysightExportHoldsTheNominalAndTheCovarianceOfTheDeviations()
        Dim M = Loaded(P1, P2)
        Dim out = Path.Combine(Dir, "dut.sdatcv")
        ' The user browses to the folder first (Mono's dialog otherwise starts in the last folder it used).
        Ctl(Of SaveFileDialog)(M, "SaveFileDialog1").InitialDirectory = Dir
        Answer({out}, Sub() Ctl(Of ToolStripMenuItem)(M, "Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem").PerformClick())
        Dim lines = File.ReadAllLines(out)
        ' The first three lines are the header, and lines(6) is taken as the first data row.
        Assert.Equal({"SDATCV", "Ports", "1" & ControlChars.Tab & "2"}, lines.Take(3))
        Dim row = lines(6).Split(ControlChars.Tab).Select(Function(v) Double.Parse(v)).ToArray()
        ' The row holds the frequency, 8 nominal values (four S-parameters as real and imaginary)
        ' and the 8 × 8 covariance matrix.
        Assert.Equal(1 + 8 + 64, row.Length)
        Near(1000000000.0, row(0), 0.001)
        ' row(3) is S21's real part, the fourth nominal value after the frequency.
        Near(0.88, row(3), 0.000000001)
        ' CV[k, i] sits at 9 + 8 (i - 1) + (k - 1); S21 real and imaginary are k = 3 and 4.
        Near(0.02 ^ 2 + 0.01 ^ 2, row(9 + 16 + 2), 0.000000001)
        ' The real-imaginary covariance is 0.02 × 0 + (-0.01) × 0.01 = -0.0001, at i = 3, k = 4.
        Near(-0.01 * 0.01, row(9 + 16 + 3), 0.000000001)
        ' The imaginary variance comes from P2 alone: 0.01² = 0.0001, at i = k = 4.
        Near(0.01 ^ 2, row(9 + 24 + 3), 0.000000001)
        M.Close()
    End Sub

    <Fact>
    Public Sub SummaryAndVnaDefinitionsAreWrittenFromTheNominalTwoPort()
        Dim M = Loaded()
        Answer({Dir}, Sub() Ctl(Of ToolStripMenuItem)(M, "SaveAsVNADefinitionsToolStripMenuItem").PerformClick())
        ' The program joins folder and name with a backslash, as the test does here.
        Dim RS = Load(Dir & "\dut_Definition_RS.s1p")
        ' The RS one-port holds the nominal S11, 0.1 + 0.05j, as real and imaginary parts in
        ' columns 2 and 3.
        Near(0.1, RS(1, 2), 0.000000001)
        Near(0.05, RS(1, 3), 0.000000001)
        Assert.True(File.Exists(Dir & "\dut_Definition_PNA.dat") And File.Exists(Dir & "\dut_Definition_WinCal.s4p"))
        Answer({Dir}, Sub() Ctl(Of ToolStripMenuItem)(M, "SaveAllToolStripMenuItem").PerformClick())
        ' Row 2, column 4 is S21's real part at 2 GHz: 0.9 - 0.02 × 2 = 0.86.
        Near(0.86, Load(Dir & "\dut.s2p")(2, 4), 0.000000001)
        Assert.True(File.Exists(Dir & "\PhasePlot.png") And File.Exists(Dir & "\MagnitudePlot.png"))
        M.Close()
    End Sub

    <Fact>
    Public Sub SmithChartEllipsesEncloseTheMonteCarloPointsAtTheFirstFrequency()
        Dim M = Loaded(P1, P2)
        Dim pts = Synthesize(M, 50)
        ' Curve set 10 shows the S21 confidence-region curves looked up by title below.
        Pick(M, 1, 1, 10)
        Dim pane = Ctl(Of ZedGraphControl)(M, "ZedGraphControl1").GraphPane
        Dim mx = pts.Average(Function(p) p(0)), my = pts.Average(Function(p) p(1))
        ' Sample variances here and the covariance on the next line are taken over the points'
        ' real and imaginary parts, dividing by n - 1 = 49.
        Dim cxx = pts.Sum(Function(p) (p(0) - mx) ^ 2) / 49, cyy = pts.Sum(Function(p) (p(1) - my) ^ 2) / 49
        Dim cxy = pts.Sum(Function(p) (p(0) - mx) * (p(1) - my)) / 49
        ' md below is the squared Mahalanobis distance, using the inverse covariance [cyy, -cxy;
        ' -cxy, cxx] / det.
        Dim det = cxx * cyy - cxy * cxy
        Dim md = Function(x As Double, y As Double) ((x - mx) ^ 2 * cyy - 2 * (x - mx) * (y - my) * cxy + (y - my) ^ 2 * cxx) / det
        ' A curve passes only if every point lies on one level of md, within a relative 1e-6 of
        ' its first point's value, which makes it an ellipse of this covariance around the mean;
        ' that level is returned.
        Dim CurveCond = Function(title As String)
                            Dim c = pane.CurveList(title)
                            Dim d = Enumerable.Range(0, c.Points.Count).Select(Function(i) md(c.Points(i).X, c.Points(i).Y)).ToArray()
                            Assert.All(d, Sub(v) Near(d(0), v, d(0) * 0.000001))
                            Return d(0)
                        End Function
        ' Nonparametric: the points up to rank n - CInt(n alpha) lie inside, alpha = 1 - 95 / 100.
        Dim np = CurveCond("S21 95% confidence region (nonparametric)")
        ' The relative 1e-9 lets a point lying on the curve count as inside despite rounding.
        Assert.Equal(50 - CInt(50 * (1 - 95 / 100)), pts.Count(Function(p) md(p(0), p(1)) <= np * (1 + 0.000000001)))
        ' Gaussian: (n - 1) 2 / (n - 2) F(2, n - 2; 95 %), where F(2, d; p) = d / 2 ((1 - p)^(-2 / d) - 1).
        Near(49 * 2 / 48 * 24 * (0.05 ^ (-1 / 24) - 1), CurveCond("S21 95% confidence region (Gaussian)"), 0.001)
        M.Close()
    End Sub

    <Fact>
    Public Sub HistogramCountsTheMonteCarloMagnitudesAndThePdfOptionNormalisesThem()
        Dim M = Loaded(P1, P2)
        Dim pts = Synthesize(M, 50)
        ' Curve set 11 is the histogram of the Monte-Carlo magnitudes.
        Pick(M, 1, 1, 11)
        Dim pane = Ctl(Of ZedGraphControl)(M, "ZedGraphControl1").GraphPane
        Dim h = pane.CurveList(0)
        Dim ys = Enumerable.Range(0, h.Points.Count).Select(Function(i) h.Points(i).Y).ToArray()
        Assert.Equal("Number of Occurrences", h.Label.Text)
        ' The histogram has 20 bins whose counts add up to the 50 draws, and its first and last X
        ' are the smallest and largest magnitudes.
        Assert.Equal(20, h.Points.Count)
        Near(50, ys.Sum(), 0.000000001)
        Near(pts.Min(Function(p) Mag(p(0), p(1))), h.Points(0).X, 0.000000001)
        Near(pts.Max(Function(p) Mag(p(0), p(1))), h.Points(19).X, 0.000000001)
        ' Setting Checked must replace the curve, so it is fetched again below.
        Ctl(Of ToolStripMenuItem)(M, "PlotProbabilityDensityFunctionToolStripMenuItem").Checked = True
        h = pane.CurveList(0)
        Assert.Equal("Monte-Carlo pdf estimate", h.Label.Text)
        ' A density sums to 1 once each bin height is multiplied by the bin width, taken here as
        ' the spacing of the first two X values.
        Near(1, Enumerable.Range(0, 20).Sum(Function(i) h.Points(i).Y) * (h.Points(1).X - h.Points(0).X), 0.000000001)
        M.Close()
    End Sub
End Class
