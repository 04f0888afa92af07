''' <summary>
''' Multiline TRL through the calculator's Calibrate path with Monte-Carlo on.
''' </summary>
<Collection("Calibration files")>
Public Class MultilineTRLMonteCarloTests
    ''' <summary>
    ''' The port-2 error box carries an extra half wave (S24 and S42 negated), so every measured
    ''' transmission is negated; the perturbed runs must keep the nominal run's signs.
    ''' </summary>
    <Fact>
    Public Sub MultilineTRLWithMonteCarloReportsNoErrorOnCleanInput()
        ' The reflect standard is a short on both ports.
        Calibrations.WriteStandard("short", Function(f) Calibrations.TwoPort(New Complex(-1, 0), New Complex(0, 0), New Complex(0, 0), New Complex(-1, 0)))
        Calibrations.WriteStandard("dut", AddressOf Calibrations.Dut)
        For Each L In {("thru", 0.0), ("line08", 0.8), ("line22", 2.2)}
            ' The per-step transmission of a lossless line of length L.Item2. Raising it to the
            ' f-th power gives a phase that grows linearly with the frequency index, and the thru,
            ' with length 0, gives T = 1.
            Dim T As Complex = Exp(New Complex(0, -2 * Math.PI * 0.01 * L.Item2 / 0.299792458))
            Calibrations.WriteStandard(L.Item1, Function(f) Calibrations.TwoPort(New Complex(0, 0), T ^ f, T ^ f, New Complex(0, 0)))
        Next
        For Each Name In {"thru", "line08", "line22", "dut"}
            Dim Raw As New RealMatrix(1, 1, "")
            Raw.Read(Calibrations.FileOf(Name & "_raw"))
            ' Columns 4 to 7 hold S21 and S12 as real and imaginary pairs. Negating them flips the
            ' sign of every measured transmission and leaves the reflections unchanged.
            For Col = 4 To 7 : Raw.Vector(Col) = -Raw.Vector(Col) : Next
            Raw.Write(Calibrations.FileOf(Name & "_raw"))
        Next
        ' The third field of each row is the line length, in the same units as the lengths above.
        Dim Menu As XmlDocument = Calibrations.Menu(5, {{"thru", "Thru", "0"}, {"line08", "Line (gamma unknown)", "0.8"}, {"line22", "Line (gamma unknown)", "2.2"}, {"short", "Reflect (S11=S22)", "0"}},
            "<MonteCarloAnalysisToolStripMenuItem Checked=""True""/>")
        Dim Support As New VNAUncertaintySupport("", "")
        Dim ErrorReport As String = ""
        Support.Setup(0, Menu, ErrorReport, "", "")
        Dim Driver As New UncertaintyFrameworkDriver.FrameworkDriver(Sub(Text, Value, Max)
                                                                     End Sub, "")
        Driver.RunVNACalibrationParallel(0, ErrorReport, "", Support)
        Assert.Equal("", ErrorReport)
        Dim Nominal As New RealMatrix(1, 1, "")
        Nominal.Read(Path.Combine(Support.ResultsDirectory_Text, "dut_0.s2p"))
        ' The nominal S21 at frequency row 3 must match the true DUT despite the negated
        ' transmissions, so the calibration has resolved the sign.
        Assert.True(Abs(Calibrations.Dut(3)(2, 1) - Nominal.SMatrix(3)(2, 1)) < 0.00001)
        ' A second Monte Carlo result exists, so the perturbed runs finished without error.
        Assert.True(File.Exists(Path.Combine(Support.ResultsDirectory_Text, "MonteCarlo", "dut_2.s2p")))
    End Sub
End Class
