' Derives results from measurement matrices: a normalized ratio between a reference and a path
' measurement, an inverse and a forward complex FFT over the frequency list, and a one-port polar
' table turned into complex reflection values. Each post-processor class exposes the same set of
' descriptive properties, such as title, description, accepted file extensions, pull-down lists
' and result extension. Each one also has a getRealMatrix function that reads its inputs through
' getSParams or MechanismValue, fills a new RealMatrix and returns it through ToArray. The
' pull-down selections are stored by setPullDownSelections and steer the computation, so the host
' must set them before it calls getRealMatrix. Bad input is reported through
' MechanismList1.ErrorReport and FatalError, followed by an early return.
Option Explicit On

Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module PostProcessorModule

    Partial Class Post_NormalizedPowers
        Implements System.ICloneable

        ''' <summary>
        ''' Compares the path measurement with the reference measurement row by row, for each
        ''' frequency. Both inputs are reduced to one complex value and one power per row. The first
        ''' pull-down selection then picks the output: 0 gives the complex ratio path/reference,
        ''' optionally windowed. 1 gives the square root of the power ratio for each row. 2 gives
        ''' the square root of total path power over total reference power, written to every row.
        ''' Both inputs are indexed with the reference row count, so the path matrix must have at
        ''' least as many rows.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim TheseValues() As Object
            Dim InputMatrix12, InputMatrix13, InputMatrix As RealMatrix
            Dim I As Integer
            Dim myTotal, SquareTotal As Double

            InputMatrix12 = MechValues(0).getSParams(MechanismList1)
            InputMatrix13 = MultipleModelInput(0).getSParams(MechanismList1)
            ' A 9-column matrix is a 2x2 parameter set and a 3-column matrix is a single complex
            ' value per row. The And means the input is rejected only when it is neither. On
            ' rejection FatalError is set and a matrix is still returned, so the caller gets an
            ' array either way.
            If InputMatrix12.NCols <> 9 And InputMatrix12.NCols <> 3 Then
                MechanismList1.ErrorReport = "The reference measurement (first input) is not a single complex or a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
                TheseValues = ToArray(InputMatrix13)
                Return TheseValues
            End If
            If InputMatrix13.NCols <> 9 And InputMatrix13.NCols <> 3 Then
                MechanismList1.ErrorReport = "The path loss (multiple inputs) are not a single complex or a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
                TheseValues = ToArray(InputMatrix13)
                Return TheseValues
            End If

            ' The output has three columns: the frequency copied from the reference, then real and
            ' imaginary parts. Column 3 is written only by option 0; options 1 and 2 put a real
            ' amplitude in column 2.
            InputMatrix = New RealMatrix(InputMatrix12.NRows, 3, ".complex")
            ' These running sums feed only option 2. myTotal collects reference powers and
            ' SquareTotal collects path powers over all rows.
            myTotal = 0
            SquareTotal = 0
            For I = 1 To InputMatrix12.NRows
                Dim myValue1 As Double, myComplex1 As Complex
                myValue1 = 0
                myComplex1 = New Complex(0, 0)
                If InputMatrix12.NCols = 9 Then
                    ' For a 2x2 input, the power is the mean of the squared magnitudes of the
                    ' complex pairs in columns 4/5 and 6/7. Example: (3,4) and (0,0) give (25+0)/2
                    ' = 12.5.
                    myValue1 = (InputMatrix12.Element(I, 4) * InputMatrix12.Element(I, 4) + _
                                InputMatrix12.Element(I, 5) * InputMatrix12.Element(I, 5) + _
                                InputMatrix12.Element(I, 6) * InputMatrix12.Element(I, 6) + _
                                InputMatrix12.Element(I, 7) * InputMatrix12.Element(I, 7)) / 2
                    ' The complex value is the average of those same two pairs. Example: (3,4) and
                    ' (1,0) give (2,2).
                    myComplex1 = toComplex((InputMatrix12.Element(I, 4) + InputMatrix12.Element(I, 6)) / 2, _
                                           (InputMatrix12.Element(I, 5) + InputMatrix12.Element(I, 7)) / 2)
                Else
                    ' For a single complex input, the power is just re²+im². Example: (3,4) gives
                    ' 25.
                    myValue1 = InputMatrix12.Element(I, 2) * InputMatrix12.Element(I, 2) + _
                               InputMatrix12.Element(I, 3) * InputMatrix12.Element(I, 3)
                    myComplex1 = toComplex(InputMatrix12.Element(I, 2), InputMatrix12.Element(I, 3))
                End If
                Dim myValue2 As Double, myComplex2 As Complex
                myValue2 = 0
                myComplex2 = New Complex(0, 0)
                ' The path measurement is reduced exactly like the reference, so the two rows can
                ' be compared like for like.
                If InputMatrix13.NCols = 9 Then
                    myValue2 = (InputMatrix13.Element(I, 4) * InputMatrix13.Element(I, 4) + _
                                InputMatrix13.Element(I, 5) * InputMatrix13.Element(I, 5) + _
                                InputMatrix13.Element(I, 6) * InputMatrix13.Element(I, 6) + _
                                InputMatrix13.Element(I, 7) * InputMatrix13.Element(I, 7)) / 2
                    myComplex2 = toComplex((InputMatrix13.Element(I, 4) + InputMatrix13.Element(I, 6)) / 2, _
                                           (InputMatrix13.Element(I, 5) + InputMatrix13.Element(I, 7)) / 2)
                Else
                    myValue2 = InputMatrix13.Element(I, 2) * InputMatrix13.Element(I, 2) + _
                               InputMatrix13.Element(I, 3) * InputMatrix13.Element(I, 3)
                    myComplex2 = toComplex(InputMatrix13.Element(I, 2), InputMatrix13.Element(I, 3))
                End If
                myTotal = myTotal + myValue1
                ' The path power is summed even on rows where the reference power is zero. Such
                ' rows still count toward the option 2 total.
                SquareTotal = SquareTotal + myValue2
                InputMatrix.Element(I, 1) = InputMatrix12.Element(I, 1)
                ' A zero reference power would divide by zero, so the row's value columns are
                ' skipped here. They keep whatever the new RealMatrix holds. For options 1 and 2,
                ' the square-root pass below then turns any non-positive entry into 0.
                If myValue1 = 0 Then
                    'Do nothing
                Else
                    ' Option 2 has no case here on purpose. It is computed from the totals after
                    ' the loop, so the loop only accumulates for it.
                    Select Case myPullDownSelection1
                        Case 0
                            Dim myCorrectionFactor As Complex = toComplex(1, 0)
                            ' The cosine window is applied only when the second selection is
                            ' positive and there are at least two rows. Otherwise the factor stays
                            ' 1 and the ratio is unwindowed.
                            If myPullDownSelection2 > 0 And InputMatrix12.NRows > 1 Then
                                Dim myXValue As Double = (I - 1) / (InputMatrix12.NRows - 1)
                                If myPullDownSelection2 > 0 Then
                                    ' Inside this branch the second test repeats the first, so x
                                    ' becomes (I-1)/NRows. Example with 4 rows: I=1 gives
                                    ' 0.54-0.46·cos(0) = 0.08, and I=3 gives x = 0.5, cos(π) = -1,
                                    ' factor 1.0.
                                    myXValue = (I - 1) / InputMatrix12.NRows
                                End If
                                myXValue = myXValue * 2 * Math.PI
                                myCorrectionFactor = toComplex(0.54 - (0.46) * Math.Cos(myXValue), 0)
                            End If
                            ' The result is a complex division, path over reference, scaled by the
                            ' window. Example: path (2,0), reference (1,0) and factor 1 give
                            ' (2,0).
                            Dim myResult As Complex = myCorrectionFactor * myComplex2 / myComplex1
                            InputMatrix.Element(I, 2) = myResult.re
                            InputMatrix.Element(I, 3) = myResult.im
                        Case 1
                            ' This is a power ratio. It becomes an amplitude ratio in the
                            ' square-root pass below. Example: 4/1 = 4, which later becomes 2.
                            InputMatrix.Element(I, 2) = myValue2 / myValue1
                    End Select
                End If
            Next I

            ' A single ratio of summed powers replaces every row, including rows whose reference
            ' power was zero. Example: reference powers 1 and 3 (total 4) and path powers 2 and 6
            ' (total 8) give 2, later √2 ≈ 1.414. A zero total skips this, so the rows keep their
            ' initial content.
            If myPullDownSelection1 = 2 And myTotal <> 0 Then
                Dim myValue As Double = SquareTotal / myTotal
                For I = 1 To InputMatrix12.NRows
                    InputMatrix.Element(I, 2) = myValue
                Next
            End If

            ' Options 1 and 2 hold power ratios, and the square root turns them into amplitude
            ' ratios. Non-positive entries become 0 so that Math.Sqrt never returns NaN. Option 0
            ' keeps its complex result untouched.
            If myPullDownSelection1 > 0 Then
                For I = 1 To InputMatrix12.NRows
                    If InputMatrix.Element(I, 2) > 0 Then
                        InputMatrix.Element(I, 2) = Math.Sqrt(InputMatrix.Element(I, 2))
                    Else
                        InputMatrix.Element(I, 2) = 0
                    End If
                Next I
            End If

            TheseValues = ToArray(InputMatrix)
            Return TheseValues
        End Function

    End Class

    ''' <summary>
    ''' Inverse-transforms a complex frequency spectrum onto a time grid. The first pull-down
    ''' selects either the complex samples or their magnitude.
    ''' </summary>
    <Serializable()> _
    Public Class Post_IFFT_TimeDelayProfile
        Implements System.ICloneable
        ''' <summary>
        ''' The selections are -1 until setPullDownSelections is called. Only the first one changes
        ''' the output.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Every field is an Integer or a String, so the shallow MemberwiseClone gives a copy that
        ''' shares no mutable state.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            '  Copy this instance field by field
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' A -1 selection matches no case. getResultExtension then falls back to ".complex", and
        ''' getRealMatrix leaves the value columns unwritten.
        ''' </summary>
        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        ''' <summary>
        ''' There is one flag per pull-down list, and all three are False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        Public ReadOnly Property getNameList() As String()
            Get
                Dim myList(0) As String
                myList(0) = "Complex spectrum of the input (.complex)"
                Return myList
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(0 To 3) As String
                myStringArray(0) = ".meas"
                myStringArray(1) = ".complex"
                myStringArray(2) = ".s2p"
                myStringArray(3) = ".meas_archive"
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Index 0 is "Complex result" and index 1 is "Waveform result". These match Case 0 and
        ''' Case 1 in getResultExtension and getRealMatrix, so the order must stay aligned.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myStringArray(0 To 1) As String
                myStringArray(0) = "Complex result"
                myStringArray(1) = "Waveform result"
                Return myStringArray
            End Get
        End Property

        ''' <summary>
        ''' Nothing means there is no second list, and likewise no third.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        ''' <summary>
        ''' The value array must have at least three elements, because indexes 0 to 2 are read
        ''' without a check.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                ' Entry 2 of the four-element array is left Nothing.
                Dim myString(0 To 3) As String
                myString(0) = "This post processor calculates a complex inverse Fourier transform. The output is a series of complex values. This is one step towards calculating the power delay profile."
                myString(1) = "The default frequency list is determined from the complex input frequency spectrum. The time grid is determined by the post processor from the input frequencies."
                myString(3) = "Written by Alex Morgan and Sam Porter."
                Return myString
            End Get
        End Property

        ''' <summary>
        ''' The result extension follows the first selection: ".complex" for complex samples and
        ''' ".waveform" for magnitudes.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Dim myExtension As String = ".complex"
                Select Case myPullDownSelection1
                    Case 0
                        myExtension = ".complex"
                    Case 1
                        myExtension = ".waveform"
                End Select
                Return myExtension
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String
                myTitle = "Inverse Fourier transform"
                Return myTitle
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Builds an alglib complex buffer from the input spectrum and inverse-transforms it in
        ''' place. It then writes one row per sample with a time value in column 1. The time grid
        ''' comes from the spacing of the first two frequencies.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim InputMatrix As RealMatrix
            Dim TimeValues As RealMatrix
            ' MechanismMatrix receives a copy of the frequency list. Only its row count and its
            ' first two entries are used.
            Dim MechanismMatrix As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            Dim I As Integer
            Dim InputMatrixPhase As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            Dim InputMatrixUnscaled As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            TimeValues = MechanismList1.FrequencyList
            MechanismMatrix.Fill(TimeValues)
            InputMatrixUnscaled = MechValues(0).getSParams(MechanismList1)
            Dim DeltaT As Double
            ' Only the first two frequencies set the spacing, so the list is taken as uniform and
            ' must have at least two rows. Equal first entries give DeltaF = 0 and an infinite
            ' DeltaT.
            Dim DeltaF As Double = (MechanismMatrix.Element(2, 1) - MechanismMatrix.Element(1, 1))
            Dim NElts As Integer = MechanismMatrix.NRows
            DeltaT = 1 / DeltaF
            InputMatrix = New RealMatrix(NElts, 3, "")
            ' An unset selection (-1) leaves DataType at its constructor value, and the loop below
            ' writes only column 1.
            Select Case myPullDownSelection1
                Case 0
                    InputMatrix.DataType = ".complex"
                Case 1
                    InputMatrix.DataType = ".waveform"
            End Select


            ' The alglib buffer is 0-based while RealMatrix is 1-based, hence every I-1 index.
            Dim xin(0 To NElts - 1) As alglib.complex
            For I = 1 To NElts

                ' A 2x2 input is reduced to the average of the complex pairs in columns 4/5 and
                ' 6/7, as in the normalized-power processor. Otherwise columns 2 and 3 hold the
                ' single complex value.
                If InputMatrixUnscaled.NCols = 9 Then
                    xin(I - 1) = New alglib.complex((InputMatrixUnscaled.Element(I, 4) + InputMatrixUnscaled.Element(I, 6)) / 2.0, _
                                            (InputMatrixUnscaled.Element(I, 5) + InputMatrixUnscaled.Element(I, 7)) / 2.0)
                Else
                    xin(I - 1) = New alglib.complex(InputMatrixUnscaled.Element(I, 2), InputMatrixUnscaled.Element(I, 3))
                End If
            Next I

            ' The buffer is replaced in place by its inverse transform, so xin now holds time
            ' samples instead of spectrum values.
            alglib.fftc1dinv(xin)

            For I = 1 To NElts
                ' The time step is DeltaT/NElts. Example: 1 MHz spacing and 100 points give DeltaT
                ' = 1 µs and samples at 0, 10 ns, 20 ns and so on.
                InputMatrix.Element(I, 1) = DeltaT * (I - 1) / NElts
                Select Case myPullDownSelection1
                    Case 0
                        InputMatrix.Element(I, 2) = xin(I - 1).x
                        InputMatrix.Element(I, 3) = xin(I - 1).y
                    Case 1
                        ' Waveform mode writes only the magnitude, √(x²+y²). Example: (3,4) gives
                        ' 5. Column 3 is not written.
                        InputMatrix.Element(I, 2) = Math.Sqrt(xin(I - 1).x * xin(I - 1).x + xin(I - 1).y * xin(I - 1).y)
                End Select

            Next I
            Dim TheseValues() As Object = ToArray(InputMatrix)
            Return TheseValues

        End Function

    End Class

    ''' <summary>
    ''' Forward-transforms complex samples taken on the list held in MechanismList1.FrequencyList,
    ''' and always returns complex values.
    ''' </summary>
    <Serializable()> _
    Public Class Post_FFT_TimeDelayProfile
        Implements System.ICloneable
        ''' <summary>
        ''' These pull-down selections are stored but never branched on, since this processor offers
        ''' no pull-down lists.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String = ""
        Public Function Clone() As Object Implements ICloneable.Clone
            '  Copy this instance field by field
            Return Me.MemberwiseClone()
        End Function

        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        Public ReadOnly Property getNameList() As String()
            Get
                Dim myList(0) As String
                myList(0) = "Complex spectrum of the temporal input (.complex)"
                Return myList
            End Get
        End Property


        ''' <summary>
        ''' Unlike the inverse transform, ".s2p" is not offered here, which matches getRealMatrix
        ''' reading only columns 2 and 3.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(0 To 2) As String
                myStringArray(0) = ".meas"
                myStringArray(1) = ".complex"
                myStringArray(2) = ".meas_archive"
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim myString(0 To 3) As String
                myString(0) = "This post processor calculates a complex Fourier transform. The output is a series of complex values."
                myString(1) = "The default time list is determined from the complex input time spectrum. The output frequency grid is determined by the post processor from the input times."
                myString(3) = "Written by Alex Morgan and Sam Porter."
                Return myString
            End Get
        End Property

        ''' <summary>
        ''' The result extension is fixed at ".complex" because the output always has both real and
        ''' imaginary columns.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String
                myTitle = "Fourier transform"
                Return myTitle
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Copies columns 2 and 3 of the input into an alglib buffer, runs the forward transform in
        ''' place and writes re/im per row. Column 1 is derived from the spacing of the first two
        ''' entries of the frequency list.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim InputMatrix As RealMatrix
            Dim TimeValues As RealMatrix
            Dim MechanismMatrix As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            Dim I As Integer
            Dim InputMatrixPhase As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            Dim InputMatrixUnscaled As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            ' The frequency list serves as the input time grid. Its first two entries set the step
            ' and its row count sets the number of samples.
            TimeValues = MechanismList1.FrequencyList
            MechanismMatrix.Fill(TimeValues)
            InputMatrixUnscaled = MechValues(0).getSParams(MechanismList1)

            Dim DeltaT As Double
            Dim DeltaF As Double = (MechanismMatrix.Element(2, 1) - MechanismMatrix.Element(1, 1))
            Dim NElts As Integer = MechanismMatrix.NRows
            ' Column 1 becomes (I-1)/(NElts·Δ). Example: Δ = 1 ns and 1000 samples give DeltaT =
            ' 1e9 and an output step of 1 MHz.
            DeltaT = 1 / DeltaF
            InputMatrix = New RealMatrix(NElts, 3, ".complex")
            Dim xin(0 To NElts - 1) As alglib.complex
            For I = 1 To NElts
                ' Only columns 2 and 3 are read. A 9-column input is not averaged here, unlike in
                ' the inverse transform.
                xin(I - 1) = New alglib.complex(InputMatrixUnscaled.Element(I, 2), InputMatrixUnscaled.Element(I, 3))
            Next I

            alglib.fftc1d(xin)

            For I = 1 To NElts
                InputMatrix.Element(I, 1) = DeltaT * (I - 1) / NElts
                InputMatrix.Element(I, 2) = xin(I - 1).x
                InputMatrix.Element(I, 3) = xin(I - 1).y
            Next I
            Dim TheseValues() As Object = ToArray(InputMatrix)
            Return TheseValues

        End Function

    End Class

    ''' <summary>
    ''' Converts a one-port table in polar form into complex reflection values. Six scalar factors
    ''' shift the magnitude and the phase by multiples of the uncertainty columns.
    ''' </summary>
    <Serializable()> _
    Public Class Post_TranslateOnePortNISTsparams
        Implements System.ICloneable
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String = ""
        Public Function Clone() As Object Implements ICloneable.Clone
            '  Copy this instance field by field
            Return Me.MemberwiseClone()
        End Function

        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        ''' <summary>
        ''' Entry 0 is the measurement and entries 1 to 6 are scalar inputs. Their order matches
        ''' MechValues(1) to MechValues(6) in getRealMatrix: factors A to C are for magnitude and D
        ''' to F are for phase.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim myList(0 To 6) As String
                myList(0) = "GAMMA measurement in PELSALIO format (.complex)"
                myList(1) = "Normalized distribution for |Gam|B"
                myList(2) = "Normalized distribution for long-term |Gam|A"
                myList(3) = "Normalized distribution for short-term |Gam|A"
                myList(4) = "Normalized distribution for arg(Gam)B"
                myList(5) = "Normalized distribution for long-term arg(Gam)A"
                myList(6) = "Normalized distribution for short-term arg(Gam)A"
                Return myList
            End Get
        End Property


        ''' <summary>
        ''' The accepted extensions include parameter and archive types, because inputs 1 to 6 are
        ''' read as scalars through MechanismValue.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(0 To 4) As String
                myStringArray(0) = ".complex"
                myStringArray(1) = ".meas"
                myStringArray(2) = ".parameter"
                myStringArray(3) = ".meas_archive"
                myStringArray(4) = ".sumofparameters_archive"
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim myStringArray() As String = Nothing
                Return myStringArray
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim myString(0 To 3) As String
                myString(0) = "This post processor creates an uncertainty-framework measurement from conventional PELSALIO VNA measurements. The input format is f[GHZ]  |Gam|  u|Gam|A  u|Gam|A  u|Gam|A   U|Gam|  arg(Gam) u(arg(G))A u(arg(G))B u(arg(G))B U(arg(G))"
                myString(1) = "The conventional PELSALIO uncertainties do not contain correlation information. Complete correlation is assumed for each uncertainty type."
                myString(3) = "Written by Alex Morgan."
                Return myString
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s1p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String
                myTitle = "Translate conventional PELSALIO one-port data to the Uncertainty Framework"
                Return myTitle
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Checks the 11-column layout, reads six scalar factors and builds the magnitude and the
        ''' phase in degrees as vector sums. It then converts each row from polar to rectangular
        ''' form in a three-column result.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim InputMatrix, OutputMatrix As RealMatrix
            Dim myFactorA, myFactorB, myFactorC, myFactorD, myFactorE, myFactorF As Double
            Dim I As Integer

            InputMatrix = MechValues(0).getSParams(MechanismList1)
            ' The layout must be exactly 11 columns, because columns 2 to 5 and 7 to 10 are
            ' addressed by fixed number. On mismatch the input itself is returned with FatalError
            ' set.
            If InputMatrix.NCols <> 11 Then
                MechanismList1.ErrorReport = "The number of columns in the input PELSALIO measurement must be 11."
                MechanismList1.FatalError = True
                Return ToArray(InputMatrix)
            End If
            ' The output row count comes from the frequency list, while the loop runs over the
            ' input rows, so the two counts must agree.
            OutputMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".s1p")
            ' Column 1, the frequency, is copied unchanged into the output.
            OutputMatrix.Vector(1) = InputMatrix.Vector(1)
            ' Each factor is one scalar per evaluation, so the same shift applies to every row.
            myFactorA = MechValues(1).MechanismValue(MechanismList1)
            myFactorB = MechValues(2).MechanismValue(MechanismList1)
            myFactorC = MechValues(3).MechanismValue(MechanismList1)
            myFactorD = MechValues(4).MechanismValue(MechanismList1)
            myFactorE = MechValues(5).MechanismValue(MechanismList1)
            myFactorF = MechValues(6).MechanismValue(MechanismList1)
            Dim myMagnitude, myPhase As RealMatrix
            myMagnitude = New RealMatrix(InputMatrix.NRows, 1, "")
            ' The magnitude is column 2 plus factors A to C times columns 3 to 5. Example: |Gam| =
            ' 0.5, A = 1 and column 3 = 0.01 give 0.51 when B and C are 0. Columns 6 and 11 are
            ' never read.
            myMagnitude = InputMatrix.Vector(2) + myFactorA * InputMatrix.Vector(3) + _
                          myFactorB * InputMatrix.Vector(4) + myFactorC * InputMatrix.Vector(5)
            myPhase = New RealMatrix(InputMatrix.NRows, 1, "")
            ' Phase is perturbed by factors D to F times columns 8 to 10 and then converted from degrees
            ' to radians. Example: arg = 90 with zero factors gives π/2, so the output is (0,
            ' |Gam|).
            myPhase = (Math.PI / 180) * (InputMatrix.Vector(7) + myFactorD * InputMatrix.Vector(8) + _
                                         myFactorE * InputMatrix.Vector(9) + myFactorF * InputMatrix.Vector(10))
            ' This converts polar to rectangular form. Example: magnitude 0.51 at phase 0 gives
            ' (0.51, 0).
            For I = 1 To InputMatrix.NRows
                OutputMatrix.Element(I, 2) = myMagnitude.Element(I, 1) * Math.Cos(myPhase.Element(I, 1))
                OutputMatrix.Element(I, 3) = myMagnitude.Element(I, 1) * Math.Sin(myPhase.Element(I, 1))
            Next
            Return ToArray(OutputMatrix)
        End Function

    End Class

    <Serializable()> _
    Partial Public Class Post_TranslateTwoPortNISTsparams
        Implements System.ICloneable
        ''' <summary>
        ''' As in the other processors, the selections start at -1 in the constructor.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Makes a deep copy by round-tripping the object through binary serialization. Every field
        ''' of the class must therefore be of a serializable type, which is why the class carries
        ''' the Serializable attribute.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            '  Temporarily serialize this class to the memory stream
            Dim ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, Me)
            ' The stream is rewound because Serialize leaves the position at the end, and
            ' Deserialize would otherwise read nothing.
            ms.Seek(0, SeekOrigin.Begin)
            '  Deserialize the class from the memory stream
            Return bf.Deserialize(ms)
        End Function

        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        ''' <summary>
        ''' Returns False, like the other processors shown here.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

End Module
