''' <summary>
''' Options of the calculator's menu that Setup and the driver hand on: the repeat (after)
''' calibration in the uncertainty, the mean of the DUTs, and the multiport engine's port data.
''' </summary>
<Collection("Calibration files")>
Public Class MenuOptionTests
    ''' <summary>
    ''' Main calibration list handed to Calibrations.Menu. Each row is a standard's file name, its
    ''' standard type and an empty third field, and the four rows make a short-open-load-thru set.
    ''' </summary>
    Private Shared ReadOnly SOLT As String(,) = {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}, {"thru", "Thru", ""}}

    ''' <summary>
    ''' Writes the ideal standards with Calibrations.WriteStandard. Each termination reflects its
    ''' Item2 on both ports (short -1, open 1, load 0) and transmits nothing. The thru passes S21 =
    ''' S12 = 1 with no reflection, and the DUT follows Calibrations.Dut. Every test calls this
    ''' before it builds its menu.
    ''' </summary>
    Private Shared Sub WriteSOLT()
        For Each Standard In {("short", -1.0), ("open", 1.0), ("load", 0.0)}
            Calibrations.WriteStandard(Standard.Item1, Function(f) Calibrations.TwoPort(New Complex(Standard.Item2, 0), New Complex(0, 0), New Complex(0, 0), New Complex(Standard.Item2, 0)))
        Next
        Calibrations.WriteStandard("thru", Function(f) Calibrations.TwoPort(New Complex(0, 0), New Complex(1, 0), New Complex(1, 0), New Complex(0, 0)))
        Calibrations.WriteStandard("dut", AddressOf Calibrations.Dut)
    End Sub

    ''' <summary>
    ''' Runs Setup and the driver on Menu in a results folder of its own; returns that folder.
    ''' </summary>
    Private Shared Function Run(ByVal Menu As XmlDocument, ByVal Folder As String) As String
        ' The results folder sits beside the dut_raw file under the given name, so each test reads
        ' back only its own results.
        Dim Results As String = Path.Combine(Path.GetDirectoryName(Calibrations.FileOf("dut_raw")), Folder)
        ' Setup reads the results folder from this Text attribute, so the menu must point there
        ' before Setup runs.
        CType(Menu.SelectSingleNode("//ResultsDirectory"), XmlElement).SetAttribute("Text", Results)
        Dim Support As New VNAUncertaintySupport("", "")
        Dim ErrorReport As String = ""
        Support.Setup(0, Menu, ErrorReport, "", "")
        ' The setup report is checked before the driver runs, so a setup failure stops the test
        ' here and not inside the driver.
        Assert.Equal("", ErrorReport)
        ' The progress callback does nothing.
        Dim Driver As New UncertaintyFrameworkDriver.FrameworkDriver(Sub(Text, Value, Max)
                                                                     End Sub, "")
        Driver.RunVNACalibrationParallel(0, ErrorReport, "", Support)
        Assert.Equal("", ErrorReport)
        Return Results
    End Function

    ''' <summary>
    ''' True only if the first three frequency rows of the file match Expected(f) in all four
    ''' entries of the 2x2 S-matrix to within 1e-5 in complex magnitude. It returns False at the
    ''' first entry that differs. Expected is called with the row number as its frequency index.
    ''' </summary>
    Private Shared Function Matches(ByVal FileName As String, ByVal Expected As Func(Of Integer, ComplexMatrix)) As Boolean
        Dim Data As New RealMatrix(1, 1, "")
        Data.Read(FileName)
        For f = 1 To 3
            For i = 1 To 2
                For j = 1 To 2
                    If Abs(Expected(f)(i, j) - Data.SMatrix(f)(i, j)) > 0.00001 Then Return False
                Next
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' The repeat calibration's load is measured as an open: its calibration is off. With both
    ''' calibrations in the uncertainty the nominal run uses the main one, the sensitivity run of
    ''' "AfterCalibration" and every second Monte-Carlo run the repeat one.
    ''' </summary>
    <Fact>
    Public Sub BothCalibrationsInTheUncertaintyUseTheRepeatStandardsInTheirRuns()
        WriteSOLT()
        Dim Folder As String = Path.GetDirectoryName(Calibrations.FileOf("dut_raw"))
        ' The badload standard is given the open's raw measurement under the load's definition, so
        ' any calibration that uses it is off.
        File.Copy(Calibrations.FileOf("open_raw"), Path.Combine(Folder, "badload_raw.s2p"), True)
        File.Copy(Calibrations.FileOf("load_def"), Path.Combine(Folder, "badload_def.s2p"), True)
        ' Monte Carlo, covariance, both calibrations and both-in-the-uncertainty are checked. The
        ' fourth argument is the repeat list, in which badload stands where the load was.
        Dim Menu As XmlDocument = Calibrations.Menu(1, SOLT, "<MonteCarloAnalysisToolStripMenuItem Checked=""True""/><CovarianceAnalysisToolStripMenuItem Checked=""True""/>" &
            "<PerformBothBeforeAndAfterCalibrationsToolStripMenuItem Checked=""True""/><IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem Checked=""True""/>",
            {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"badload", "Termination (S21=S12=0)", ""}, {"thru", "Thru", ""}})
        Dim Results As String = Run(Menu, "BeforeAfter")
        ' The nominal run uses the main, correct calibration, so it recovers the true DUT.
        Assert.True(Matches(Path.Combine(Results, "dut_0.s2p"), AddressOf Calibrations.Dut))
        ' The sensitivity run of the repeat calibration uses badload, so its DUT must differ.
        Assert.False(Matches(Path.Combine(Results, "Covariance", "dut_1.s2p"), AddressOf Calibrations.Dut))
        ' The measurement file names the AfterCalibration mechanism.
        Assert.Contains("AfterCalibration", File.ReadAllText(Path.Combine(Results, "dut.meas")))
        ' Monte Carlo runs alternate: run 1 uses the main calibration and matches, and run 2 uses
        ' the repeat one and does not.
        Assert.True(Matches(Path.Combine(Results, "MonteCarlo", "dut_1.s2p"), AddressOf Calibrations.Dut))
        Assert.False(Matches(Path.Combine(Results, "MonteCarlo", "dut_2.s2p"), AddressOf Calibrations.Dut))
    End Sub

    <Fact>
    Public Sub MeanOfTheDUTsIsWrittenWithItsMeasurement()
        WriteSOLT()
        ' A second DUT whose transmission changes with the frequency index, so the mean differs
        ' from either DUT at every row.
        Dim Dut2 As Func(Of Integer, ComplexMatrix) = Function(f) Calibrations.TwoPort(New Complex(-0.3, 0), New Complex(0.2, 0.1 * f), New Complex(0.2, 0.1 * f), New Complex(0.4, -0.2))
        Calibrations.WriteStandard("dut2", Dut2)
        ' Both DUTs are listed and averaging is switched on.
        Dim Menu As XmlDocument = Calibrations.Menu(1, SOLT, "<FormAverageOfDUTMeasurementsToolStripMenuItem Checked=""True""/>", Duts:={"dut", "dut2"})
        Dim Results As String = Run(Menu, "Mean")
        ' The mean file holds the entry-by-entry average of the two DUTs' S-matrices.
        Assert.True(Matches(Path.Combine(Results, "Mean_0.s2p"), Function(f) 0.5 * (Calibrations.Dut(f) + Dut2(f))))
        Assert.True(File.Exists(Path.Combine(Results, "Mean.meas")))
    End Sub

    ''' <summary>
    ''' Stands in for the wave-matrix engine to see what its run is given.
    ''' </summary>
    Public Class WaveMatrixProbe
        Inherits CalEng_WaveMatrix
        ''' <summary>
        ''' Fields that keep what the last run was given.
        ''' </summary>
        Public Ports As Integer, Port2() As Integer
        ''' <summary>
        ''' Keeps the port count and the port-2 connections and runs no calibration.
        ''' </summary>
        Public Shadows Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList,
                                          Optional ByVal NPorts As Integer = 0, Optional ByVal Port1Connection() As Integer = Nothing, Optional ByVal Port2Connection() As Integer = Nothing)
            Ports = NPorts : Port2 = Port2Connection
        End Sub
    End Class

    <Fact>
    Public Sub MultiportEngineIsGivenThePortsAndTheStandardsPortConnections()
        WriteSOLT()
        Dim Menu As XmlDocument = Calibrations.Menu(4, SOLT)
        ' Selected index 2 gives three ports, as the assertion below expects.
        CType(Menu.SelectSingleNode("//VNANumberOfPorts"), XmlElement).SetAttribute("SelectedIndex", "2")
        ' The fourth row, the thru, has SubItem 8 set to 3. The expected connections below show it
        ' as the only standard whose port 2 is port 3, while the others keep 2.
        CType(Menu.SelectSingleNode("//BeforeCalibration/Item[@Index='3']/SubItem[@Index='8']"), XmlElement).SetAttribute("Text", "3")
        Dim Support As New VNAUncertaintySupport("", "")
        Support.Setup(0, Menu, "", "", "")
        Dim Probe As New WaveMatrixProbe
        ' The engine is replaced after Setup, so the run below reaches the probe.
        Support.myCurrentCalibrationEngine = Probe
        Support.RunCalibration(0, "", "", "", Support.MechanismListCV)
        Assert.Equal(3, Probe.Ports)
        Assert.Equal({2, 2, 2, 3}, Probe.Port2)
    End Sub
End Class
