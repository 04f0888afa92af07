Imports Complex_Number_Class
Imports System.Math

Partial Public Module PostProcessorModule
#Region "Time-Frequency Domain Converter Classes"
    Partial Public Class Post_FrequencyToTime_FFT
        Implements System.ICloneable

        ''' <summary>
        ''' Builds a real time waveform by placing each input frequency row on its FFT bin and
        ''' inverting. Both the frequency and time lists need at least two evenly spaced rows, since
        ''' their steps come from the first two entries. On any fatal error it sets FatalError and
        ''' ErrorReport and returns the output as allocated, without samples.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim TimeList1 As New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            Dim OutputWave As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".waveform")
            Dim InputFrequency As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, "")
            'This adds the S-params if necessary to the mechanism
            InputFrequency = CType(MultipleModelInput(0).getSParams(MechanismList1), RealMatrix)

            Dim deltaF As Double, DeltaT As Double
            Dim NumberOfTimePoints As Integer, MinTimeRecord As Integer
            deltaF = MechanismList1.FrequencyList(2, 1) - MechanismList1.FrequencyList(1, 1)
            DeltaT = MechanismList1.TimeList(2, 1) - MechanismList1.TimeList(1, 1)

            ' The first frequency must lie within 0.001 of an integer multiple of deltaF, so every
            ' row lands on a bin of a grid that starts at zero. Example: 0.5 with deltaF = 0.25
            ' passes, 0.3 fails.
            If Abs(CInt(MechanismList1.FrequencyList(1, 1) / deltaF) - MechanismList1.FrequencyList(1, 1) / deltaF) > 0.001 Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Frequencies do not extend down to zero."
                getRealMatrix = ToArray(OutputWave)
                Exit Function
            End If

            ' N = 1/(DeltaT * deltaF). Example: DeltaT = 0.01 and deltaF = 0.5 give N = 200, and
            ' MinTimeRecord is then 101 bins, 0 to N/2.
            NumberOfTimePoints = CInt(1 / DeltaT / deltaF)
            MinTimeRecord = CInt(Int((1 + NumberOfTimePoints / 2)))
            If Abs(CInt(1 / DeltaT / deltaF) - NumberOfTimePoints) > 0.001 Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Maximum frequency determined from deltaT does not fall on frequency grid."
                getRealMatrix = ToArray(OutputWave)
                Exit Function
            End If

            Dim T0 As Double = MechanismList1.TimeList(1, 1)
            Dim TimeTranslation As Double = 0.0
            Dim ComplexArray() As alglib.complex

            ' With selection 0 the output has exactly N rows. Otherwise it keeps the time-list
            ' length.
            If myPullDownSelection3 = 0 Then OutputWave.ReDimension(NumberOfTimePoints, 3)

            If Npad(DeltaT, deltaF) <> NumberOfTimePoints Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Inconsistency in the number of time points generated from the frequency grid. The frequency grid is based on the input grid or deltaT, depending on settings."
                getRealMatrix = ToArray(OutputWave)
                Exit Function
            End If

            ' MechValues(1) holds the requested time for selections 1 and 2.
            If myPullDownSelection2 = 1 Then
                TimeTranslation = CType(MechValues(1).MechanismValue(MechanismList1), Double)
            End If

            ' One entry for each bin from 0 to N/2. Bins that no input row reaches keep their
            ' default value.
            ReDim ComplexArray(MinTimeRecord - 1)
            TranslateTime(ComplexArray, InputFrequency, MechanismList1, deltaF, T0 - TimeTranslation)

            If myPullDownSelection1 = 0 Then
                ' N * deltaF equals 1/DeltaT. Example: N = 200 and deltaF = 0.5 scale each bin by
                ' 100.
                Dim FrequencyNormalization As Double = NumberOfTimePoints * deltaF
                For FrequencyIndex As Integer = 0 To MinTimeRecord - 1
                    ComplexArray(FrequencyIndex) = ComplexArray(FrequencyIndex) * FrequencyNormalization 'This compensates for a factor of 1/N that the FFT subroutine must throw away (see the numerical recipes source code that the subroutine is based on for details).
                Next
            End If

            Dim realinv() As Double
            ReDim realinv(NumberOfTimePoints - 1)
            alglib.fftr1dinv(ComplexArray, NumberOfTimePoints, realinv)

            'The centroid of the linear ramp is alwas at 1+(N-1)/2 in this 1-based array.
            If myPullDownSelection2 = 2 Then
                TimeTranslation = CType(MechValues(1).MechanismValue(MechanismList1), Double)
                ' This is the shift that moves the centroid time, T0 + Centroid * DeltaT, onto the
                ' requested time. The spectrum is then rebuilt from the input, scaled as above and
                ' inverted again.
                TimeTranslation = TimeTranslation - (T0 + Centroid(realinv) * DeltaT)
                TranslateTime(ComplexArray, InputFrequency, MechanismList1, deltaF, T0 - TimeTranslation)
                If myPullDownSelection1 = 0 Then
                    For FrequencyIndex As Integer = 0 To MinTimeRecord - 1
                        ComplexArray(FrequencyIndex) = ComplexArray(FrequencyIndex) * (NumberOfTimePoints * deltaF)
                    Next
                End If
                alglib.fftr1dinv(ComplexArray, NumberOfTimePoints, realinv)
            End If

            ' With selection 1 the sample index wraps modulo N, so rows past N repeat the record.
            ' Example: N = 200 sends row 450 to sample 50. Otherwise rows past N keep their
            ' initial values.
            For kk As Integer = 1 To OutputWave.NRows
                OutputWave.Element(kk, 1) = T0 + ((kk - 1) * DeltaT)
                Dim jj As Integer = kk
                If myPullDownSelection1 = 1 Then
                    Do While jj > NumberOfTimePoints
                        jj -= NumberOfTimePoints
                    Loop
                End If
                If jj <= NumberOfTimePoints Then OutputWave.Element(kk, 2) = realinv(jj - 1)
            Next

            getRealMatrix = ToArray(OutputWave)
        End Function

        ''' <summary>
        ''' Index-weighted mean of the samples, using 0-based indices. Example: {0, 1, 1, 0} gives
        ''' 1.5. Samples that sum to zero give a non-finite Double, not an exception.
        ''' </summary>
        Public Function Centroid(ByRef T() As Double) As Double
            Dim N As Integer = T.Count()
            Dim Numerator As Double = 0, Denominator As Double = 0
            For mm As Integer = 0 To N - 1
                Numerator = Numerator + mm * T(mm)
                Denominator = Denominator + T(mm)
            Next
            Centroid = Numerator / Denominator
        End Function

        ''' <summary>
        ''' Writes columns 2 and 3 of each input row, as real and imaginary parts, into bin CInt(f /
        ''' deltaF). Rows whose bin lies past the array end are dropped, and bins that no row
        ''' reaches are left as they were. A nonzero TimeTranslation multiplies each placed value by
        ''' exp(i*2*pi*bin*deltaF*TimeTranslation), and zero skips the multiply.
        ''' </summary>
        Public Sub TranslateTime(ByRef FrequencyValues() As alglib.complex, ByRef FrequencyValuesInput As RealMatrix, ByRef MechanismList1 As MechanismList, ByVal deltaF As Double, ByVal TimeTranslation As Double)
            Dim FrequencyArrayLength As Integer = FrequencyValues.Count()
            For kk As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' CInt rounds to the nearest integer, ties to even, so a frequency slightly off
                ' the grid still maps to the nearest bin.
                Dim kindex As Integer = CInt(MechanismList1.FrequencyList(kk, 1) / deltaF)
                If kindex <= FrequencyArrayLength - 1 Then
                    FrequencyValues(kindex).x = FrequencyValuesInput(kk, 2)
                    FrequencyValues(kindex).y = FrequencyValuesInput(kk, 3)
                    If TimeTranslation <> 0 Then
                        Dim phasearray = New Complex_Number_Class.Complex
                        phasearray = modComplexFunctions.Exp(toComplex(0, Pi * 2 * kindex * deltaF * TimeTranslation))
                        Dim phase As New alglib.complex(phasearray.Re, phasearray.Im)
                        FrequencyValues(kindex) = phase * FrequencyValues(kindex)
                    End If
                End If
            Next

        End Sub

    End Class

    <Serializable()> _
Partial Public Class Post_TimeToFrequency_FFT
        Implements System.ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' MemberwiseClone copies fields one by one. Every field here is an Integer or a String, so
        ''' the copy shares no mutable state.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            'called when measurement is selected to see if allmeasurements flag is set
            Get
                getAllMultipleMeasurementsAtOnce = False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            'called when measurement is selected to see if this measurement needs  other measurements
            Get
                getMultipleMeasurements = "Input temporal waveform (.waveform)"
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            'called when plugin is selected form dropdown and when a new plugin is selected
            Get
                getTextBoxDescription = ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                'Called when mechanism selection is changed and new plugin is selected allows for textbox update
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            'called when mechanism selection is changed, if array is true, myPulldown selection set to -1

            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            'Name of each value (for example, "Frequency") that is returned by the mechanism/plug-in
            Get
                'Takes the names of the values and puts them into a drop down control, each in one row
                'Get the list of the names
                getNameList = {"Frequency limit for detrending (.parameter)", "Final value of Nicolson ramp (.parameter)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            'Called to determine the extensions for all file types that are used to return a value (for example, ".sparam")
            Get
                SetFileExtensions = {".waveform", ".meas", ".meas_archive", ".parameter"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            'Called to set whether the mechanism requires your frequency list, the datasets frequency list, or none
            Get
                'Returns 1 for using datasets frequency list, -1 otherwise
                setFrequencyList = -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            'Called to set whether the mechanism requires your time list, the datasets time list, or none
            Get
                'Returns 1 for using datasets time list, -1 otherwise
                setTimeList = -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get
                ' The indices are used by getRealMatrix: 1, 4 and 6 zero pad, 2 is the repetitive
                ' signal, 3 and 4 remove the ramp, and 5 and 6 difference the samples.
                Dim PullDownArray1 As String() = {"Finite-energy pulse no zero pad", _
                                                  "Finite-energy pulse with zero pad", _
                                                  "Repetative power signal", _
                                                  "Nicolson FFT of step pulse no zero pad", _
                                                  "Nicolson FFT of step pulse with zero pad", _
                                                  "FFT derivative of step pulse no zero pad", _
                                                  "FFT derivative of step pulse with zero pad"}
                Return PullDownArray1
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get
                Dim PullDownArray1 As String() = {"Do not detrend", _
                                                  "Detrend phase with least squares to detrend limit"}
                Return PullDownArray1
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get
                Dim PullDownArray1 As String() = {"Allow post-processor to determine output frequency list", _
                                                  "Only output frequencies already in output frequency list"}
                Return PullDownArray1
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            'Returns array containing each dropdown box and index of selection made
            Set(ByVal value As Integer())
                ' value needs at least three entries, in the same order as the pull-down lists.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            'Gets a description of the mechanism to be displayed, allows for line-by-line formatting
            Get
                getDescription = {"This post processor uses the FFT to calculate the upper-half of the frequency-domain spectrum of a temporal waveform.", _
                                  "The default time list is determined from the temporal input waveform. You can over-ride this with the pull-down menu.", _
                                  "If you select Finite-energy pulse and the units of temporal signal are u (the units of Times are ns by default), the units of the units of the frequency spectrum will be u-ns or u/GHz.", _
                                  "Pulses can be zero padded. The spacing deltaF of the frequency grid and the padded length of the time record will be determined from the frequency output grid in the pull-down menu.", _
                                  "If you select repetative signal and the units of temporal signal are u (the units of Times are ns by default), the units of the frequency spectrum will be u.", _
                                  "The frequency grid of repetative waveforms will be completely determined by the time grid. By default this time grid is set to the time grid of the input waveform. However, you can over-ride the time grid with the pull-down menus. ", _
                                  "Detrending and control of output frequencies are disabled for repetative signals. Using the Nicolson FFT removes a ramp from step functions and is useful for time-domain network analysis. The same is true of taking the FFT of the differentiated pulse.", _
                                  Nothing, "Written by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            'Called to retrieve extension for the time converted file
            Get
                'This should be set to the converted file extension
                getResultExtension = ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Displays in the the mechanism selection label
                Dim descriptor As String
                descriptor = "Fast Fourier Transform Time to Frequency"
                getTitle = descriptor
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                setConditionLocations = Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                setConditionNameList = Nothing
            End Get
        End Property

        ''' <summary>
        ''' Transforms the waveform samples in column 2 of the getSParams result into the upper half
        ''' of the spectrum. It returns three columns: frequency, real part and imaginary part. When
        ''' FatalError is set, the output comes back as allocated.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim InputWave As New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            Dim OutputWave As New ComplexMatrix(MechanismList1.TimeList.NRows, 1)
            Dim OutputWaveText As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".complex")
            InputWave.Fill(MechanismList1.TimeList)
            Dim FrequencyList1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            'This adds the S-params if necessary to the mechanism
            FrequencyList1 = CType(MultipleModelInput(0).getSParams(MechanismList1), RealMatrix)

            Dim deltaF As Double, DeltaT As Double

            'deltaf is calculated from the input frequency list of the following module
            deltaF = MechanismList1.FrequencyList(2, 1) - MechanismList1.FrequencyList(1, 1)
            DeltaT = InputWave(2, 1) - InputWave(1, 1)


            'The length of the zero-padded sample is determined by DeltaT, not the length of the 
            'time record.
            Dim NumberOfSamples As Integer = Npad(deltaF, DeltaT)

            'Check to make sure frequencies decrease by integer down to zero
            If Abs(CInt(InputWave(1, 1) / DeltaT) - InputWave(1, 1) / DeltaT) > 0.001 Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Frequency and time spacings not compatible."
                getRealMatrix = ToArray(OutputWaveText)
                Exit Function
            End If

            'Find the slope of the linear ramp.

            Select Case myPullDownSelection1
                Case 3, 4
                    Dim ramp As Double = MechValues(1).MechanismValue(MechanismList1)
                    For ii As Integer = 1 To FrequencyList1.NRows
                        ' Subtracts a line rising from 0 at the first row to ramp at the last row.
                        ' Example: with 5 rows and ramp = 1, row 3 loses 0.5. A single row divides
                        ' 0 by 0 and turns the sample into NaN.
                        FrequencyList1.Element(ii, 2) = FrequencyList1.Element(ii, 2) - ramp * (ii - 1) / (FrequencyList1.NRows - 1)
                    Next
                Case 5, 6
                    For ii As Integer = 2 To FrequencyList1.NRows
                        ' Ascending order is required here, because each pass reads row ii before
                        ' the next pass overwrites it, leaving forward differences. Example: {0,
                        ' 1, 1, 1} becomes {1, 0, 0, 0} once the last row is zeroed.
                        FrequencyList1.Element(ii - 1, 2) = FrequencyList1.Element(ii, 2) - FrequencyList1.Element(ii - 1, 2)
                    Next
                    FrequencyList1.Element(FrequencyList1.NRows, 2) = 0
            End Select

            Dim RealArray() As Double

            Select Case myPullDownSelection1
                Case 1, 4, 6
                    ' A negative Npad result marks an inconsistent grid. ReDim zero-fills the
                    ' array, so entries past the input act as padding, and input rows beyond
                    ' NumberOfSamples are dropped.
                    If NumberOfSamples >= 0 Then
                        ReDim RealArray(NumberOfSamples - 1)
                        For ii As Integer = 1 To NumberOfSamples
                            If ii <= FrequencyList1.NRows Then
                                RealArray(ii - 1) = FrequencyList1.Element(ii, 2)
                            End If
                        Next
                    Else
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "N <> 1/(deltaT*deltaF) not allowed."
                        getRealMatrix = ToArray(OutputWaveText)
                        Exit Function
                    End If
                Case Else
                    ' Without padding, the transform length equals the number of input rows.
                    ReDim RealArray(FrequencyList1.NRows - 1)
                    For ii As Integer = 1 To FrequencyList1.NRows
                        RealArray(ii - 1) = FrequencyList1.Element(ii, 2)
                    Next
            End Select

            Dim ComplexArray() As alglib.complex = Nothing
            ' fftr1d returns all N bins, so the lengths below come from ComplexArray.Count.
            alglib.fftr1d(RealArray, ComplexArray)

            ' Counts bins 0 to N/2 of a real spectrum, for example 101 for N = 200 and also for N
            ' = 201.
            Dim MinTimeRecord As Integer = Int(1 + ComplexArray.Count() / 2)
            ' From here on DeltaT is the spacing of the output's first column, 1/(N * deltaF) for
            ' the N-point spectrum. Example: N = 200 and deltaF = 0.01 give DeltaT = 0.5.
            DeltaT = 1.0 / (ComplexArray.Count() * deltaF)

            ' Repetitive signals (selection 2) keep the unscaled FFT sums, which gives them the
            ' units stated in the description.
            If myPullDownSelection1 <> 2 Then
                For ii As Integer = 0 To MinTimeRecord - 1
                    ComplexArray(ii) = ComplexArray(ii) * deltaF 'This compensates for a factor of 1/N that the FFT subroutine must throw away (see the numerical recipes source code that the subroutine is based on for details).
                Next
            End If

            Select Case myPullDownSelection2
                Case 1
                    ' Every bin's phase is unwrapped, passed to PhaseLinearize with the limit from
                    ' MechValues(0), and recombined with the original magnitude, so only the phase
                    ' changes.
                    Dim ramp As Double = MechValues(0).MechanismValue(MechanismList1)
                    Dim NormalizedUnWrappedPhase As New RealMatrix(ComplexArray.Count(), 1, "")
                    Dim NormalizedPhase As New RealMatrix(ComplexArray.Count(), 1, "")
                    Dim FrequencyList As New RealMatrix(ComplexArray.Count(), 1, "")
                    For ii As Integer = 0 To ComplexArray.Count() - 1
                        NormalizedUnWrappedPhase.Element(ii + 1, 1) = Atan2(ComplexArray(ii).y, ComplexArray(ii).x)
                        FrequencyList.Element(ii + 1, 1) = ii * DeltaT
                    Next
                    NormalizedPhase.Fill(UnWrap(NormalizedUnWrappedPhase))
                    NormalizedUnWrappedPhase.Fill(PhaseLinearize(NormalizedPhase, FrequencyList, ramp))
                    For ii As Integer = 0 To ComplexArray.Count() - 1
                        Dim Magnitude As Double = Sqrt(ComplexArray(ii).x * ComplexArray(ii).x + ComplexArray(ii).y * ComplexArray(ii).y)
                        ComplexArray(ii).x = Magnitude * Cos(NormalizedUnWrappedPhase.Element(ii + 1, 1))
                        ComplexArray(ii).y = Magnitude * Sin(NormalizedUnWrappedPhase.Element(ii + 1, 1))
                    Next

                Case Else
                    'Dont detrend
                    If MechanismList1.FrequencyList(1, 1) <> 0.0 Then
                        Dim phasearray = New Complex_Number_Class.Complex
                        Dim phase As New Complex_Number_Class.Complex(1, 0)
                        phasearray = modComplexFunctions.Exp(toComplex(0, -2 * Pi * deltaT * MechanismList1.FrequencyList(1, 1)))
                        For kk As Integer = 1 To MinTimeRecord - 1
                            phase = phase * phasearray
                            Dim complexphase As New alglib.complex(phase.Re, phase.Im)
                            ComplexArray(kk) = complexphase * ComplexArray(kk)
                        Next
                    End If
            End Select

            'This will add a three-column output frequency list to the input of the waveform converter
            If myPullDownSelection3 = 1 And myPullDownSelection1 <> 2 Then
                OutputWaveText.Vector(1) = InputWave
                For kk As Integer = 1 To InputWave.NRows
                    ' Assigning the Double quotient to an Integer rounds it to the nearest bin
                    ' before the check below.
                    Dim jj As Integer = InputWave(kk, 1) / DeltaT
                    If Abs(jj - InputWave(kk, 1) / DeltaT) > 0.001 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "Frequency and time spacings not compatible."
                        getRealMatrix = ToArray(OutputWaveText)
                        Exit Function
                    ElseIf jj < MinTimeRecord Then
                        OutputWaveText.Element(kk, 2) = ComplexArray(jj).x
                        OutputWaveText.Element(kk, 3) = ComplexArray(jj).y
                    End If
                Next
            Else
                ' Here the output has MinTimeRecord rows, bins 0 to N/2, with the bin frequency in
                ' column 1.
                OutputWaveText.ReDimension(MinTimeRecord, 3)
                'Fill in first two columns with frequencies.
                For jj As Integer = 1 To MinTimeRecord
                    OutputWaveText.Element(jj, 1) = (jj - 1) * DeltaT
                    OutputWaveText.Element(jj, 2) = ComplexArray(jj - 1).x
                    OutputWaveText.Element(jj, 3) = ComplexArray(jj - 1).y
                Next
            End If

            getRealMatrix = ToArray(OutputWaveText)

        End Function
    End Class
#End Region

    <Serializable()> _
Partial Public Class Post_NormalizedPowers

        Implements System.ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Deep copy by a BinaryFormatter round trip. It depends on the class being marked
        ''' Serializable and on every field being serializable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As New System.IO.MemoryStream()
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

#Region "Common Interface to post processor"
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            'called when measurement is selected to see if allmeasurements flag is set
            Get
                getAllMultipleMeasurementsAtOnce = False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            'called when measurement is selected to see if this measurement needs  other measurements
            Get
                getMultipleMeasurements = "VNA-corrected and combined input channel measurements (.s2p, .csv, .meas)"
            End Get
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            'called when mechanism selection is changed, if array is true, myPulldown selection set to -1

            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            'Name of each value (for example, "Frequency") that is returned by the mechanism/plug-in
            Get
                'Takes the names of the values and puts them into a drop down control, each in one row
                'Get the list of the names
                getNameList = {"Reference channel measurement (.s2p, .csv, .meas)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            'Called to determine the extensions for all file types that are used to return a value (for example, ".sparam")
            Get
                SetFileExtensions = {".s2p", ".meas", ".csv", ".meas_archive"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            'Called to set whether the mechanism requires your frequency list, the datasets frequency list, or none
            Get
                'Returns 1 for using datasets frequency list, -1 otherwise
                setFrequencyList = -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            'Called to set whether the mechanism requires your time list, the datasets time list, or none
            Get
                'Returns 1 for using datasets time list, -1 otherwise
                setTimeList = -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get

                Dim PullDownArray1 As String() = {"Complex channel response", "Channel path loss (power)", "Frequency-averaged path loss"}

                Return PullDownArray1
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get
                Dim PullDownArray2 As String() = {"No filter", _
                                                  "Hamming filter"}

                Return PullDownArray2
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            'Called at loadtime or when mechanism is changed, gets a list of options that will be displayed in a pulldown box
            Get
                Dim PullDownArray3() As String = Nothing
                Return PullDownArray3
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            'Returns array containing each dropdown box and index of selection made
            Set(ByVal value As Integer())
                ' There is no third pull-down list, yet value(2) is still read, so callers must
                ' pass three entries.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            'called when plugin is selected form dropdown and when a new plugin is selected
            Get
                getTextBoxDescription = ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                'Called when mechanism selection is changed and new plugin is selected allows for textbox update
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            'Gets a description of the mechanism to be displayed, allows for line-by-line formatting
            Get
                getDescription = {"This post processor normalizes each channel measurement by the reference measurement to determine the channel response.", _
                                  "  Complex channel response: Calculates the complex channel response H(f)/H_ref(f). In this case, you can choose a filter as well.", _
                                  "  Channel path loss (power): Calculates the channel path loss |H(f)|/|H_ref(f)|.  Looking at the dB value gives |H(f)|^2/|H_ref(f)|^2. No filters are applied. The Combine module is usually called first to find the mean of the individual path-loss measurements.", _
                                  "  Frequency-averaged path loss: Calculates the frequency-averaged path loss, the square root of the mean of |H(f)|^2 divided by |H_ref(f)|^2. This gives the mean path loss over the channel. No filters are applied.", _
                                  "By default the algorithm uses the frequencies in the channel measurements. These frequencies can be over-ridden with the input frequency pull-down menu.", _
                                  Nothing, "Written by Alex Morgan and Sam Taylor."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            'Called to retrieve extension for the time converted file
            Get
                'This should be set to the converted file extension
                getResultExtension = ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Displays in the the mechanism selection label
                Dim descriptor As String
                descriptor = "PELSALIO Path-Loss Calculation"
                getTitle = descriptor
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                setConditionLocations = Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                setConditionNameList = Nothing
            End Get
        End Property

#End Region

    End Class 'Normalized powers

    
    ''' <summary>
    ''' Number of points of a transform whose sample spacings are Delta1 and Delta2 (a frequency step and
    ''' a time step, in either order): N = 1/(Delta1*Delta2). Returns -1 when that is not within 0.001
    ''' of an integer, marking grids that do not fit together.
    ''' </summary>
    Public Function Npad(ByVal Delta1 As Double, ByVal Delta2 As Double) As Integer
        Dim N As Double = 1.0 / (Delta1 * Delta2)
        If Double.IsNaN(N) OrElse Double.IsInfinity(N) OrElse Math.Abs(Math.Round(N) - N) > 0.001 Then Return -1
        Return CInt(Math.Round(N))
    End Function

End Module 'PostProcessorModule
