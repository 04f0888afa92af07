''' <summary>
''' The calculator's Calibrate path: menu, Setup, then the framework driver's calibration run.
''' </summary>
<Collection("Calibration files")>
Public Class CalibratePathTests
    <Fact>
    Public Sub SOLTMenuWritesTheCorrectedDUTAndItsPerturbations()
        ' Each reflect standard is a two-port with the same reflection on both ports and no
        ' transmission.
        For Each Standard In {("short", -1.0), ("open", 1.0), ("load", 0.0)}
            Calibrations.WriteStandard(Standard.Item1, Function(f) Calibrations.TwoPort(New Complex(Standard.Item2, 0), New Complex(0, 0), New Complex(0, 0), New Complex(Standard.Item2, 0)))
        Next
        Calibrations.WriteStandard("thru", Function(f) Calibrations.TwoPort(New Complex(0, 0), New Complex(1, 0), New Complex(1, 0), New Complex(0, 0)))
        Calibrations.WriteStandard("dut", AddressOf Calibrations.Dut)
        ' The thru's length parameter is a mechanism of the menu: one sensitivity run.
        Dim Menu As XmlDocument = Calibrations.Menu(1, {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}, {"thru", "Thru", "0.5"}},
            "<MonteCarloAnalysisToolStripMenuItem Checked=""True""/><CovarianceAnalysisToolStripMenuItem Checked=""True""/><RunCalculationsInParallel Checked=""True""/>")
        ' Menu writes the thru's 0.5 length to thru_length.parameter, and Extra switches on the
        ' Monte Carlo, covariance and parallel runs.
        Dim Support As New VNAUncertaintySupport("", "")
        Dim ErrorReport As String = ""
        Support.Setup(0, Menu, ErrorReport, "", "")
        ' The progress callback does nothing.
        Dim Driver As New UncertaintyFrameworkDriver.FrameworkDriver(Sub(Text, Value, Max)
                                                                     End Sub, "")
        Driver.RunVNACalibrationParallel(0, ErrorReport, "", Support)
        Assert.Equal("", ErrorReport)
        Dim Results As String = Support.ResultsDirectory_Text
        Dim Nominal As New RealMatrix(1, 1, "")
        ' dut_0 is the nominal corrected result; it must give back Dut to within 1e-5.
        Nominal.Read(Path.Combine(Results, "dut_0.s2p"))
        For f = 1 To 3
            For i = 1 To 2
                For j = 1 To 2
                    Assert.True(Abs(Calibrations.Dut(f)(i, j) - Nominal.SMatrix(f)(i, j)) < 0.00001)
                Next
            Next
        Next
        ' The single mechanism gives dut_1 under Covariance; a Monte Carlo result named dut_2 is
        ' expected under MonteCarlo and must be listed in dut.meas.
        Assert.True(File.Exists(Path.Combine(Results, "Covariance", "dut_1.s2p")))
        Assert.True(File.Exists(Path.Combine(Results, "MonteCarlo", "dut_2.s2p")))
        Assert.Contains("dut_2.s2p", File.ReadAllText(Path.Combine(Results, "dut.meas")))
    End Sub
End Class
