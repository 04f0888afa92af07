' Rules the part-A post-processors rest on: the Levenberg-Marquardt fit, the FFT pair, the PDP
' metrics, the calibrate/uncalibrate round trip, the reverberation spread and the cross-talk phase
' adjustment.
Public Class PostATests

    ' An input as the post-processors read it (late bound): a matrix through getSParams and a
    ' number through MechanismValue.
    Public Class Input
        Private ReadOnly myMatrix As RealMatrix
        Private ReadOnly myValue As Double
        Public Sub New(ByVal M As RealMatrix)
            myMatrix = M
        End Sub
        Public Sub New(ByVal V As Double)
            myValue = V
        End Sub
        Public Function getSParams(ByVal ML As MechanismList) As RealMatrix
            Dim Copy As New RealMatrix(myMatrix.NRows, myMatrix.NCols, myMatrix.DataType)
            Copy.Fill(myMatrix)
            Return Copy
        End Function
        Public Function MechanismValue(ByVal ML As MechanismList) As Double
            Return myValue
        End Function
    End Class

    Private Shared Function Grid(ByVal N As Integer, ByVal Stp As Double) As RealMatrix
        Dim G As New RealMatrix(N, 1, "")
        For i As Integer = 1 To N
            G(i, 1) = (i - 1) * Stp
        Next
        Return G
    End Function

    Private Shared Sub Near(ByVal Expected As Double, ByVal Actual As Double, Optional ByVal Tol As Double = 0.000001)
        Assert.True(Math.Abs(Expected - Actual) <= Tol, $"expected {Expected}, got {Actual}")
    End Sub

    ' Residuals of y = a exp(-b t) against samples of a = 2, b = 0.5.
    Private Shared Sub Decay(ByVal x() As Double, ByVal fi() As Double, ByVal obj As Object)
        For i As Integer = 0 To fi.Length - 1
            Dim t As Double = 0.25 * i
            fi(i) = x(0) * Math.Exp(-x(1) * t) - 2 * Math.Exp(-0.5 * t)
        Next
    End Sub

    <Fact>
    Public Sub LevenbergMarquardtFitFindsTheModelParameters()
        Dim State As alglib.minlmstate = Nothing
        Dim Report As alglib.minlmreport = Nothing
        Dim x() As Double = {1.0, 1.0}
        alglib.minlmcreatev(2, 20, x, 0.001, State)
        alglib.minlmsetcond(State, 0, 0, 0.0000000001, 0)
        alglib.minlmoptimize(State, AddressOf Decay, Nothing, Nothing)
        alglib.minlmresults(State, x, Report)
        Near(2.0, x(0), 0.00001)
        Near(0.5, x(1), 0.00001)
    End Sub

    <Fact>
    Public Sub InverseThenForwardTransformGivesTheSpectrumBack()
        Const N As Integer = 16
        Dim Spectrum As New RealMatrix(N, 3, ".complex")
        For i As Integer = 1 To N
            Spectrum(i, 1) = (i - 1) * 0.01
            Spectrum(i, 2) = Math.Cos(0.7 * i) / i
            Spectrum(i, 3) = Math.Sin(1.3 * i)
        Next
        Dim Inverse As New PostProcessorModule.Post_IFFT_TimeDelayProfile
        Inverse.setPullDownSelections = {0, -1, -1}
        Dim ML As New MechanismList(Spectrum.Vector(1), 6.95, -0.01)
        Dim Profile As RealMatrix = CType(Inverse.getRealMatrix({New Input(Spectrum)}, ML, Nothing)(0), RealMatrix)
        Near(1 / (N * 0.01), Profile(2, 1))
        Dim Forward As New PostProcessorModule.Post_FFT_TimeDelayProfile
        Dim ML2 As New MechanismList(Profile.Vector(1), 6.95, -0.01)
        Dim Back As RealMatrix = CType(Forward.getRealMatrix({New Input(Profile)}, ML2, Nothing)(0), RealMatrix)
        For i As Integer = 1 To N
            Near(Spectrum(i, 1), Back(i, 1), 0.000000001)
            Near(Spectrum(i, 2), Back(i, 2), 0.000000001)
            Near(Spectrum(i, 3), Back(i, 3), 0.000000001)
        Next
    End Sub

    ''' <summary>
    ''' The waveform the FFT frequency-to-time post-processor makes of Spectrum over an 8-point record
    ''' of 0.125 ns steps, with the second pull-down at Placement and Time as the second input.
    ''' </summary>
    Private Shared Function EightPointWaveform(ByVal Spectrum As RealMatrix, ByVal Placement As Integer, ByVal Time As Double) As RealMatrix
        Dim ML As New MechanismList(Spectrum.Vector(1), 6.95, -0.01)
        ML.TimeList = Grid(8, 0.125)
        Dim ToTime As New PostProcessorModule.Post_FrequencyToTime_FFT
        ToTime.setPullDownSelections = {0, Placement, 0}
        Return CType(ToTime.getRealMatrix({Nothing, New Input(Time)}, ML, {New Input(Spectrum)})(0), RealMatrix)
    End Function

    <Fact>
    Public Sub CentroidPlacementOnlyShiftsAFiniteEnergyPulse()
        ' Bins 0 to 3 of an 8-point record: a shift turns the phases only, so the energy stays.
        Dim Spectrum As New RealMatrix(4, 3, ".complex")
        For i As Integer = 1 To 4
            Spectrum(i, 1) = i - 1
            Spectrum(i, 2) = 1 / i
        Next
        Dim Energy(2) As Double
        For Each Placement As Integer In {0, 2}
            Dim W As RealMatrix = EightPointWaveform(Spectrum, Placement, 0.3)
            For k As Integer = 1 To W.NRows
                Energy(Placement) += W(k, 2) ^ 2
            Next
        Next
        Near(Energy(0), Energy(2))
    End Sub

    <Fact>
    Public Sub MovingAPulseWhoseSpectrumStartsAboveZeroDelaysItsSamples()
        ' Bins 1 to 3 of an 8-point record moved by 0.25 ns, two samples.
        Dim Spectrum As New RealMatrix(3, 3, ".complex")
        For i As Integer = 1 To 3
            Spectrum(i, 1) = i
            Spectrum(i, 2) = 1 / i
        Next
        Dim W(1) As RealMatrix
        For Each Move As Integer In {0, 1}
            W(Move) = EightPointWaveform(Spectrum, Move, 0.25)
        Next
        For k As Integer = 1 To 8
            Near(W(0)((k + 5) Mod 8 + 1, 2), W(1)(k, 2))
        Next
    End Sub

    ' A power-delay profile on a 1 ns grid: pulses of relative power 1 at 10 ns and 0.25 at 30 ns,
    ' each of Gaussian shape with the given width (0 for single samples).
    Private Shared Function TwoPath(ByVal Width As Double) As RealMatrix
        Dim W As New RealMatrix(61, 3, ".waveform")
        For i As Integer = 1 To 61
            Dim t As Double = i - 1
            W(i, 1) = t
            If Width = 0 Then
                W(i, 2) = If(t = 10, 1.0, If(t = 30, 0.5, 0.0))
            Else
                W(i, 2) = Math.Exp(-((t - 10) / Width) ^ 2 / 2) + 0.5 * Math.Exp(-((t - 30) / Width) ^ 2 / 2)
            End If
        Next
        Return W
    End Function

    Private Shared Function Metrics(ByVal Profile As RealMatrix, ByVal EnergyProportion As Double) As RealMatrix
        Dim PDP As New PostProcessorModule.Post_PDP_TemporalInput
        Dim Inputs() As Object = {New Input(Profile), New Input(60.0), New Input(30.0), New Input(20.0), New Input(EnergyProportion), New Input(0.0)}
        Return CType(PDP.getRealMatrix(Inputs, New MechanismList(Grid(2, 1), 6.95, -0.01), Nothing)(1), RealMatrix)
    End Function

    <Fact>
    Public Sub TwoPathProfileGivesMeanDelaySpreadWindowAndComponents()
        Dim V As RealMatrix = Metrics(TwoPath(0), 0.8)
        ' Mean delay (10 + 0.25 * 30) / 1.25 = 14 ns, 4 ns after the first peak.
        Near(4, V(1, 2))
        Near(14, V(8, 2))
        ' RMS spread Sqrt((16 + 0.25 * 256) / 1.25) = 8 ns.
        Near(8, V(2, 2))
        ' 80 % of the energy lies between 10 % and 90 % of the running sum: 9.125 ns to 29.5 ns.
        Near(20.375, V(3, 2))
        Near(2, V(5, 2))
    End Sub

    <Fact>
    Public Sub PeakCentresOfWidePulsesComeFromTheHalfPowerCrossings()
        Dim V As RealMatrix = Metrics(TwoPath(2), 0.9)
        Near(10, V(13, 2))
        Near(10, V(15, 2))
    End Sub

    <Fact>
    Public Sub ProfileBelowTheGainFloorStillGivesThePeakTime()
        ' Relative powers 1e-8 and 2.5e-9, all under the 60 dB floor of 1e-6.
        Dim Weak As RealMatrix = TwoPath(0)
        For i As Integer = 1 To Weak.NRows
            Weak(i, 2) = 0.0001 * Weak(i, 2)
        Next
        Dim V As RealMatrix = Metrics(Weak, 0.8)
        Near(10, V(15, 2))
    End Sub

    ' A 4x4 calibration and a .s2p measurement over NF frequencies.
    Private Shared Sub CalibrationAndMeasurement(ByVal NF As Integer, ByRef Cal As RealMatrix, ByRef Meas As RealMatrix)
        Cal = New RealMatrix(NF, 33, ".s4p")
        Meas = New RealMatrix(NF, 9, ".s2p")
        For i As Integer = 1 To NF
            Cal(i, 1) = i : Meas(i, 1) = i
            For c As Integer = 2 To 33
                Cal(i, c) = 0.05 * Math.Sin(c * i)
            Next
            ' Near-unity transmission through the error boxes, small leakage elsewhere.
            For Each c As Integer In {6, 18, 16, 28}
                Cal(i, c) = 0.9 + 0.01 * i
            Next
            For c As Integer = 2 To 9
                Meas(i, c) = 0.3 * Math.Cos(c + i)
            Next
        Next
    End Sub

    <Fact>
    Public Sub UncalibratingAndRecalibratingWithTheSameCalibrationLeavesTheMeasurement()
        Const NF As Integer = 3
        Dim Cal As RealMatrix = Nothing, Meas As RealMatrix = Nothing
        CalibrationAndMeasurement(NF, Cal, Meas)
        Dim AU As New PostProcessorModule.Post_AddUncertainties
        AU.setPullDownSelections = {1, 0, 0}
        Dim ML As New MechanismList(Meas.Vector(1), 6.95, -0.01)
        ML.InitializeFlag = True
        Dim Result As RealMatrix = CType(AU.getRealMatrix({New Input(Cal)}, ML, {New Input(Meas)})(0), RealMatrix)
        For i As Integer = 1 To NF
            For c As Integer = 1 To 9
                Near(Meas(i, c), Result(i, c), 0.000000001)
            Next
        Next
    End Sub

    <Fact>
    Public Sub IdenticalReverberationFilesHaveNoSpreadAfterCorrection()
        Const NF As Integer = 3
        Dim Cal As RealMatrix = Nothing, Meas As RealMatrix = Nothing
        CalibrationAndMeasurement(NF, Cal, Meas)
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "reverb_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        For k As Integer = 1 To 4
            Meas.Write(Path.Combine(Folder, "r" & k.ToString & ".s2p"), Nothing)
        Next
        ' Conventional calibration model, "Correct uncalibrated data and add uncertainties".
        Dim Reverb As New PostProcessorModule.Post_AddUncertaintiesToReverb
        Reverb.setPullDownSelections = {1, 1, -1}
        Reverb.setTextBoxContents = Folder & "\*.s2p"
        Dim Results() As Object = Reverb.getRealMatrix({New Input(Cal), New Input(Cal)}, New MechanismList(Meas.Vector(1), 6.95, -0.01), Nothing)
        Dim Spread As RealMatrix = CType(Results(2), RealMatrix)
        For i As Integer = 1 To NF
            For c As Integer = 2 To 9
                Near(0, Spread(i, c), 0.000000001)
            Next
        Next
    End Sub

    <Fact>
    Public Sub CrossTalkPhaseSkipsOnlyTheMatchingPortPairsOfA10x10()
        Dim Cal As New RealMatrix(1, 201, ".s10p")
        Cal(1, 1) = 10
        For c As Integer = 2 To 201 Step 2
            Cal(1, c) = 1
        Next
        Dim Adjust As New PostProcessorModule.Post_AdjustCouplingCoef
        Adjust.setPullDownSelections = {3, -1, -1}
        Dim Inputs() As Object = {New Input(Cal), New Input(0.01), New Input(0.001), New Input(4.0), New Input(0.0), New Input(1.0)}
        Dim S As ComplexMatrix = CType(Adjust.getRealMatrix(Inputs, New MechanismList(Grid(1, 10), 6.95, -0.01), Nothing)(0), RealMatrix).SMatrix(1)
        ' Port n couples to port n + 5 unchanged; other off-diagonal terms turn by
        ' 2 pi L Sqrt(er) f / c = 4.19 rad.
        Near(1, S(1, 6).Re) : Near(0, S(1, 6).Im)
        Near(1, S(1, 1).Re)
        Dim Phase As Double = 2 * Math.PI * 0.01 * 2 * 10000000000.0 / 299792458.0
        Near(Math.Cos(Phase), S(1, 5).Re) : Near(Math.Sin(Phase), S(1, 5).Im)
    End Sub

    ' Shunt G = 0.01 S and C = 1 pF "measured" on ML's frequencies, then fitted with G free from
    ' 0.005 over the window Window of the third pull-down.
    Private Shared Function FitShuntG(ByVal Window As Integer, ByVal ML As MechanismList) As RealMatrix
        Dim Doc As Xml.XmlDocument = ModelTests.ModelDoc(0, 6, 0.01, 0.000000000001)
        Dim Measured As RealMatrix = New ModelSupport(Doc, "").getSParams(ML)
        CType(Doc.SelectSingleNode("//Item[@Index='0']//MechanismValue"), Xml.XmlElement).SetAttribute("ControlText", "0.005")
        CType(Doc.SelectSingleNode("//Item[@Index='0']//AllowCalAlgToVary"), Xml.XmlElement).SetAttribute("Checked", "True")
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "fit_" & Guid.NewGuid.ToString("N") & ".model")
        Doc.Save(FileName)
        Dim Fit As New PostProcessorModule.Post_FitMeasuredData
        Fit.setPullDownSelections = {0, 0, Window}
        Fit.setTextBoxContents = FileName
        Return CType(Fit.getRealMatrix({New Input(Measured)}, ML, Nothing)(0), RealMatrix)
    End Function

    <Fact>
    Public Sub FitWindowEndingBelowTheLastFrequencyFitsOnlyItsRows()
        ' 1 to 13 GHz, fitted from 2 to 10 GHz: the model replaces the 1 GHz row with the measured value.
        Dim F As RealMatrix = Grid(7, 2)
        For i As Integer = 1 To 7
            F(i, 1) += 1
        Next
        Dim ML As New MechanismList(F, 6.95, -0.01)
        Dim Result As RealMatrix = FitShuntG(9, ML)
        Dim Expected As RealMatrix = New ModelSupport(ModelTests.ModelDoc(0, 6, 0.01, 0.000000000001), "").getSParams(ML)
        Assert.False(ML.FatalError)
        Near(Expected(1, 2), Result(1, 2))
        Near(Expected(1, 3), Result(1, 3))
    End Sub

    <Fact>
    Public Sub SymmetricCouplingModelFitsThreeTermsSoFiveStandardsLeaveFourDegreesOfFreedom()
        ' The second pull-down's index 1 is "Solve symmetric coupling model (S14=S23)".
        Dim Coupling As New PostProcessorModule.Post_InternalCouplingModel
        Coupling.setPullDownSelections = {0, 1, -1}
        Assert.Equal(5, Coupling.NumberOfResidualParameters(5))
        Assert.Equal(4, Coupling.NumberOfDegreesOfFreedom(5))
    End Sub

    <Fact>
    Public Sub FitWindowStartingBelowTheFirstFrequencyFitsEveryRow()
        ' 3 to 9 GHz, fitted from 2 to 10 GHz: every row is fitted and none is replaced.
        Dim F As RealMatrix = Grid(4, 2)
        For i As Integer = 1 To 4
            F(i, 1) += 3
        Next
        Dim ML As New MechanismList(F, 6.95, -0.01)
        Dim Result As RealMatrix = FitShuntG(9, ML)
        Assert.False(ML.FatalError)
        Near(New ModelSupport(ModelTests.ModelDoc(0, 6, 0.01, 0.000000000001), "").getSParams(ML)(1, 2), Result(1, 2))
    End Sub

    <Fact>
    Public Sub TektronixFitWindowReachingBelowTheSweepStartsAtTheFirstRow()
        ' Magnitude 2 and phase 0.2 f + 0.1 at 1..10 GHz, fitted over 2 +/- 2 GHz: the line is
        ' removed and the magnitude normalized at the centre, leaving 1 everywhere.
        Dim Response As New RealMatrix(10, 3, ".complex")
        For i As Integer = 1 To 10
            Response(i, 1) = i
            Response(i, 2) = 2 * Math.Cos(0.2 * i + 0.1)
            Response(i, 3) = 2 * Math.Sin(0.2 * i + 0.1)
        Next
        Dim Fit As New PostProcessorModule.Post_TektronixFit
        Fit.setPullDownSelections = {0, -1, -1}
        Dim ML As New MechanismList(Response.Vector(1), 6.95, -0.01)
        Dim Result As RealMatrix = CType(Fit.getRealMatrix({New Input(2.0), New Input(4.0), New Input(Response)}, ML, Nothing)(0), RealMatrix)
        Assert.False(ML.FatalError)
        For i As Integer = 1 To 10
            Near(1, Result(i, 2), 0.000000001)
            Near(0, Result(i, 3), 0.000000001)
        Next
    End Sub
End Class
