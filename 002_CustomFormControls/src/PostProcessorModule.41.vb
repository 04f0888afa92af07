' Computes an error-vector magnitude between two sampled RF waveforms. getRealMatrix reads both
' waveforms and five scalar parameters, down-converts both to complex baseband at the centre
' frequency, and applies a root-raised-cosine filter, either on a truncated set of discrete
' Fourier bins or by circular convolution in time. It then picks a per-symbol sampling phase,
' takes one point per symbol, normalises both constellations and returns the per-symbol error
' magnitudes with their rms, alongside the sampled points. The read-only properties describe
' inputs, menus and outputs to the host, which must pass menu choices through
' setPullDownSelections before calling getRealMatrix. The First flag confines plots and
' constellation warnings to the first call on an instance.
Imports Agilent.SA.Vsa
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports CustomFormControls.PostProcessorModule
Imports CustomFormControls.ScreenObjects
Imports System.Math
Imports System.Windows.Forms
Partial Public Module PostProcessorModule

    Partial Public Class Post_EOS
         Implements ICloneable

        ''' <summary>
        ''' Keeps the last row of each run of consecutive rows whose first column is equal; equal
        ''' values that are not adjacent stay as separate rows. The first pass counts run boundaries
        ''' and the second copies each row whose successor differs. Example: a first column of
        ''' 1,1,2,2,2,3 gives nOut = 3, and rows 2, 5 and 6 are kept.
        ''' </summary>
        Private Function CompressRepeats(ByRef MatrixIn As RealMatrix) As RealMatrix
            Dim nOut As Integer = 1
            Dim iCounter As Integer
            For iCounter = 2 To MatrixIn.NRows
                If MatrixIn(iCounter, 1) <> MatrixIn(iCounter - 1, 1) Then nOut = nOut + 1
            Next
            Dim MatrixOut As New RealMatrix(nOut, MatrixIn.NCols, MatrixIn.DataType)
            Dim iCounterOut As Integer = 1
            For iCounter = 1 To MatrixIn.NRows - 1
                If MatrixIn(iCounter, 1) <> MatrixIn(iCounter + 1, 1) Then
                    Dim jCounter As Integer
                    For jCounter = 1 To MatrixIn.NCols
                        MatrixOut(iCounterOut, jCounter) = MatrixIn(iCounter, jCounter)
                    Next
                    iCounterOut = iCounterOut + 1
                End If
            Next
            ' The copy loop writes a row only when the next row differs, so the last input row is
            ' never copied there; it is written here into slot nOut, which iCounterOut has reached
            ' by this point.
            For jCounter As Integer = 1 To MatrixIn.NCols
                MatrixOut(nOut, jCounter) = MatrixIn(MatrixIn.NRows, jCounter)
            Next
            Return MatrixOut
        End Function
    End Class

    <Serializable()> _
    Partial Public Class Post_PELSALIO_EVM
        Implements ICloneable
        ''' <summary>
        ''' Makes a deep copy by serialising the object to memory and reading it back, so every
        ''' field, including the menu selections and the First flag, must be serialisable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Stream As New System.IO.MemoryStream
            Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Formatter.Serialize(Stream, Me)
            Stream.Seek(0, IO.SeekOrigin.Begin)
            Clone = Formatter.Deserialize(Stream)
        End Function
        ''' <summary>
        ''' -1 means no menu choice has been made yet; each Select Case in getRealMatrix treats -1
        ''' like the first entry, 0.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Stays True until one full getRealMatrix call has run its plots, so diagnostic plots and
        ''' the constellation-count warning appear once per instance.
        ''' </summary>
        Private First As Boolean = True
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean 'when set to true, all files in the multiplemeasurements list are loaded and passed to the postprocessor.  Otherwise the files are loaded one at a time and the postprocessor is called iteratively.
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input measured temporal waveform (.waveform)"
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                'returns string which appears in a static text field next to the editable text box.
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                'if one of the pulldown menus means that the selection in another pulldown menu should be forgotten, set getResetOnPullDownSelect to the list of pulldown menu numbers (starting with 1 for the first pulldown menu) to reset.
                'For example, if getResetOnPullDownSelect = {2, 3}, then if this pulldown menu is selected, the selection will be reset in the 2nd and 3rd pulldown menus.
                Return New Boolean() {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The order matters: getRealMatrix reads MechValues(0) as a waveform and MechValues(1) to
        ''' MechValues(5) as the five parameters, in this order.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Ideal temporal waveform at RF (.waveform)", "Center frequency (.parameter)", "Symbol sampling interval (.parameter)", "Filter delay (time-domain only, .parameter)", "Filter alpha (.parameter)", "First symbol sampling time (ns, optional, .parameter)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                'this sets the allowed file types for each entry.
                Return New String() {".waveform", ".meas", ".meas_archive", ".parameter"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Normalize EVM to average constellation magnitude.", "Normalize EVM to peak constellation magnitude."}
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Frequency-domain alignment", "Frequency-domain alignment w. multi-try", "Frequency-domain alignment w. conv. guess", "Temporal-convolution alignment (slow)"}
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Automatically find first symbol sampling time", "Specify first symbol sampling time above", "Generate test signals from grids above"}
            End Get
        End Property
        ''' <summary>
        ''' Expects at least three elements; elements 0, 1 and 2 are zero-based indices into
        ''' pull-down lists 1, 2 and 3.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor uses a PELSALIO algorithm to find the EVM of a measured repetative temporal waveform at RF from the ideal waveform and ideal sampling times provided by the user.", _
                                     "The post-processor returns both the rms EVM and the EVM for each symbol in the .meas file in the directory EVM.", _
                                     "The post-processor returns the ideal samples and the measured samples in the .meas file in the directory SampledValues.", _
                                     "The default input time list is determined from the ideal temporal waveform.", _
                                     Nothing, _
                                     "Written by Alex Morgan and Sam Carter. "}
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                'can be either ".variables" or ".meas", depending on the form of the result.
                Return ".variables"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                'returns the title which appears at the top of the folder window tree when the postprocessor is selected.
                Return "EVM from PELSALIO algorithm"
            End Get
        End Property
        ''' <summary>
        ''' Names the two results in the same order as OutMatrix: index 0 holds the variables matrix
        ''' and index 1 the sampled-value matrix.
        ''' </summary>
        ReadOnly Property GetOutputNames() As String()
            Get
                Return New String() {"\EVM", "\SampledValues"}
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Returns a two-element array: a matrix with the rms error in its first row and one error
        ''' magnitude per symbol after it, and a matrix of sampling times with the real and
        ''' imaginary parts of both constellations. Errors are reported through
        ''' MechanismList1.ErrorReport and FatalError.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim j As Complex = ImaginaryUnit
            Dim Times As RealMatrix = MechanismList1.FrequencyList()
            Dim N As Integer = Times.NRows
            Dim ReferenceSParams As New RealMatrix(N, 3, "")
            ReferenceSParams = MechValues(0).getSParams(MechanismList1)
            Dim ReferenceSignal As New ComplexMatrix(N, 1)
            Dim ReferenceTimes As New RealMatrix(N, 1, "")
            ' The getSParams matrix holds time in column 1 and the real and imaginary parts in
            ' columns 2 and 3.
            ReferenceSignal = ReferenceSParams.Vector(2) + j * ReferenceSParams.Vector(3)
            ReferenceTimes = ReferenceSParams.Vector(1)
            Dim IdealSParams As New RealMatrix(N, 3, "")
            IdealSParams = MultipleModelInput(0).getSParams(MechanismList1)
            Dim IdealSignal As New ComplexMatrix(N, 1)
            IdealSignal = IdealSParams.Vector(2) + j * IdealSParams.Vector(3)

            Dim Fc As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim Tsym As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim Delay As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim alpha As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim FirstMeasTime As Double = MechValues(5).MechanismValue(MechanismList1)
            ' Assumes uniformly spaced times and at least two rows.
            Dim deltaT As Double = Times(2, 1) - Times(1, 1) '1 / SampleRate
            ' Both integer conversions round. Example: Tsym = 1 and deltaT = 0.125 give 8 samples
            ' per symbol; N = 800 gives 100 symbols and passes the check, while N = 803 also gives
            ' 100 symbols, and 800 ≠ 803 sets FatalError.
            Dim SampsPerSym As Integer = Tsym / deltaT
            Dim nSyms As Integer = N * deltaT / Tsym
            If nSyms * SampsPerSym <> N Then
                Dim temp1 As String = "The " & N.ToString & _
                " total sample times are not equal to the product of the " & _
                nSyms.ToString & " symbols  and the " & _
                SampsPerSym.ToString & " samples per symbol."
                MsgBox(temp1, , "Post_PELSALIO_EVM fatal error")
                MechanismList1.ErrorReport = temp1
                MechanismList1.FatalError = True
            End If

            Dim FirstMeasSampleIndex As Integer = 0
            ' Only reference times within ten sample intervals of the requested first sampling
            ' time are considered, and the nearest one wins. If none lies that close, the index
            ' stays 0.
            Dim MinDeltaTime As Double = 10 * deltaT
            Dim iCounter As Integer
            For iCounter = 1 To ReferenceTimes.NRows
                If Math.Abs(ReferenceTimes(iCounter, 1) - FirstMeasTime) < MinDeltaTime Then
                    MinDeltaTime = Math.Abs(ReferenceTimes(iCounter, 1) - FirstMeasTime)
                    FirstMeasSampleIndex = iCounter
                End If
            Next
            ' Any index other than 1, including 0 when no time matched, prompts the user; Cancel
            ' marks the error as fatal and OK lets processing continue.
            If FirstMeasSampleIndex <> 1 Then
                Dim temp1 As String = _
                "The first " & FirstMeasSampleIndex.ToString & " samples are zero."
                Dim TempAnswer As MsgBoxResult = MsgBox(temp1 & " Continue?", MsgBoxStyle.OkCancel, "Post_PELSALIO_EVM warning")
                MechanismList1.ErrorReport = temp1
                MechanismList1.FatalError = (TempAnswer = MsgBoxResult.Cancel)
            End If
            Dim MeasuredBasebandComplex As New ComplexMatrix(N, 1)
            Dim ReferenceBasebandComplex As New ComplexMatrix(N, 1)
            Dim MeasuredBasebandComplexFiltered As New ComplexMatrix(N, 1)
            Dim ReferenceBasebandComplexFiltered As New ComplexMatrix(N, 1)
            ' The test-signal option replaces both loaded waveforms with synthetic QAM signals on
            ' the same time grid; the two calls differ only in their boolean argument.
            If myPullDownSelection3 = 2 Then
                ReferenceSignal = GenerateQAMTestSignal(ReferenceTimes, Fc, Tsym, nSyms, SampsPerSym, False, 2, 10, 0, 1)
                IdealSignal = GenerateQAMTestSignal(ReferenceTimes, Fc, Tsym, nSyms, SampsPerSym, True, 2, 10, 0, 1)
            End If

            ' Each sample is multiplied by exp(-j·2π·Fc·t), which moves a carrier at Fc down to 0
            ' Hz; no filtering has happened yet.
            MeasuredBasebandComplexFiltered = downConversion(ReferenceSignal, Fc, ReferenceTimes)
            ReferenceBasebandComplexFiltered = downConversion(IdealSignal, Fc, ReferenceTimes)

            Select Case myPullDownSelection2
                Case -1, 0, 1, 2 'frequency-domain alignment
                    'FilterOnce! See Meyr, Moeneclaey, Fechtel, Digital Communitation and Receivers Volume 2 Eq 5.4-32 to Eq 5.4-37"
                    Dim BaseFilterF As ComplexMatrix = FrequencysqrtRaisedCosine(Tsym, Delay, alpha, deltaT, N)
                    Dim FilterFMid As Integer = (BaseFilterF.NRows - 1) / 2
                    'Don't forget MeasuredBasebandComplex is in the frequency domain, need to FFT that!
                    Dim MeasuredBasebandF As ComplexMatrix = BasebandT2F(MeasuredBasebandComplexFiltered, FilterFMid)
                    Dim ReferenceBasebandF As ComplexMatrix = BasebandT2F(ReferenceBasebandComplexFiltered, FilterFMid)
                    If First = True Then
                        Dim ConstellationPlot As New Plot("Frequency indices", "Magnitude", "Frequency-domain representation", False, 0, 0)
                        Dim XTemp As New RealMatrix(MeasuredBasebandF.NRows, 1, "")
                        For iCounter = -FilterFMid To FilterFMid
                            XTemp(iCounter + FilterFMid + 1, 1) = iCounter
                        Next
                        ConstellationPlot.AddCurve(XTemp, modComplexFunctions.Abs(MeasuredBasebandF), "Ideal", -1, -1, False, True)
                        ConstellationPlot.AddCurve(XTemp, modComplexFunctions.Abs(ReferenceBasebandF), "Measured", -1, -1, False, True)
                        ConstellationPlot.Show()
                    End If
                    ' Multiplying bin by bin applies the filter to both spectra; in time this is a
                    ' circular convolution over the N samples.
                    For iCounter = 1 To 2 * FilterFMid + 1
                        MeasuredBasebandF(iCounter, 1) = MeasuredBasebandF(iCounter, 1) * BaseFilterF(iCounter, 1)
                        ReferenceBasebandF(iCounter, 1) = ReferenceBasebandF(iCounter, 1) * BaseFilterF(iCounter, 1)
                    Next
                    Dim ThetaAdjust As Double = 0
                    ' Selections -1, 0 and 2 use PhaseAdjust and selection 1 uses
                    ' RobustPhaseAdjust; each replaces the reference spectrum with one aligned
                    ' against the measured spectrum.
                    If myPullDownSelection2 <= 0 Then
                        ReferenceBasebandF = PhaseAdjust(ReferenceBasebandF, MeasuredBasebandF, ThetaAdjust)
                    ElseIf myPullDownSelection2 = 1 Then
                        ReferenceBasebandF = RobustPhaseAdjust(ReferenceBasebandF, MeasuredBasebandF, ThetaAdjust)
                    ElseIf myPullDownSelection2 = 2 Then
                        ReferenceBasebandF = PhaseAdjust(ReferenceBasebandF, MeasuredBasebandF, ThetaAdjust)
                    End If
                    ' Rebuilds N time samples from the filtered bins. The inverse has no 1/N
                    ' factor because the forward transform already applied it.
                    MeasuredBasebandComplex = BasebandF2T(MeasuredBasebandF, MeasuredBasebandComplex.NRows)
                    ReferenceBasebandComplex = BasebandF2T(ReferenceBasebandF, ReferenceBasebandComplex.NRows)
                ' Filters each signal by circular convolution in time, then circularly shifts and
                ' phase-rotates the reference to line it up with the measured signal.
                Case 3 'temporal-convolution-alignment
                    Dim BaseFilterT As RealMatrix = sqrtRaisedCosine(Tsym, Delay, alpha, deltaT)
                    MeasuredBasebandComplex = conv(BaseFilterT, MeasuredBasebandComplexFiltered)
                    ReferenceBasebandComplex = conv(BaseFilterT, ReferenceBasebandComplexFiltered)
                    ReferenceBasebandComplex = AlignTimes(ReferenceBasebandComplex, MeasuredBasebandComplex, ReferenceTimes) 'and this works too!
            End Select
            ' SamplesNeeded starts above the largest possible point count, and MinSigma at -1
            ' means no spread has been recorded yet.
            Dim SamplesNeeded As Integer = nSyms + 1
            Dim MinSigma As Double = -1
            Dim CenterReal As Double = 0
            Dim CenterImag As Double = 0
            Select Case myPullDownSelection3
                Case -1, 0, 2
                    ' Tries every sampling phase within one symbol and replaces any index found by
                    ' the time search. A phase with fewer points than the best so far wins
                    ' outright, and a tie goes to the smaller spread. Example: 16 points with
                    ' spread 0.1 at phase 3 and 16 points with spread 0.05 at phase 5 select phase
                    ' 5.
                    For iCounter = 1 To SampsPerSym
                        Dim NumPointsTemp As Integer
                        Dim SigmaTemp As Double
                        FindConstellation(MeasuredBasebandComplex, iCounter, SampsPerSym, nSyms, NumPointsTemp, SigmaTemp, CenterReal, CenterImag)
                        If NumPointsTemp <= SamplesNeeded Then
                            If NumPointsTemp = SamplesNeeded Then
                                If SigmaTemp < MinSigma Or MinSigma < 0 Then
                                    FirstMeasSampleIndex = iCounter
                                    SamplesNeeded = NumPointsTemp
                                    MinSigma = SigmaTemp
                                End If
                            Else
                                FirstMeasSampleIndex = iCounter
                                SamplesNeeded = NumPointsTemp
                                MinSigma = SigmaTemp
                            End If
                        End If
                    Next
                Case 1
                    ' Uses the index from the time search; if no time matched, the index of 0 is
                    ' raised to 1 so sampling starts at the first row.
                    If FirstMeasSampleIndex < 1 Then FirstMeasSampleIndex = 1
                    FindConstellation(MeasuredBasebandComplex, FirstMeasSampleIndex, SampsPerSym, nSyms, SamplesNeeded, MinSigma, CenterReal, CenterImag)
            End Select
            If First Then
                ' Point counts that are powers of two from 2 to 128 pass silently; any other count
                ' triggers the warning, on the first call only.
                Select Case SamplesNeeded
                    Case 2, 4, 8, 16, 32, 64, 128
                    Case Else
                        MsgBox("Warning: " & SamplesNeeded.ToString & " constellation points detected. This may indicate that sampling times are incorrect.", MsgBoxStyle.Information, "PELSALIO Standard EVM Algorithm")
                End Select
            End If
            Dim ReferenceConstellation As New ComplexMatrix(nSyms, 1)
            Dim ReferenceConstellationTimes As New RealMatrix(nSyms, 1, "")
            Dim MeasuredConstallation As New ComplexMatrix(nSyms, 1)
            ' Samples are taken SampsPerSym rows apart and wrap past row N back to the start,
            ' treating the waveform as periodic. Example: N = 800, 8 samples per symbol and a
            ' start of 5 give rows 5, 13, …, 797.
            Dim MinSampleChecker As Integer = FirstMeasSampleIndex
            For iCounter = 1 To nSyms
                ' The symbol times are not wrapped; they grow linearly from the time of the first
                ' sampled row.
                ReferenceConstellationTimes(iCounter, 1) = (ReferenceTimes(FirstMeasSampleIndex, 1) + (iCounter - 1) * Tsym)
                ReferenceConstellation(iCounter, 1) = MeasuredBasebandComplex(MinSampleChecker, 1)
                MeasuredConstallation(iCounter, 1) = ReferenceBasebandComplex(MinSampleChecker, 1)
                MinSampleChecker = MinSampleChecker + SampsPerSym
                If MinSampleChecker > MeasuredBasebandComplex.NRows Then MinSampleChecker = MinSampleChecker - MeasuredBasebandComplex.NRows
            Next

            Dim ReferenceRadius As Double = 0
            Dim MeasuredRadius As Double = 0
            ' ReferenceConstellation is normalised first, and the result is passed as the scale
            ' for MeasuredConstallation, so the order of these two calls matters. MeasuredRadius
            ' is used again later to scale the trajectory plot.
            Select Case myPullDownSelection1
                Case -1, 0
                    ReferenceConstellation = normaliseConstellation(ReferenceConstellation, ReferenceConstellation, ReferenceRadius)
                    MeasuredConstallation = normaliseConstellation(MeasuredConstallation, ReferenceConstellation, MeasuredRadius)
                Case 1
                    ReferenceConstellation = normaliseConstellationMax(ReferenceConstellation, ReferenceConstellation, ReferenceRadius)
                    MeasuredConstallation = normaliseConstellationMax(MeasuredConstallation, ReferenceConstellation, MeasuredRadius)
            End Select

            Dim MeasuredVectorErrorMagnitude As Double = 0
            'load the constellations and tacks on the time in case we want a plot in the_post_processed_meas_file.meas file
            Dim MeasuredEVM As New RealMatrix(nSyms, 5, ".complex")
            ' Row 1 holds index 0 and the rms error; rows 2 to nSyms+1 hold the symbol number and
            ' that symbol's error magnitude.
            Dim MeasuredVariables_File As New RealMatrix(nSyms + 1, 2, ".variables")
            For iCounter = 1 To nSyms
                MeasuredVariables_File(iCounter + 1, 1) = iCounter
                MeasuredVariables_File(iCounter + 1, 2) = modComplexFunctions.Abs(MeasuredConstallation(iCounter, 1) - ReferenceConstellation(iCounter, 1))
                MeasuredEVM(iCounter, 1) = ReferenceConstellationTimes(iCounter, 1)
                MeasuredEVM(iCounter, 2) = ReferenceConstellation(iCounter, 1).Re
                MeasuredEVM(iCounter, 3) = ReferenceConstellation(iCounter, 1).Im
                MeasuredEVM(iCounter, 4) = MeasuredConstallation(iCounter, 1).Re
                MeasuredEVM(iCounter, 5) = MeasuredConstallation(iCounter, 1).Im
                MeasuredVectorErrorMagnitude = MeasuredVectorErrorMagnitude + MeasuredVariables_File(iCounter + 1, 2) ^ 2
            Next
            ' rms = sqrt(Σ|error|² / nSyms). Example: errors 0.1, 0.1, 0.2 and 0.2 give
            ' sqrt(0.1/4) ≈ 0.158, which the constellation title shows as 15.81 %.
            MeasuredVectorErrorMagnitude = Math.Sqrt(MeasuredVectorErrorMagnitude / nSyms)
            MeasuredVariables_File(1, 1) = 0
            MeasuredVariables_File(1, 2) = MeasuredVectorErrorMagnitude
            Dim OutMatrix(1) As Object
            OutMatrix(0) = MeasuredVariables_File
            OutMatrix(1) = MeasuredEVM

            ' All four diagnostic plots and the reset of First happen together, so later calls on
            ' this instance return results without any plots.
            If First = True Then
                Dim TimeGraph As Plot
                TimeGraph = New Plot("Times (ns)", "Signal", _
                        "Complex baseband signals after filtering" & vbNewLine & "(" & SamplesNeeded.ToString & " constellation points, first sampling index is " & FirstMeasSampleIndex.ToString & ")", False, 0, 0)
                Dim TimeReIdeal As New RealMatrix(MeasuredBasebandComplex.NRows, 1, "")
                Dim TimeImIdeal As New RealMatrix(MeasuredBasebandComplex.NRows, 1, "")
                Dim TimeReMeas As New RealMatrix(ReferenceBasebandComplex.NRows, 1, "")
                Dim TimeImMeas As New RealMatrix(ReferenceBasebandComplex.NRows, 1, "")
                For iCounter = 1 To ReferenceTimes.NRows
                    TimeReIdeal(iCounter, 1) = MeasuredBasebandComplex(iCounter, 1).Re
                    TimeImIdeal(iCounter, 1) = MeasuredBasebandComplex(iCounter, 1).Im
                    TimeReMeas(iCounter, 1) = ReferenceBasebandComplex(iCounter, 1).Re
                    TimeImMeas(iCounter, 1) = ReferenceBasebandComplex(iCounter, 1).Im
                Next
                TimeGraph.AddCurve(ReferenceTimes, TimeReIdeal, "Real part of Ideal signal", -1, -1, False, True)
                TimeGraph.AddCurve(ReferenceTimes, TimeImIdeal, "Imag part of Ideal signal", -1, -1, False, True)
                TimeGraph.AddCurve(ReferenceTimes, TimeReMeas, "Real part of Measured signal", -1, -1, False, True)
                TimeGraph.AddCurve(ReferenceTimes, TimeImMeas, "Imag part of Measured signal", -1, -1, False, True)
                TimeGraph.Show()
                Dim ConstellationGraph As Plot
                ConstellationGraph = New Plot("Real", "Imaginary", "Constellation Diagram (EVM = " & (100 * MeasuredVectorErrorMagnitude).ToString("F2") & " %)", True, 0, 0)
                ConstellationGraph.AddCurve(MeasuredEVM.Vector(2), MeasuredEVM.Vector(3), "Ideal constellation points", 1, 8, False, False)
                ConstellationGraph.AddCurve(MeasuredEVM.Vector(4), MeasuredEVM.Vector(5), "Measured sampling points", 0, 3, False, False)
                ' The full filtered trajectory is multiplied by MeasuredRadius so it can be drawn
                ' on the same axes as the normalised constellation points.
                ConstellationGraph.AddCurve(MeasuredRadius * TimeReMeas, MeasuredRadius * TimeImMeas, "Measured trajectory", 8, 0, False, True)
                ConstellationGraph.Show()
                First = False
            End If
            Return OutMatrix
        End Function

        ''' <summary>
        ''' Computes X[k] = (1/N)·Σ x[n]·exp(-j2πk·n/N) only for k = -ns to ns, with n counted from
        ''' 0. Bin k is stored in row k+ns+1. Its cost is N·(2ns+1) complex exponentials.
        ''' </summary>
        Private Function BasebandT2F(ByRef TemporalValues As ComplexMatrix, ByVal ns As Integer) As ComplexMatrix
            Dim j As Complex = ImaginaryUnit
            Dim FreqDomain As New ComplexMatrix(1 + 2 * ns, 1)
            Dim NFreq As Integer
            For NFreq = -ns To ns
                Dim iCounter As Integer
                For iCounter = 1 To TemporalValues.NRows
                    FreqDomain(NFreq + ns + 1, 1) = FreqDomain(NFreq + ns + 1, 1) + TemporalValues(iCounter, 1) * modComplexFunctions.Exp(j * (-2 * Math.PI * NFreq / TemporalValues.NRows) * (iCounter - 1))
                Next
                FreqDomain(NFreq + ns + 1, 1) = 1 / TemporalValues.NRows * FreqDomain(NFreq + ns + 1, 1)
            Next
            Return FreqDomain
        End Function
        ''' <summary>
        ''' Computes x[m] = Σ X[k]·exp(j2πk·m/N) over the stored bins, which acts as an inverse
        ''' transform with every missing bin taken as zero. For odd N, a round trip with ns =
        ''' (N-1)/2 returns the original samples.
        ''' </summary>
        Private Function BasebandF2T(ByRef FreqDomain As ComplexMatrix, ByVal N As Integer) As ComplexMatrix
            Dim j As Complex = ImaginaryUnit
            Dim Temporal As New ComplexMatrix(N, 1)
            Dim ns As Integer = (FreqDomain.NRows - 1) / 2
            Dim MaxFreqTimeIndex As Integer
            For MaxFreqTimeIndex = 1 To Temporal.NRows
                Dim NFreq As Integer
                For NFreq = -ns To ns
                    Temporal(MaxFreqTimeIndex, 1) = Temporal(MaxFreqTimeIndex, 1) + FreqDomain(NFreq + ns + 1, 1) * modComplexFunctions.Exp(j * (2 * Math.PI * (MaxFreqTimeIndex - 1) / N) * NFreq)
                Next
            Next
            Return Temporal
        End Function
        ''' <summary>
        ''' Finds the circular lag with the largest cross-correlation magnitude, then returns
        ''' MeasuredComplex shifted by that lag and multiplied by the unit phasor that cancels the
        ''' peak's phase. Example: a peak at row 11 makes output row i take input row i+10, wrapped
        ''' past N.
        ''' </summary>
        Private Function AlignTimes(ByRef MeasuredComplex As ComplexMatrix, ByRef IdealComplex As ComplexMatrix, ByRef Times As RealMatrix) As ComplexMatrix
            Dim ComplexMeasuredReSampled As New ComplexMatrix(MeasuredComplex.NRows, 1)
            Dim MaxMeasureDIdeal As New ComplexMatrix(MeasuredComplex.NRows, 1)
            'conv uses future points, so we solve for the Delta t from MeasuredComplexReferenceSignal to IdealComplex and we 
            'resample the measured values over the range -Delta t to Times(endpoint)-Delta t
            MaxMeasureDIdeal = convComplex(IdealComplex, MeasuredComplex) 'this finds the constant offset between idealcomplex and measuredcomplex
            Dim MaxMeasureDIdealIndex As Integer = 0 'this finds the index of the peak
            Dim MaxMeasureDIdealValue As New Complex(0, 0)
            Dim iCounter As Integer
            For iCounter = 1 To MeasuredComplex.NRows
                If modComplexFunctions.Abs(MaxMeasureDIdeal(iCounter, 1)) > modComplexFunctions.Abs(MaxMeasureDIdealValue) Then
                    MaxMeasureDIdealIndex = iCounter
                    MaxMeasureDIdealValue = MaxMeasureDIdeal(iCounter, 1)
                End If
            Next
            ' The conjugate of the peak divided by its magnitude is exp(-jφ), so multiplying by it
            ' removes the phase φ without changing amplitudes.
            Dim NormedMeasureDIdealValue As Complex = New Complex(MaxMeasureDIdealValue.Re, -MaxMeasureDIdealValue.Im)
            NormedMeasureDIdealValue = NormedMeasureDIdealValue / modComplexFunctions.Abs(NormedMeasureDIdealValue)
            For iCounter = 1 To MeasuredComplex.NRows
                Dim SynchIndex As Integer = iCounter + MaxMeasureDIdealIndex - 1
                Do While SynchIndex > MeasuredComplex.NRows
                    SynchIndex = SynchIndex - MeasuredComplex.NRows
                Loop
                ComplexMeasuredReSampled(iCounter, 1) = NormedMeasureDIdealValue * MeasuredComplex(SynchIndex, 1)
            Next
            Return ComplexMeasuredReSampled
        End Function

        ''' <summary>
        ''' Circular convolution centred on the middle tap: y[i] = Σ h[j]·x[i + j - mid], with
        ''' indices wrapped into 1 to N. Example: 9 taps give mid = 5 and offsets -4 to 4. The
        ''' output keeps the length of x.
        ''' </summary>
        Private Function conv(ByRef hrrc As RealMatrix, ByRef x As ComplexMatrix) As ComplexMatrix
            Dim y As New ComplexMatrix(x.NRows, 1)
            Dim FilterMidTemp As Double = (1 + (hrrc.NRows - 1) / 2)
            Dim iCounter As Integer
            For iCounter = 1 To y.NRows
                Dim jCounter As Integer
                For jCounter = 1 To hrrc.NRows
                    Dim kk As Integer = jCounter - FilterMidTemp
                    Dim kCounterTemp As Integer = iCounter + kk
                    Do While kCounterTemp > x.NRows
                        kCounterTemp = kCounterTemp - x.NRows
                    Loop
                    Do While kCounterTemp < 1
                        kCounterTemp = kCounterTemp + x.NRows
                    Loop
                    y(iCounter, 1) = y(iCounter, 1) + hrrc(jCounter, 1) * x(kCounterTemp, 1)
                Next
            Next
            Return y
        End Function
        ''' <summary>
        ''' Circular cross-correlation y[i] = Σ conj(r[j])·x[i+j-1], with the x index wrapped past
        ''' N. A peak at i means x shifted forward by i-1 rows best matches r.
        ''' </summary>
        Private Function convComplex(ByRef ReferenceSignal As ComplexMatrix, ByRef x As ComplexMatrix) As ComplexMatrix
            Dim y As New ComplexMatrix(x.NRows, 1)
            Dim iCounter As Integer
            For iCounter = 1 To y.NRows
                Dim jCounter As Integer
                For jCounter = 1 To ReferenceSignal.NRows
                    Dim kCounterTemp As Integer = iCounter + jCounter - 1
                    Do While kCounterTemp > x.NRows
                        kCounterTemp = kCounterTemp - x.NRows
                    Loop
                    Do While kCounterTemp < 1
                        kCounterTemp = kCounterTemp + x.NRows
                    Loop
                    y(iCounter, 1) = y(iCounter, 1) + Conj(ReferenceSignal(jCounter, 1)) * x(kCounterTemp, 1)
                Next
            Next
            Return y
        End Function

        ''' <summary>
        ''' Samples a root-raised-cosine magnitude every deltaF = 1/(N·deltaT), up to the edge f1 =
        ''' (1+α)/(2·Tsym). Example: Tsym = 1, α = 0.5, N = 800 and deltaT = 0.125 give deltaF =
        ''' 0.01, f0 = 0.25, f1 = 0.75, fMaxIndex = 75 and 151 bins.
        ''' </summary>
        Private Function FrequencysqrtRaisedCosine(ByVal Tsym As Double, ByVal delay As Double, ByVal alpha As Double, ByVal deltaT As Double, ByVal N As Double) As ComplexMatrix
            Dim f1 As Double = (1 + alpha) / 2 / Tsym
            Dim f0 As Double = (1 - alpha) / 2 / Tsym
            Dim deltaF As Double = 1 / (N * deltaT)
            Dim fMaxIndex As Integer = Int(f1 / deltaF)
            Dim nfreqs As Integer = 1 + 2 * fMaxIndex
            Dim BaseFilter As New ComplexMatrix(nfreqs, 1)
            Dim norm As Double = Math.Sqrt(Tsym)
            Dim i As Integer = 0
            For nFreq As Integer = -fMaxIndex To fMaxIndex
                Dim f As Double = nFreq * deltaF
                i = i + 1
                Dim af As Double = Math.Abs(f)
                ' The passband up to f0 is flat at sqrt(Tsym).
                If af <= f0 Then
                    BaseFilter(i, 1) = norm
                ElseIf af <= f1 Then
                    ' The roll-off is sqrt(Tsym/2)·sqrt(1 + cos(π·(|f| - f0)·Tsym/α)), which
                    ' equals sqrt(Tsym) at f0 and falls to 0 at f1.
                    BaseFilter(i, 1) = norm / Math.Sqrt(2) * Math.Sqrt(1 + Math.Cos(Math.PI * ((Math.Abs(f) - f0) / (alpha / Tsym))))
                End If
            Next
            Return BaseFilter
        End Function

        ''' <summary>
        ''' Multiplies each sample by exp(j·(θ - 2π·Fc·t)). Fc and the times must use reciprocal
        ''' units, such as GHz with ns. The output length follows Times, while the loop runs over x,
        ''' so x must not be longer than Times.
        ''' </summary>
        Private Function downConversion(ByRef x As ComplexMatrix, ByVal Fc As Double, ByRef Times As RealMatrix, Optional ByVal ThetaAdjust As Double = 0) As ComplexMatrix
            Dim j As Complex = ImaginaryUnit
            Dim Temporal As New ComplexMatrix(Times.NRows, 1)
            Dim iCounter As Integer
            For iCounter = 1 To x.NRows
                Temporal(iCounter, 1) = x(iCounter, 1) * modComplexFunctions.Exp(j * (ThetaAdjust - 2 * Math.PI * Fc * Times(iCounter, 1)))
            Next
            Return Temporal
        End Function

    End Class


End Module
