' Aligns and measures modulated waveforms, and declares settings for two post-processors that a
' host drives through properties. Post_PELSALIO_EVM scales a measured complex vector to an ideal
' one, groups sampled points into distinct constellation points, and removes a linear phase trend
' across frequency indexes with a magnitude-weighted least-squares fit. When the class's
' myPullDownSelection2 is 2, that fit is first preceded by a whole-sample time shift taken from an
' inverse-FFT peak. Post_Modulated_Signal_Generator builds a time axis and a modulated signal from
' six parameters and three pull-down choices, which must arrive through setPullDownSelections
' before getRealMatrix runs. Post_PowerDirectComparison only publishes names, extensions,
' descriptions and output names, and both host-facing classes deep-copy themselves through a
' binary serialization round trip.
Option Strict Off
Option Explicit On
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Imports Complex_Number_Class

Partial Public Module PostProcessorModule

    ''' <summary>
    ''' Use the PELSALIO standard EVM algorithm to get the residual magnitude difference between a measured and ideal waveform
    ''' </summary>
    Partial Public Class Post_PELSALIO_EVM
        Implements ICloneable

        ''' <summary>
        ''' Returns A times x, and A is also handed back through the ByRef argument. A is sqrt(total
        ''' ideal power / total measured power) divided by the RMS magnitude of the distinct ideal
        ''' points. The first factor brings x to the ideal's power, and the second sets the distinct
        ''' ideal points to unit RMS. For example, ideal points of ±1 (repeated) and a measurement
        ''' at twice that amplitude give sqrt(1/4) / sqrt(2/2) = 0.5. x and xideal are read over
        ''' x.NRows rows, so xideal needs at least that many rows.
        ''' </summary>
        Private Function normaliseConstellation(ByRef x As ComplexMatrix, ByRef xideal As ComplexMatrix, ByRef A As Double) As ComplexMatrix

            'find peak power of ideal constellation
            Dim sumPowerMeas As Double = 0
            Dim sumPowerIdeal As Double = 0
            Dim sumPowerIdealUnique As Double = 0
            Dim counter As Integer = 0
            Dim PeakPower As Double = 0
            ' PeakPower holds the largest ideal magnitude, not a squared value. Its hundredth is
            ' the tolerance used below to decide whether two ideal points are the same point.
            For i = 1 To x.NRows
                If Abs(xideal(i, 1)) > PeakPower Then PeakPower = Abs(xideal(i, 1))
            Next

            For i = 1 To x.NRows
                sumPowerMeas += Abs(x(i, 1)) ^ 2
                sumPowerIdeal += Abs(xideal(i, 1)) ^ 2
                Dim PointFound As Boolean = False
                ' The first row always counts as distinct, so counter is at least 1 whenever x has
                ' rows. Each later row is compared against all earlier rows, so the cost grows
                ' with the square of the row count.
                If i > 1 Then
                    For j = 1 To i - 1
                        If Abs(xideal(i, 1) - xideal(j, 1)) < PeakPower / 100 Then
                            PointFound = True
                        End If
                    Next
                End If
                If PointFound = False Then
                    counter += 1
                    sumPowerIdealUnique += Abs(xideal(i, 1)) ^ 2
                End If
            Next

            ' Worked case: ideal values 1, 1, −1, −1 with measured values 2, 2, −2, −2 give
            ' sumPowerIdeal 4, sumPowerMeas 16, two distinct points of power 1 each, so A = 0.5 /
            ' 1 = 0.5.
            A = Math.Sqrt(sumPowerIdeal / sumPowerMeas) / Math.Sqrt(sumPowerIdealUnique / counter)
            Dim Normalized As New ComplexMatrix(x.NRows, 1)
            Normalized = A * x
            Return Normalized
        End Function

        ''' <summary>
        ''' Picks NSampleTimes samples from x, starting at row kFirstSample and stepping
        ''' kSampleSpacing rows, wrapping past the end back to row 1. It then groups them into
        ''' distinct points using a tolerance of 1% of the largest sampled magnitude.
        ''' NConstellationPoints and Residuals are overwritten. XConstMax and YConstMax are only
        ''' replaced by points of larger magnitude, so the caller's incoming values act as the
        ''' starting maximum and can carry over between calls.
        ''' </summary>
        Public Sub FindConstellation( _
         ByRef x As ComplexMatrix, _
         ByVal kFirstSample As Integer, _
         ByVal kSampleSpacing As Integer, _
         ByVal NSampleTimes As Integer, _
        ByRef NConstellationPoints As Integer, _
        ByRef Residuals As Double, _
        ByRef XConstMax As Double, _
        ByRef YConstMax As Double)

            'Find all ideal samples, risk of duplication

            'Identify all points that do not recur


            Dim SampledVector As New ComplexMatrix(NSampleTimes, 1)

            For kSampleTime As Integer = 1 To NSampleTimes
                Dim kCopy As Integer = kFirstSample + (kSampleTime - 1) * kSampleSpacing
                ' The wrap subtracts whole lengths, e.g. 100 rows, kFirstSample 90, spacing 8: the
                ' third sample is row 106, which becomes row 6. Only indexes above NRows are
                ' wrapped, so kFirstSample must be at least 1.
                Do While kCopy > x.NRows
                    kCopy -= x.NRows
                Loop

                SampledVector(kSampleTime, 1) = x(kCopy, 1)
            Next

            Dim MaxMagnitude As Double = 0
            For kSampleTime = 1 To SampledVector.NRows
                If Abs(SampledVector(kSampleTime, 1)) > MaxMagnitude Then MaxMagnitude = Abs(SampledVector(kSampleTime, 1))
            Next

            ' The first sample seeds the list of distinct points. The arrays then grow by one
            ' element each time an unmatched sample is found.
            Dim X_IQ(0), Y_IQ(0) As Double
            X_IQ(0) = SampledVector.Element(1, 1).Re
            Y_IQ(0) = SampledVector.Element(1, 1).Im
            NConstellationPoints = 1
            ' Magnitudes are compared as squared distances from the origin, which avoids a square
            ' root and gives the same ordering.
            If X_IQ(0) ^ 2 + Y_IQ(0) ^ 2 > XConstMax ^ 2 + YConstMax ^ 2 Then
                XConstMax = X_IQ(0)
                YConstMax = Y_IQ(0)
            End If
            Residuals = 0
            For kSampleTime = 2 To SampledVector.NRows
                Dim PointMatch As Boolean = False
                For i = 0 To NConstellationPoints - 1
                    ' A sample is matched against the stored first member of each point, not a
                    ' running mean. Only the first matching point is counted, and its distance is
                    ' added to Residuals.
                    If PointMatch = False And Abs(SampledVector(kSampleTime, 1) - toComplex(X_IQ(i), Y_IQ(i))) < MaxMagnitude / 100 Then
                        PointMatch = True
                        Residuals = Residuals + Abs(SampledVector(kSampleTime, 1) - toComplex(X_IQ(i), Y_IQ(i)))
                    End If
                Next
                ' An unmatched sample becomes a new distinct point. Both coordinate arrays are
                ' resized to the new count before the value is stored.
                If PointMatch = False Then
                    NConstellationPoints = NConstellationPoints + 1
                    ReDim Preserve X_IQ(NConstellationPoints - 1)
                    X_IQ(NConstellationPoints - 1) = SampledVector(kSampleTime, 1).Re
                    ReDim Preserve Y_IQ(NConstellationPoints - 1)
                    Y_IQ(NConstellationPoints - 1) = SampledVector(kSampleTime, 1).Im

                    'Update max if necessary
                    If X_IQ(NConstellationPoints - 1) ^ 2 + Y_IQ(NConstellationPoints - 1) ^ 2 > XConstMax ^ 2 + YConstMax ^ 2 Then
                        'New max found
                        XConstMax = X_IQ(NConstellationPoints - 1)
                        YConstMax = Y_IQ(NConstellationPoints - 1)
                    End If


                End If
            Next kSampleTime

        End Sub

        ''' <summary>
        ''' Works like normaliseConstellation, but divides by the peak ideal magnitude instead of
        ''' the RMS of the distinct points, so the largest ideal point maps to magnitude 1. For
        ''' example, equal total powers and an ideal peak of 3 give A = 1/3.
        ''' </summary>
        Private Function normaliseConstellationMax(ByRef x As ComplexMatrix, ByRef xideal As ComplexMatrix, ByRef A As Double) As ComplexMatrix

            'find peak power of ideal constellation
            Dim sumPowerMeas As Double = 0
            Dim sumPowerIdeal As Double = 0
            Dim PeakPower As Double = 0
            For i = 1 To x.NRows
                sumPowerMeas += Abs(x(i, 1)) ^ 2
                sumPowerIdeal += Abs(xideal(i, 1)) ^ 2
                If PeakPower < Abs(xideal(i, 1)) Then
                    PeakPower = Abs(xideal(i, 1))
                End If
            Next

            A = Math.Sqrt(sumPowerIdeal / sumPowerMeas) / PeakPower
            Dim Normalized As New ComplexMatrix(x.NRows, 1)
            Normalized = A * x
            Return Normalized
        End Function


        ''' <summary>
        ''' Runs PhaseAdjust on four copies of Measured, each shifted in time by 0, 0.25, 0.5 or
        ''' 0.75 of a sample. It returns the result with the smallest residual, which covers offsets
        ''' that fall between samples. Each copy is a new matrix from TranslateTimeZero, so in-place
        ''' edits made by PhaseAdjust reach the copy and not the caller's Measured.
        ''' </summary>
        Private Function RobustPhaseAdjust(ByRef Measured As ComplexMatrix, ByRef Ideal As ComplexMatrix, ByRef Residual As Double) As ComplexMatrix

            'Attempts phase adjust with various translations across one sample time. Returns best phase adjust.

            'Approach: Compute phase adjust with various trials. Keep the one with lowest residual.

            Dim TranslatedMeasured1 As ComplexMatrix
            Dim Residual1 As Double = 0
            Dim PhaseAdjusted1 As ComplexMatrix
            Dim TranslatedMeasured2 As ComplexMatrix
            Dim Residual2 As Double = 0
            Dim PhaseAdjusted2 As ComplexMatrix
            Dim TranslatedMeasured3 As ComplexMatrix
            Dim Residual3 As Double = 0
            Dim PhaseAdjusted3 As ComplexMatrix
            Dim TranslatedMeasured4 As ComplexMatrix
            Dim Residual4 As Double = 0
            Dim PhaseAdjusted4 As ComplexMatrix

            Dim OutputPhaseAdjusted As ComplexMatrix

            TranslatedMeasured1 = TranslateTimeZero(Measured, 0)
            PhaseAdjusted1 = PhaseAdjust(TranslatedMeasured1, Ideal, Residual1)

            TranslatedMeasured2 = TranslateTimeZero(Measured, 0.25)
            PhaseAdjusted2 = PhaseAdjust(TranslatedMeasured2, Ideal, Residual2)

            TranslatedMeasured3 = TranslateTimeZero(Measured, 0.5)
            PhaseAdjusted3 = PhaseAdjust(TranslatedMeasured3, Ideal, Residual3)

            TranslatedMeasured4 = TranslateTimeZero(Measured, 0.75)
            PhaseAdjusted4 = PhaseAdjust(TranslatedMeasured4, Ideal, Residual4)

            ' The four blocks run in order, so on a tie the later candidate overwrites the earlier
            ' one. With ordinary numeric residuals at least one block always assigns
            ' OutputPhaseAdjusted.
            If (Residual1 <= Residual2) And (Residual1 <= Residual3) And (Residual1 <= Residual4) Then
                OutputPhaseAdjusted = PhaseAdjusted1
                Residual = Residual1
            End If
            If (Residual2 <= Residual1) And (Residual2 <= Residual3) And (Residual2 <= Residual4) Then
                OutputPhaseAdjusted = PhaseAdjusted2
                Residual = Residual2
            End If
            If (Residual3 <= Residual1) And (Residual3 <= Residual2) And (Residual3 <= Residual4) Then
                OutputPhaseAdjusted = PhaseAdjusted3
                Residual = Residual3
            End If
            If (Residual4 <= Residual1) And (Residual4 <= Residual2) And (Residual4 <= Residual3) Then
                OutputPhaseAdjusted = PhaseAdjusted4
                Residual = Residual4
            End If

            Return OutputPhaseAdjusted
        End Function

        ''' <summary>
        ''' Multiplies frequency row k by exp(j·2π·Fraction·k), a phase ramp that shifts the time
        ''' origin by Fraction of a sample. For example, Fraction 0.25 turns row 2 by π. A Fraction
        ''' of 0 returns an unchanged copy.
        ''' </summary>
        Private Function TranslateTimeZero(ByRef Measured As ComplexMatrix, ByVal Fraction As Double) As ComplexMatrix

            'Translates time zero by given amount. Useful when seek convolution maximum across one sample time.

            Dim TranslatedMeasured As New ComplexMatrix(Measured.NRows, 1)

            For kFrequency As Integer = 1 To Measured.NRows
                TranslatedMeasured(kFrequency, 1) = Measured(kFrequency, 1) * Exp(toComplex(0, 2 * Math.PI * Fraction * kFrequency))
            Next

            Return TranslatedMeasured
        End Function

        ''' <summary>
        ''' Finds the phase of Measured·conj(Ideal) at each frequency row, unwraps it, and fits a
        ''' straight line m·k + n weighted by |Ideal|. It removes that line from Measured and
        ''' returns the result. Residual is set to the square root of the summed squared remaining
        ''' phase errors. When the time-alignment option is on, Measured is changed in place, so the
        ''' caller's matrix is altered.
        ''' </summary>
        Private Function PhaseAdjust(ByRef Measured As ComplexMatrix, ByRef Ideal As ComplexMatrix, ByRef Residual As Double) As ComplexMatrix

            Dim Phase1 As New RealMatrix(Measured.NRows, 1, "")
            Dim UnwrappedPhase1 As New RealMatrix(Measured.NRows, 1, "")
            Dim PhaseDifference4 As New RealMatrix(Measured.NRows, 1, "")
            Dim Mag4 As New RealMatrix(Measured.NRows, 1, "")

            Dim PhaseAdjusted4 As New ComplexMatrix(Measured.NRows, 1)

            Dim kFrequency As Integer
            Dim A As Double
            Dim B As Double
            Dim S As Double
            Dim Sx As Double
            Dim Sy As Double
            Dim Sxx As Double
            Dim Sxy As Double
            Dim m As Double
            Dim n As Double
            Dim PhaseAdjusted As Boolean
            Dim i As Integer

            For kFrequency = 1 To Measured.NRows
                ' This first unwrapped phase difference is used only as the first curve of the
                ' diagnostic plot further down.
                PhaseDifference4(kFrequency, 1) = Arg(Measured(kFrequency, 1) * Conj(Ideal(kFrequency, 1)))
                Mag4(kFrequency, 1) = Abs(Ideal(kFrequency, 1))
            Next
            PhaseDifference4 = UnWrapSpecial(PhaseDifference4, Mag4)

            ' Measured·conj(Ideal) over frequency, inverse-transformed, gives the
            ' cross-correlation over time. The index of its largest magnitude, kMax (1-based),
            ' gives a delay of kMax − 1 whole samples.
            If myPullDownSelection2 = 2 Then
                'Find the time translation from the peak of the baseband convolution
                Dim MaxConvolution As Double = 0
                Dim kMax As Integer = -1
                Dim Convolution(Measured.NRows - 1) As alglib.complex
                Dim ConvolutionMagnitude As New RealMatrix(Measured.NRows, 1, "")
                Dim TimeAxis As New RealMatrix(Measured.NRows, 1, "")
                Dim NFrequencies As Integer
                Dim DeltaPhase As Double
                For kFrequency = 1 To Measured.NRows
                    Dim Product As Complex = Measured(kFrequency, 1) * Conj(Ideal(kFrequency, 1))
                    Convolution(kFrequency - 1) = New alglib.complex(Product.Re, Product.Im)
                Next
                alglib.fftc1dinv(Convolution)
                For kTime As Integer = 1 To Measured.NRows
                    Dim Magnitude As Double = Abs(toComplex(Convolution(kTime - 1).x, Convolution(kTime - 1).y))
                    ConvolutionMagnitude(kTime, 1) = Magnitude
                    TimeAxis(kTime, 1) = kTime
                    If MaxConvolution < Magnitude Then
                        MaxConvolution = Magnitude
                        kMax = kTime
                    End If
                Next
                NFrequencies = Measured.NRows
                ' For example, 64 rows and kMax = 5 give DeltaPhase = −2π·4/64 = −π/8. Row k is
                ' then turned by +π·k/8, which removes that 4-sample delay.
                DeltaPhase = -2 * Math.PI * (kMax - 1) / NFrequencies
                For kFrequency = 1 To Measured.NRows
                    Dim Angle As Double = -(DeltaPhase * kFrequency + 0)
                    Measured(kFrequency, 1) = Measured(kFrequency, 1) * toComplex(Math.Cos(Angle), Math.Sin(Angle))
                Next

                ' Diagnostic only: this recomputes the correlation after the shift and plots both
                ' magnitude curves. It does not change Measured.
                If First = True Then
                    Dim MaxConvolutionAfter As Double = 0
                    Dim ConvolutionAfter(Measured.NRows - 1) As alglib.complex
                    Dim ConvolutionMagnitudeAfter As New RealMatrix(Measured.NRows, 1, "")
                    For kFrequency = 1 To Measured.NRows
                        Dim ProductAfter As Complex = Measured(kFrequency, 1) * Conj(Ideal(kFrequency, 1))
                        ConvolutionAfter(kFrequency - 1) = New alglib.complex(ProductAfter.Re, ProductAfter.Im)
                    Next
                    alglib.fftc1dinv(ConvolutionAfter)
                    For kTime As Integer = 1 To Measured.NRows
                        Dim MagnitudeAfter As Double = Abs(toComplex(ConvolutionAfter(kTime - 1).x, ConvolutionAfter(kTime - 1).y))
                        ConvolutionMagnitudeAfter(kTime, 1) = MagnitudeAfter
                        TimeAxis(kTime, 1) = kTime
                        If MaxConvolutionAfter < MagnitudeAfter Then
                            MaxConvolutionAfter = MagnitudeAfter
                        End If
                    Next
                    Dim Plot2 As New Plot("Time index", "|Meas Ideal*|", "Baseband convolution - DeltaPhase = " & DeltaPhase.ToString, False, 0, 0)
                    Plot2.AddCurve(TimeAxis, ConvolutionMagnitude, "Before temporal translation", -1, -1, False, True)
                    Plot2.AddCurve(TimeAxis, ConvolutionMagnitudeAfter, "After temporal translation", -1, -1, False, True)
                    Plot2.Show()
                End If
            End If

            ' http://mathworld.wolfram.com/LeastSquaresFittingPolynomial.html
            ' http://numerical.recipes/ See paragraph 15.2

            For kFrequency = 1 To Measured.NRows
                ' The phase is recomputed here because Measured may have just been shifted in
                ' time.
                Mag4(kFrequency, 1) = Abs(Ideal(kFrequency, 1))
                Phase1(kFrequency, 1) = Arg(Measured(kFrequency, 1) * Conj(Ideal(kFrequency, 1)))
            Next
            UnwrappedPhase1 = UnWrapSpecial(Phase1, Mag4)

            'http://mathworld.wolfram.com/LeastSquaresFittingPolynomial.html
            'https://en.wikipedia.org/wiki/Simple_linear_regression#Fitting_the_regression_line


            Do
                ' Weighted linear regression of unwrapped phase on row index k, with weight
                ' |Ideal(k)|. The slope is m = (S·Sxy − Sx·Sy)/(S·Sxx − Sx²) and the intercept is
                ' n = (Sy − m·Sx)/S. Rows with zero weight add nothing to the fit. At least two
                ' rows with different k and non-zero weight are needed, or the denominator is
                ' zero.
                S = 0
                Sx = 0
                Sy = 0
                Sxx = 0
                Sxy = 0
                For kFrequency = 1 To Measured.NRows
                    A = Mag4(kFrequency, 1)
                    Sx = Sx + kFrequency * A
                    Sy = Sy + UnwrappedPhase1(kFrequency, 1) * A
                    Sxx = Sxx + CDbl(kFrequency) * kFrequency * A
                    Sxy = Sxy + kFrequency * UnwrappedPhase1(kFrequency, 1) * A
                    S = S + A
                Next
                m = (S * Sxy - Sx * Sy) / (S * Sxx - Sx * Sx)
                n = (Sy - m * Sx) / S

                PhaseAdjusted = False
                i = 0
                ' Each weighted phase is moved by whole turns of 2π into the range from B − π to B
                ' + π around the fitted line. If any phase moved, the loop refits with the
                ' corrected phases, and it repeats until one full pass moves none.
                For kFrequency = 1 To Measured.NRows
                    If Mag4(kFrequency, 1) > 0 Then
                        B = m * kFrequency + n
                        Do While UnwrappedPhase1(kFrequency, 1) > B + Math.PI
                            UnwrappedPhase1(kFrequency, 1) = UnwrappedPhase1(kFrequency, 1) - 2 * Math.PI
                            PhaseAdjusted = True
                        Loop
                        Do While UnwrappedPhase1(kFrequency, 1) < B - Math.PI
                            UnwrappedPhase1(kFrequency, 1) = UnwrappedPhase1(kFrequency, 1) + 2 * Math.PI
                            PhaseAdjusted = True
                        Loop
                    End If
                Next
                If i > 10 Then
                    MsgBox("Post_PELSALIO_EVM Warning: Unable to unwrap phase!", MsgBoxStyle.Information, "PELSALIO Standard EVM Algorithm")
                End If
            Loop Until (PhaseAdjusted = False) Or (i > 10)

            For kFrequency = 1 To Measured.NRows
                ' Subtracting the fitted phase m·k + n from every row, including zero-weight rows,
                ' leaves only the residual phase error against Ideal.
                PhaseAdjusted4(kFrequency, 1) = Measured(kFrequency, 1) * Exp(toComplex(0, -(m * kFrequency + n)))
            Next

            Residual = 0

            ' The residual covers every row with no weighting and is not divided by the row count,
            ' so it grows with vector length. Each term is already wrapped by Arg.
            For kFrequency = 1 To Measured.NRows
                A = Arg(PhaseAdjusted4(kFrequency, 1) * Conj(Ideal(kFrequency, 1)))
                Residual = Residual + A * A
            Next
            Residual = Math.Sqrt(Residual)

            ' Diagnostic plot shown while First is True. The horizontal axis is centred on zero,
            ' e.g. 5 rows give −2, −1, 0, 1, 2.
            If First = True Then
                Dim Plot1 As New Plot("Frequency index", "Magnitude or phase in radians", "Phase alignment (residual = " & Residual.ToString & ")", False, 0, 0)
                Dim NewFrequencyAxis As New RealMatrix(Measured.NRows, 1, "")
                Dim UnwrappedPhase5 As New RealMatrix(Measured.NRows, 1, "")
                Dim Residual1 As New RealMatrix(Measured.NRows, 1, "")
                For i = 1 To Measured.NRows
                    NewFrequencyAxis(i, 1) = i - 1 - (Measured.NRows - 1) / 2
                    UnwrappedPhase5(i, 1) = m * i + n
                    Residual1(i, 1) = Arg(PhaseAdjusted4(i, 1) * Conj(Ideal(i, 1)))
                Next
                Plot1.AddCurve(NewFrequencyAxis, PhaseDifference4, "Unwrapped phase of (Meas Ideal*)", -1, -1, False, True)
                Plot1.AddCurve(NewFrequencyAxis, Phase1, "Wrapped phase of (Meas Ideal*) after convolution adjusts time", -1, -1, False, True)
                Plot1.AddCurve(NewFrequencyAxis, UnwrappedPhase1, "Unwrapped phase of (Meas Ideal*) after convolution and mx+b fit", -1, -1, False, True)
                Plot1.AddCurve(NewFrequencyAxis, UnwrappedPhase5, "Fit mx+b to phase of (Meas Ideal*)", -1, -1, False, True)
                Plot1.AddCurve(NewFrequencyAxis, Residual1, "Residual phase difference", -1, -1, False, True)
                Plot1.Show()
            End If

            Return PhaseAdjusted4
        End Function

        ''' <summary>
        ''' Unwraps a phase column, skipping rows whose Mag is 0. The first non-zero-magnitude row
        ''' is the reference. Each later weighted row is shifted by the whole number of 2π turns
        ''' nearest to Offset, a predicted value. Zero-magnitude rows are left as they are.
        ''' </summary>
        Public Function UnWrapSpecial(ByVal R As RealMatrix, ByVal Mag As RealMatrix) As RealMatrix

            Dim Offset As Double
            Dim LastPhase As Double

            ' A single row has nothing to unwrap and is returned as it is.
            If (R.NRows = 1) Then
                UnWrapSpecial = R
                Exit Function
            End If


            Dim DeltaVector As Long
            Dim kStartStrip As Integer = 0
            For kFrequency = 1 To R.NRows
                ' This loop stops at the first row with non-zero magnitude. If every magnitude is
                ' zero it runs to the last row, and the loop below then does nothing.
                Offset = R(kFrequency, 1)
                LastPhase = R(kFrequency, 1)
                kStartStrip = kFrequency
                If Mag(kFrequency, 1) > 0 Then Exit For
            Next kFrequency

            For kFrequency = kStartStrip + 1 To R.NRows
                If Mag(kFrequency, 1) > 0 Then
                    ' CLng rounds to the nearest whole number. For example, a reference of 0.1 at
                    ' row 1 and a value of 6.5 at row 2 give (6.5 − 0.1)/2π ≈ 1.02, so one turn is
                    ' removed, leaving about 0.217.
                    DeltaVector = CLng((R(kFrequency, 1) - Offset) / (2 * Math.PI))
                    R(kFrequency, 1) = R(kFrequency, 1) - DeltaVector * 2 * Math.PI
                    ' LastPhase stays at the reference phase, so the added term is the rise since
                    ' the reference divided by k + 1. Continuing the example: 0.217 + (0.217 −
                    ' 0.1)/3 ≈ 0.256 becomes the prediction for the next weighted row.
                    Offset = R(kFrequency, 1) + (R(kFrequency, 1) - LastPhase) / (kFrequency + 1)
                End If
            Next kFrequency

            Return R

        End Function
    End Class


    ''' <summary>
    ''' Modulate a pseudo-random binary sequence.
    ''' </summary>
    <Serializable()> Public Class Post_Modulated_Signal_Generator
        Implements ICloneable

        ''' <summary>
        ''' Serializing Me to memory and reading it back gives a copy with its own instances of
        ''' every referenced object. This needs the class and all its field types to be
        ''' serializable.
        ''' </summary>
        Public Function Clone() Implements System.ICloneable.Clone

            'This ensures that all reference objects are cloned--not copied

            'Step 1: Create stream
            Dim MemStream As New MemoryStream()
            Dim BinForm As New BinaryFormatter()

            'Step 2: Serialize
            BinForm.Serialize(MemStream, Me)

            'Step 3: Repostion stream head
            MemStream.Seek(0, SeekOrigin.Begin)

            'Step 4: Deserialize
            Clone = BinForm.Deserialize(MemStream)

        End Function

        ''' <summary>
        ''' The three selections stay at −1 until the host sets them through setPullDownSelections.
        ''' First starts True.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        Dim First As Boolean = True

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                Me.myTextBoxContents = Value

            End Set
        End Property
        ''' <summary>
        ''' One flag per pull-down list, matching the three lists below.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False,
                                      False,
                                      False}
            End Get
        End Property
        ''' <summary>
        ''' The order of these six names is the order of MechValues(0) to MechValues(5) read in
        ''' getRealMatrix.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Center frequency (.parameter)",
                                     "Number of time samples per wavelength (.parameter)",
                                     "Number of symbols (.parameter)",
                                     "Symbol sampling interval (.parameter)",
                                     "Filter delay (.parameter)",
                                     "Filter alpha (.parameter)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".parameter"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"BPSK",
                                     "QPSK",
                                     "16 QAM",
                                     "64 QAM",
                                     "256 QAM",
                                     "1024 QAM"}
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"PRBS",
                                     "Random sequence 1",
                                     "Random sequence 2",
                                     "Random sequence 3"}
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"No noise",
                                     "Noise level: +10 dBc",
                                     "Noise level: +0 dBc",
                                     "Noise level: -10 dBc",
                                     "Noise level: -20 dBc",
                                     "Noise level: -30 dBc",
                                     "Noise level: -40 dBc",
                                     "Noise level: -50 dBc"}
            End Get
        End Property
        ''' <summary>
        ''' Value must hold at least three entries, one for each pull-down list, or indexing fails.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                Me.myPullDownSelection1 = Value(0)
                Me.myPullDownSelection2 = Value(1)
                Me.myPullDownSelection3 = Value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()

            Get

                Dim description As String() = New String() {"This post processor generates ideal modulated signals.",
                                                            Nothing,
                                                            "Written by Alex Morgan. "}

                Return description
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".waveform"
            End Get
        End Property
        ReadOnly Property getTitle() As String

            Get
                Dim Result As String

                Result = "Generate modulated signal"

                Return Result

            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()

            Get


                setConditionLocations = Nothing

            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()

            Get


                setConditionNameList = Nothing

            End Get
        End Property

        ''' <summary>
        ''' Reads the six parameters in the order of getNameList and builds a two-column result: a
        ''' time axis and the generated signal. The pull-down selections are passed straight to
        ''' GenerateQAMTestSignal, so they must be set before this call.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues As Object(),
                           ByVal MechanismList1 As Complex_Number_Class.MechanismList,
                           ByVal MultipleModelInput() As Object) As Object()

            Dim CarrierFrequency As Double = MechValues(0).MechanismValue(MechanismList1)
            Dim SymbolRate As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim NSymbols As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim NSamplesPerSymbol As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim FilterDelay As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim FilterAlpha As Double = MechValues(5).MechanismValue(MechanismList1)

            ' For example, CarrierFrequency 10 and SymbolRate 8 give a SampleInterval of 1/80 and
            ' an Fs of 80.
            Dim SampleInterval As Double = 1 / (CarrierFrequency * SymbolRate)
            Dim Fs As Double = 1 / SampleInterval
            ' Dividing by SampleInterval multiplies by CarrierFrequency·SymbolRate. Continuing the
            ' example, NSamplesPerSymbol 2 gives 160 samples per set, and NSymbols 4 gives 640
            ' samples in all. Assigning to Integer rounds the result.
            Dim NSamplesPerWf As Integer = NSamplesPerSymbol / SampleInterval 'This is one set of modulated symbols.
            Dim NSamples As Integer = NSymbols * CInt(NSamplesPerSymbol / SampleInterval)

            Dim FrequencyAxis As New RealMatrix(NSamples, 1, "")
            Dim WavePBase As New RealMatrix(NSamples, 3, ".waveform")

            ' Despite its name, FrequencyAxis holds sample times, starting at 0 and stepping by
            ' SampleInterval.
            For kFrequency As Integer = 1 To NSamples
                FrequencyAxis(kFrequency, 1) = (kFrequency - 1) * SampleInterval
            Next

            Dim transmitsignal1 As RealMatrix = GenerateQAMTestSignal(FrequencyAxis, CarrierFrequency, NSamplesPerSymbol, NSymbols, NSamplesPerWf, False, myPullDownSelection1, myPullDownSelection2 + 9, myPullDownSelection3, myPullDownSelection2)

            ' Column 1 is the time axis and column 2 the signal. Column 3 stays as created.
            WavePBase.Vector(1) = FrequencyAxis
            WavePBase.Vector(2) = transmitsignal1

            Return ToArray(WavePBase)

        End Function

    End Class


    ''' <summary>
    ''' Determine the efficiency of a power meter with a power-calibrated PNA
    ''' </summary>
    <Serializable()> Partial Public Class Post_PowerDirectComparison
        Implements ICloneable

        ''' <summary>
        ''' Deep copy through a serialize-and-deserialize round trip, as in the other host-facing
        ''' class. It depends on every field being serializable.
        ''' </summary>
        Public Function Clone() Implements System.ICloneable.Clone

            'This ensures that all reference objects are cloned--not copied

            'Step 1: Create stream
            Dim MemStream As New MemoryStream()
            Dim BinForm As New BinaryFormatter()

            'Step 2: Serialize
            BinForm.Serialize(MemStream, Me)

            'Step 3: Repostion stream head
            MemStream.Seek(0, SeekOrigin.Begin)

            'Step 4: Deserialize
            Clone = BinForm.Deserialize(MemStream)

        End Function

        ''' <summary>
        ''' These fields start at −1 or empty and only change through the two setter properties.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 1
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                Me.myTextBoxContents = Value

            End Set
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False,
                                      False,
                                      False}
            End Get
        End Property
        ''' <summary>
        ''' The two input names listed here are the ones the host shows for this post-processor.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Reading from power meter under test (.w1p, .power)",
                                     "Wave file measured during power-meter test (.w1p)"}
            End Get
        End Property
        ''' <summary>
        ''' Four file extensions are accepted, one more than the input names mention.
        ''' </summary>
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".meas", ".w1p", ".w2p", ".power"}
            End Get
        End Property

        ''' <summary>
        ''' All three pull-down lists return Nothing, so this post-processor offers no pull-down
        ''' choices.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Value must still hold three entries, even though no pull-down lists are offered.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                Me.myPullDownSelection1 = Value(0)
                Me.myPullDownSelection2 = Value(1)
                Me.myPullDownSelection3 = Value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()

            Get

                Dim description As String() = New String() {"This post processor determines the efficiency of a power meter with a power-calibrated PNA. The efficiency is output as a .complex file.",
                                                            Nothing,
                                                            "Efficiency definitions from second paragraph of section 2.1 (on page 3) of PELSALIO Technote 1397 Direct Comparison Transfer of Microwave Power Sensor Calibrations by M.P. Weidman",
                                                            Nothing,
                                                            "Calibration factor definitions from Eq 2-12 on page 19 of Application Note 1449-1 'Fundamentals of RF and Microwave Power Measurements (Part 1)'",
                                                            Nothing,
                                                            "The default frequency list is determined from the wave file measured by the PNA during power-meter test.",
                                                            Nothing,
                                                            "Written by Alex Morgan."}

                Return description
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        ReadOnly Property getTitle() As String

            Get
                Dim Result As String

                Result = "Determine the efficiency of a power meter with a power-calibrated PNA"

                Return Result

            End Get
        End Property
        ''' <summary>
        ''' Five output names, each beginning with a backslash.
        ''' </summary>
        ReadOnly Property GetOutputNames() As String()
            Get
                Return New String() {"\Efficiency",
                                     "\CalFactor",
                                     "\Gamma",
                                     "\CascadableGamma",
                                     "\Eff_CF_Gamma"}
            End Get


        End Property
        ReadOnly Property setConditionLocations() As Integer()

            Get


                setConditionLocations = Nothing

            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()

            Get


                setConditionNameList = Nothing

            End Get
        End Property

    End Class

End Module
