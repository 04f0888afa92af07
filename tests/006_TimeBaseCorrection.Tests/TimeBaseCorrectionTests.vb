''' <summary>
''' Writes three scope files whose samples were taken on a sinusoidally distorted time base, runs
''' Calculate on the saved form, and checks that each corrected waveform matches the undistorted one
''' on a new time grid. Distortion and Waveform serve both to generate the files and to check the
''' results.
''' </summary>
Public Class TimeBaseCorrectionTests
    ''' <summary>The scope's time-base distortion: sample k is taken at t - Distortion(t).</summary>
    Private Shared Function Distortion(t As Double) As Double
        ' Amplitude 0.01 and period 10; samples 0.01 apart from 0 to 10 cover exactly one period.
        Return 0.01 * Math.Sin(2 * Math.PI * t / 10)
    End Function

    Private Shared Function Waveform(t As Double) As Double
        Return Math.Sin(2 * Math.PI * 0.3 * t)
    End Function

    <Fact>
    Public Sub CalculateCorrectsTheTimeBaseOfEachScopeFile()
        ' Not under the temporary folder, where the program asks before saving a menu.
        Dim Dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TBC" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim form As New Global.TimeBaseCorrection.TBC()
        form.Show()
        ' Three repeated scope measurements at 1 GHz: time, I, Q and the measured waveform.
        Dim Scope = form.GetType().GetField("flvScopeMeasurements", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
        For n = 1 To 3
            Dim Rows As New List(Of String)
            For k = 0 To 1000
                Dim t = k * 0.01, Tau = t - Distortion(t)
                ' The round-trip "R" format with the invariant culture keeps every digit and a '.'
                ' separator whatever the machine's locale.
                Rows.Add(String.Join(vbTab, {t, Math.Cos(2 * Math.PI * Tau), Math.Sin(2 * Math.PI * Tau), Waveform(Tau)}.Select(Function(x) x.ToString("R", Globalization.CultureInfo.InvariantCulture))))
            Next
            Dim FileName = Path.Combine(Dir, "Scope" & n & ".dat")
            File.WriteAllLines(FileName, Rows)
            Scope.AddToList(FileName)
        Next
        Item(Of TextBox)(form, "TextBox_MeasFreq").Text = "1"
        Item(Of ToolStripTextBox)(form, "StartTime").Text = "1"
        Item(Of ToolStripTextBox)(form, "TimeStep").Text = "0.05"
        ' The grid runs 1, 1.05, … up to 1 + 99·0.05 = 5.95, which is the grid the check loop
        ' below rebuilds.
        Item(Of ToolStripTextBox)(form, "NumberOfTimeGridPoints").Text = "100"
        Answer({Path.Combine(Dir, "run.tbc")}, Sub() Item(Of ToolStripMenuItem)(form, "SaveAsToolStripMenuItem").PerformClick())
        Dim Calculate = Item(Of ToolStripMenuItem)(form, "CalculateToolStripMenuItem")
        Assert.True(Calculate.Enabled)
        Answer({}, Sub() Calculate.PerformClick())
        form.Close()

        For n = 1 To 3
            Dim Corrected As New RealMatrix(1, 1)
            Read(Corrected, Path.Combine(Dir, "run_tbc_Results", "BeforeAveraging", "Meas_" & n & ".waveform"))
            Assert.Equal(100, Corrected.NRows)
            For k = 1 To 100
                Dim t = 1 + (k - 1) * 0.05
                ' Without correction the error could reach 2π·0.3·0.01 ≈ 0.019, so the 0.001 bound
                ' tells corrected data from uncorrected data.
                Assert.True(Math.Abs(Corrected(k, 2) - Waveform(t)) < 0.001, $"file {n} at {t}: {Corrected(k, 2)} against {Waveform(t)}")
            Next
        Next
        Directory.Delete(Dir, True)
    End Sub
End Class
