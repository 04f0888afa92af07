''' <summary>
''' A known error box is put around each standard's definition and around a DUT; the menu of the
''' VNA Uncertainty Calculator naming those files goes through Setup to the engine, whose error box
''' must be the one put in, and whose correction of the DUT must give the DUT back.
''' </summary>
<Collection("Calibration files")>
Public Class Calibrations
    ''' <summary>
    ''' Shared by every test of this class and of CalibratePathTests; because both classes are in
    ''' one xUnit collection, those tests run one after another, so they can reuse the same file
    ''' names. It is set once per process, so files from earlier tests stay in it.
    ''' </summary>
    Private Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "vnacal_" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Frequencies 1, 2 and 3 (GHz), one row each in every file written here.
    ''' </summary>
    Private Const NFreq As Integer = 3

    Private Shared Function C(ByVal Re As Double, ByVal Im As Double) As Complex
        Return New Complex(Re, Im)
    End Function

    ''' <summary>
    ''' The error box at frequency f (GHz): SE11, SE33, SE13 = SE31 on port 1; SE22, SE44, SE24, SE42 on port 2.
    ''' </summary>
    Friend Shared Function ErrorBox(ByVal f As Integer) As ComplexMatrix
        ' Every other entry stays zero, so there are no crosstalk terms such as SE(1,2). Several
        ' terms grow with f, so each frequency has its own box. Port 1 is reciprocal (SE13 = SE31)
        ' and port 2 is not (SE24 ≠ SE42). At f = 2, SE11 = 0.05+0.06j and SE13 = 0.9+0.2j.
        Dim SE As New ComplexMatrix(4, 4)
        SE.Fill(0.0)
        SE(1, 1) = C(0.05, 0.03 * f) : SE(3, 3) = C(0.1, -0.05) : SE(1, 3) = C(0.9, 0.1 * f) : SE(3, 1) = SE(1, 3)
        SE(2, 2) = C(-0.04, 0.02) : SE(4, 4) = C(0.08, 0.06 * f) : SE(2, 4) = C(0.85, -0.2 * f) : SE(4, 2) = C(0.95, 0.05)
        Return SE
    End Function

    ''' <summary>
    ''' A 1x1 matrix holding one reflection.
    ''' </summary>
    Friend Shared Function One(ByVal S11 As Complex) As ComplexMatrix
        Dim S As New ComplexMatrix(1, 1)
        S(1, 1) = S11
        Return S
    End Function

    ''' <summary>
    ''' The arguments come in Touchstone order: S11, S21, S12, S22.
    ''' </summary>
    Friend Shared Function TwoPort(ByVal S11 As Complex, ByVal S21 As Complex, ByVal S12 As Complex, ByVal S22 As Complex) As ComplexMatrix
        Dim S As New ComplexMatrix(2, 2)
        S(1, 1) = S11 : S(2, 1) = S21 : S(1, 2) = S12 : S(2, 2) = S22
        Return S
    End Function

    ''' <summary>
    ''' Writes the definition (Name_def) and, through the error box, the raw measurement (Name_raw);
    ''' a one-port sees the port-1 box only.
    ''' </summary>
    Friend Shared Sub WriteStandard(ByVal Name As String, ByVal Actual As Func(Of Integer, ComplexMatrix))
        Directory.CreateDirectory(Dir)
        ' Removes earlier files of this name so that FileOf finds only the new one: the DUT is
        ' written as dut_raw.s1p in the one-port test and as dut_raw.s2p in the others, and with
        ' both present FileOf would take whichever comes first.
        For Each Old As String In Directory.GetFiles(Dir, Name & "_*.s*p") : File.Delete(Old) : Next
        ' The port count, 1 or 2, comes from the matrix at f = 1.
        Dim NPorts As Integer = Actual(1).NRows
        Dim Ext As String = ".s" & NPorts & "p"
        Dim Freq As New RealMatrix(NFreq, 1)
        For f = 1 To NFreq : Freq(f, 1) = f : Next
        Dim ML As New MechanismList(Freq, 1, 0)
        ' For one-port standards the box is a 2-port (9 columns) built from the port-1 terms;
        ' otherwise it is the full 4-port (33 columns).
        Dim Box As New RealMatrix(NFreq, If(NPorts = 1, 9, 33), If(NPorts = 1, ".s2p", ".s4p"))
        ' 1 + 2N² columns: 3 for a one-port, 9 for a two-port.
        Dim Data As New RealMatrix(NFreq, 1 + 2 * NPorts * NPorts, Ext)
        For f = 1 To NFreq
            Box(f, 1) = f : Data(f, 1) = f
            Dim SE As ComplexMatrix = ErrorBox(f)
            ' For a one-port the 2x2 box is SE11, SE31 as S21, SE13 as S12, and SE33.
            Box.SMatrix(f) = If(NPorts = 1, TwoPort(SE(1, 1), SE(3, 1), SE(1, 3), SE(3, 3)), SE)
            Data.SMatrix(f) = Actual(f)
        Next
        ML.PreSolution = Box
        ' Written before the box is applied, so _def holds the standard itself.
        Data.Write(Path.Combine(Dir, Name & "_def" & Ext))
        ' Two-ports are taken through the box by UnCalibrate; one-ports by the closed form in the
        ' next loop.
        If NPorts = 2 Then Data.UnCalibrate(ML, False)
        For f = 1 To NFreq
            Dim SE As ComplexMatrix = ErrorBox(f), G As Complex = Actual(f)(1, 1)
            ' Measured = SE11 + SE13·SE31·G/(1 - SE33·G). For the short at f = 1, SE13·SE31 =
            ' 0.80+0.18j and 1 - SE33·(-1) = 1.1-0.05j, giving about -0.668-0.166j.
            If NPorts = 1 Then Data.SMatrix(f) = One(SE(1, 1) + SE(1, 3) * SE(3, 1) * G / (1 - SE(3, 3) * G))
        Next
        Data.Write(Path.Combine(Dir, Name & "_raw" & Ext))
    End Sub

    Friend Shared Function FileOf(ByVal Name As String) As String
        ' Returns the first file in Dir named Name with any extension, e.g. short_def.s2p for
        ' "short_def"; with no match, index 0 throws.
        Return Directory.GetFiles(Dir, Name & ".*")(0)
    End Function

    ''' <summary>
    ''' A length parameter (cm) as the Parameter program saves it.
    ''' </summary>
    Friend Shared Function WriteLength(ByVal Name As String, ByVal cm As Double) As String
        ' Writes Name.parameter in Dir and returns its path; cm is concatenated in the current
        ' culture's number format.
        Dim FileName As String = Path.Combine(Dir, Name & ".parameter")
        File.WriteAllText(FileName, "<Parameter><MenuStripTextBoxes><UpperGaussianLimit Text=""""/><LowerGaussianLimit Text=""""/></MenuStripTextBoxes>" &
            "<MenuStripItems><OverrideUniqueName Checked=""False""/></MenuStripItems><Controls><MechanismValue ControlText=""" & cm & """/>" &
            "<Units SelectedIndex=""1""/><MechanismName ControlText=""" & Name & """/><MakeMeRandom Checked=""False""/><AllowCalAlgToVary Checked=""False""/>" &
            "<DescriptiveName ControlText=""""/><DistributionType SelectedIndex=""0""/><DistributionLimits ControlText=""0.01""/></Controls></Parameter>")
        Return FileName
    End Function

    ''' <summary>
    ''' The calculator's menu: engine, standards (name, type, length file), those of the after
    ''' calibration if any, and the DUTs (default "dut").
    ''' </summary>
    Friend Shared Function Menu(ByVal Engine As Integer, ByVal Standards As String(,), Optional ByVal Extra As String = "", Optional ByVal After As String(,) = Nothing, Optional ByVal Duts As String() = Nothing) As XmlDocument
        Dim Doc As New XmlDocument
        ' Without a list there is one DUT named dut, whose dut_raw file must already exist because
        ' FileOf looks it up.
        If Duts Is Nothing Then Duts = {"dut"}
        Dim DutItems As String = ""
        For i = 0 To Duts.Length - 1
            ' Each DUT item holds two subitems: the name, then its raw file.
            DutItems &= "<Item Index=""" & i & """ Text=""" & Duts(i) & """ Count=""2""><SubItem Index=""0"" Text=""" & Duts(i) & """/><SubItem Index=""1"" Text=""" & FileOf(Duts(i) & "_raw") & """/></Item>"
        Next
        ' Results go to Results plus the engine index, e.g. Results6 for engine 6. Extra is
        ' spliced into MenuStripItems as written, and AfterCalibration appears only when After is
        ' given.
        Doc.LoadXml("<VNAUncertaintyCalculator><MenuStripTextBoxes><ResultsDirectory Text=""" & Path.Combine(Dir, "Results" & Engine) & """/><NumberMonteCarloSimulations Text=""2""/></MenuStripTextBoxes>" &
                    "<MenuStripComboBoxes/><MenuStripItems>" & Extra & "</MenuStripItems><Controls><CalibrationEngine SelectedIndex=""" & Engine & """/><VNANumberOfPorts SelectedIndex=""0""/>" &
                    StandardList("BeforeCalibration", Standards) & If(After Is Nothing, "", StandardList("AfterCalibration", After)) &
                    "<DUTMeasurements Count=""" & Duts.Length & """>" & DutItems & "</DUTMeasurements></Controls></VNAUncertaintyCalculator>")
        ' The document goes through ExpandXMLMenu before Setup sees it.
        CustomFormControls.MenuModule.ExpandXMLMenu(Doc)
        Return Doc
    End Function

    Private Shared Function StandardList(ByVal Name As String, ByVal Standards As String(,)) As String
        Dim Items As String = ""
        For i = 0 To Standards.GetLength(0) - 1
            Dim Length As String = ""
            ' Only a non-empty third entry writes a length file, named e.g. thru_length.parameter;
            ' CDbl reads the entry in the current culture.
            If Standards(i, 2) <> "" Then Length = WriteLength(Standards(i, 0) & "_length", CDbl(Standards(i, 2)))
            ' Nine subitems, in this order: name, definition file, type, empty, length file,
            ' empty, raw file, then 1 and 2.
            Dim SubItems() As String = {Standards(i, 0), FileOf(Standards(i, 0) & "_def"), Standards(i, 1), "", Length, "", FileOf(Standards(i, 0) & "_raw"), "1", "2"}
            Items &= "<Item Index=""" & i & """ Text=""" & Standards(i, 0) & """ Count=""9"">"
            For j = 0 To 8
                Items &= "<SubItem Index=""" & j & """ Text=""" & SubItems(j) & """/>"
            Next
            Items &= "</Item>"
        Next
        ' Count is the number of rows in Standards.
        Return "<" & Name & " Count=""" & Standards.GetLength(0) & """>" & Items & "</" & Name & ">"
    End Function

    Friend Shared Function Dut(ByVal f As Integer) As ComplexMatrix
        ' The DUT is frequency dependent and non-reciprocal (S21 ≠ S12), so a correction that
        ' swapped or averaged the transmissions would not give it back.
        Return TwoPort(C(0.2, 0.1 * f), C(0.6, -0.3), C(0.55, -0.25), C(-0.1, 0.05 * f))
    End Function

    Private Shared Function Reflect(ByVal G1 As Complex, ByVal G2 As Complex) As Func(Of Integer, ComplexMatrix)
        ' Reflections G1 on port 1 and G2 on port 2, with no transmission.
        Return Function(f) TwoPort(G1, C(0, 0), C(0, 0), G2)
    End Function

    Private Shared Function Line(ByVal cm As Double) As Func(Of Integer, ComplexMatrix)
        ' A matched line of length cm with phase -2π·f·l/c, where f is in GHz, l in metres and c =
        ' 0.299792458 m/ns. Line(0) is the ideal thru; Line(5) at f = 2 gives -2π·2·0.05/0.2998 ≈
        ' -2.10 rad, about -120°.
        Return Function(f) TwoPort(C(0, 0), Exp(C(0, -2 * Math.PI * f * 0.01 * cm / 0.299792458)), Exp(C(0, -2 * Math.PI * f * 0.01 * cm / 0.299792458)), C(0, 0))
    End Function

    Private Shared Sub Near(ByVal Expected As Complex, ByVal Actual As Complex, Optional ByVal Tolerance As Double = 0.000001)
        ' Compares the modulus of the complex difference with Tolerance.
        Assert.True(Abs(Expected - Actual) < Tolerance, "expected " & Expected.Re & "+j" & Expected.Im & ", got " & Actual.Re & "+j" & Actual.Im)
    End Sub

    ''' <summary>
    ''' Setup, then the engine's nominal run; the reflection terms of the recovered box and the
    ''' corrected DUT are compared with those put in.
    ''' </summary>
    Private Shared Sub Calibrate(ByVal Engine As Integer, ByVal Standards As String(,), Optional ByVal OnePort As Boolean = False, Optional ByVal Tolerance As Double = 0.000001, Optional ByVal DLLPath As String = "")
        ' The DUT is rewritten for each run; a one-port run keeps only Dut's S11.
        WriteStandard("dut", If(OnePort, Function(f) One(Dut(f)(1, 1)), AddressOf Dut))
        Dim Support As New VNAUncertaintySupport("", "")
        Dim ErrorReport As String = ""
        Support.Setup(0, Menu(Engine, Standards), ErrorReport, DLLPath, Dir)
        Assert.Equal("", ErrorReport)
        Dim ML As MechanismList = Support.MechanismListCV
        ' RunCalibration is called directly rather than through the driver, so the results folder
        ' is created here first.
        Directory.CreateDirectory(Support.ResultsDirectory_Text)
        Support.myCurrentCalibrationEngine.RunCalibration(0, "", Support.ResultsDirectory_Text, Support.ResultsDirectory_Text, ML)
        Assert.False(ML.FatalError, ML.ErrorReport)
        For f = 1 To NFreq
            ' Only the terms a calibration determines are compared: the reflection terms and the
            ' products of the transmission terms, never each transmission term alone.
            Dim SE As ComplexMatrix = ErrorBox(f), Found As ComplexMatrix = ML.PreSolution_SMatrix(f)
            Near(SE(1, 1), Found(1, 1), Tolerance)
            If OnePort Then
                ' A one-port box is 2x2, so SE33 sits at (2,2) and the transmission product at
                ' (1,2)·(2,1).
                Near(SE(3, 3), Found(2, 2), Tolerance)
                Near(SE(1, 3) * SE(3, 1), Found(1, 2) * Found(2, 1), Tolerance)
            Else
                Near(SE(3, 3), Found(3, 3), Tolerance) : Near(SE(2, 2), Found(2, 2), Tolerance) : Near(SE(4, 4), Found(4, 4), Tolerance)
                Near(SE(1, 3) * SE(3, 1), Found(1, 3) * Found(3, 1), Tolerance)
                Near(SE(2, 4) * SE(4, 2), Found(2, 4) * Found(4, 2), Tolerance)
            End If
        Next
        ' The DUT's raw data are read, corrected with the recovered boxes and the engine's
        ' crosstalk model, and must then match Dut term by term.
        Dim Corrected As RealMatrix = Support.DUTMeasurements(0).getSParams(ML)
        Corrected.Calibrate(ML, Support.myCurrentCalibrationEngine.InternalCrosstalkModel)
        For f = 1 To NFreq
            For i = 1 To If(OnePort, 1, 2)
                For j = 1 To If(OnePort, 1, 2)
                    Near(Dut(f)(i, j), Corrected.SMatrix(f)(i, j), Tolerance)
                Next
            Next
        Next
    End Sub

    Private Shared Sub WriteSOL(ByVal OnPort2 As Boolean)
        For Each Standard In {("short", -1.0), ("open", 1.0), ("load", 0.0)}
            ' The port-2 variant writes two-port short, open and load with the same reflection on
            ' both ports; otherwise it writes one-port short1, open1 and load1, the names the
            ' one-port menus use.
            If OnPort2 Then
                WriteStandard(Standard.Item1, Reflect(C(Standard.Item2, 0), C(Standard.Item2, 0)))
            Else
                WriteStandard(Standard.Item1 & "1", Function(f) One(C(Standard.Item2, 0)))
            End If
        Next
    End Sub

    <Fact>
    Public Sub SOLRecoversTheOnePortErrorBox()
        WriteSOL(False)
        ' Engine index 3 with the three one-port standards; OnePort makes Calibrate check the 2x2
        ' box and S11 only.
        Calibrate(3, {{"short1", "Termination on port 1", ""}, {"open1", "Termination on port 1", ""}, {"load1", "Termination on port 1", ""}}, True)
    End Sub

    <Fact>
    Public Sub SOLTRecoversTheErrorBoxes()
        WriteSOL(True)
        WriteStandard("thru", Line(0))
        Calibrate(1, {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}, {"thru", "Thru", ""}})
    End Sub

    ''' <summary>
    ''' The first engine of the user DLL comes after the seven built-in ones.
    ''' </summary>
    <Fact>
    Public Sub UserDLLEngineRecoversTheErrorBoxes()
        WriteSOL(True)
        WriteStandard("thru", Line(0))
        Calibrate(7, {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}, {"thru", "Thru", ""}},
                  DLLPath:=Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UserDLL.dll"))
    End Sub

    <Fact>
    Public Sub LSRecoversTheErrorBoxes()
        WriteSOL(True)
        WriteStandard("thru", Line(0))
        ' The same standards as the SOLT test, but with the thru listed first.
        Calibrate(6, {{"thru", "Thru", ""}, {"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}})
    End Sub

    ''' <summary>
    ''' Terminations whose defined reflections differ between the ports: each port's rows must use
    ''' that port's definition.
    ''' </summary>
    <Fact>
    Public Sub LSRecoversTheErrorBoxesFromDifferentReflectsOnEachPort()
        ' Each termination has different reflections at its two ports; shortopen, for example, is
        ' -1 on port 1 and +1 on port 2.
        WriteStandard("shortopen", Reflect(C(-1, 0), C(1, 0)))
        WriteStandard("openshort", Reflect(C(1, 0), C(-1, 0)))
        WriteStandard("mismatch", Reflect(C(0.2, 0.1), C(-0.3, 0.2)))
        WriteStandard("thru", Line(0))
        Calibrate(6, {{"thru", "Thru", ""}, {"shortopen", "Termination (S21=S12=0)", ""}, {"openshort", "Termination (S21=S12=0)", ""}, {"mismatch", "Termination (S21=S12=0)", ""}})
    End Sub

    ''' <summary>
    ''' A 5 cm line as the reciprocal thru turns its transmission past ninety degrees at 2 and 3 GHz.
    ''' </summary>
    <Fact>
    Public Sub UserDLLEngineRecoversTheErrorBoxesWithALongReciprocalThru()
        WriteSOL(True)
        WriteStandard("line5", Line(5))
        Calibrate(7, {{"short", "Termination (S21=S12=0)", ""}, {"open", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}, {"line5", "Reciprocal thru", ""}},
                  DLLPath:=Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UserDLL.dll"))
    End Sub

    <Fact>
    Public Sub TSMRecoversTheErrorBoxes()
        WriteSOL(True)
        WriteStandard("thru", Line(0))
        ' Only thru, short and load; there is no open.
        Calibrate(2, {{"thru", "Thru", ""}, {"short", "Termination (S21=S12=0)", ""}, {"load", "Termination (S21=S12=0)", ""}})
    End Sub

    ''' <summary>
    ''' Too few standards for the fit: the engine's message is shown and the run stops with FatalError
    ''' and that message in the report, instead of fitting a singular system.
    ''' </summary>
    <Theory>
    <InlineData(3, "open1", "Termination on port 1", "short1", "Termination on port 1")>
    <InlineData(6, "short", "Termination (S21=S12=0)", "thru", "Thru")>
    Public Sub TooFewStandardsStopTheRunWithAnError(Engine As Integer, First As String, FirstType As String, Second As String, SecondType As String)
        ' Engine 6 uses the two-port short, open and load; engine 3 uses the one-port short1 and
        ' open1 files. Either way the menu names only two standards.
        WriteSOL(Engine = 6)
        WriteStandard("thru", Line(0))
        WriteStandard("dut", AddressOf Dut)
        Dim Support As New VNAUncertaintySupport("", ""), ErrorReport As String = "", Messages As New List(Of String)
        Support.Setup(0, Menu(Engine, {{First, FirstType, ""}, {Second, SecondType, ""}}), ErrorReport, "", Dir)
        Dim ML As MechanismList = Support.MechanismListCV
        ' Messages collects each message shown during the run.
        Answer({}, Sub() Support.myCurrentCalibrationEngine.RunCalibration(0, "", Dir, Dir, ML), messages:=Messages)
        Assert.True(ML.FatalError)
        ' The report must be a line break followed by exactly the one message shown.
        Assert.Equal(vbCrLf & Messages.Single, ML.ErrorReport)
    End Sub

    <Fact>
    Public Sub MultilineTRLRecoversTheErrorBoxes()
        WriteStandard("short", Reflect(C(-1, 0), C(-1, 0)))
        WriteStandard("thru", Line(0))
        WriteStandard("line1", Line(1))
        WriteStandard("line3", Line(3))
        ' The lengths 0, 1 and 3 are non-empty, so Menu writes a length file for each; the lines
        ' are the Line(1) and Line(3) standards written above.
        Calibrate(5, {{"thru", "Thru", "0"}, {"line1", "Line (gamma unknown)", "1"}, {"line3", "Line (gamma unknown)", "3"}, {"short", "Reflect (S11=S22)", "0"}})
    End Sub
End Class
