' Post processors that reshape measurement data held as RealMatrix columns: one cascades an
' adapter two-port onto two reflection data sets, one builds a temporal waveform from a
' single-sided complex spectrum, one goes from a waveform back to a spectrum, and an FFT-based
' frequency-to-time processor declares its menus and inputs. Host queries are answered through
' read-only properties (titles, menu entries, accepted extensions, result extension), and menu
' choices arrive through setPullDownSelections. The work happens in getRealMatrix, which reads
' inputs by calling getSParams or MechanismValue with the shared MechanismList and returns ToArray
' of a new matrix. The MechanismList also supplies the frequency and time grids and receives
' ErrorReport and FatalError when an input has the wrong shape. Menu selections start at -1, which
' most branches handle like the first entry.
Imports Agilent.SA.Vsa

Imports System.Drawing
Imports System.Windows.Forms
Imports Complex_Number_Class


Partial Public Module PostProcessorModule

#Region "General Post Processors"


    Partial Public Class Post_SourceReceiverAdapterAddition
        Implements ICloneable

        ''' <summary>
        ''' Reads MechValues(0), MechValues(1) and MechValues(2) through getSParams, places column
        ''' pairs of the first two into columns 4-5 and 8-9 of a 9-column .s2p matrix whose column 1
        ''' is the frequency list, cascades that matrix with the optionally reversed or inverted
        ''' adapter, and returns one column pair of the result with the frequencies. Any shape or
        ''' selection error sets ErrorReport and FatalError and returns the first input as read.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, _
         ByVal MultipleModelInput() As Object) As Object()


            Dim SGammaReceiver As RealMatrix
            Dim SAdapter As RealMatrix
            Dim AverageGammaValuesS As RealMatrix
            Dim ReceiverFrequencySweep As RealMatrix

            Dim InputSpectrum, AverageSpectrum As RealMatrix


            InputSpectrum = MechanismList1.FrequencyList
            ' Sized to the frequency list; only columns 1, 4, 5, 8 and 9 are filled below before
            ' the cascade, so the other columns keep whatever the RealMatrix constructor gives
            ' them.
            AverageGammaValuesS = New RealMatrix(InputSpectrum.NRows, 9, ".s2p")

            SGammaReceiver = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)

            ' The first input must have exactly three columns; its columns 2 and 3 are the pair
            ' copied into columns 4 and 5 below.
            If SGammaReceiver.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the source or receiver spectrum must be 3."
                MechanismList1.FatalError = True
                ' On failure the unmodified first input is returned, so callers must check
                ' FatalError rather than the shape of the returned data.
                Return ToArray(SGammaReceiver)
            End If

            ReceiverFrequencySweep = CType(MechValues(1).getSParams(MechanismList1), RealMatrix)
            ' Whole-vector assignment assumes every input has as many rows as the frequency list;
            ' no row count is checked here.
            AverageGammaValuesS.Vector(1) = MechanismList1.FrequencyList

            AverageGammaValuesS.Vector(4) = SGammaReceiver.Vector(2)
            AverageGammaValuesS.Vector(5) = SGammaReceiver.Vector(3)

            ' Selection 1 picks the pair of MechValues(1) that becomes columns 8-9: -1 or 0 takes
            ' columns 2-3 of a 9-column file, 1 takes columns 8-9 of a 9-column file, 2 takes
            ' columns 2-3 of a 3-column file. Any other value is fatal.
            Select Case myPullDownSelection1
                Case -1, 0
                    If ReceiverFrequencySweep.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(SGammaReceiver)
                    End If
                    AverageGammaValuesS.Vector(8) = ReceiverFrequencySweep.Vector(2)
                    AverageGammaValuesS.Vector(9) = ReceiverFrequencySweep.Vector(3)
                Case 1
                    If ReceiverFrequencySweep.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(SGammaReceiver)
                    End If
                    AverageGammaValuesS.Vector(8) = ReceiverFrequencySweep.Vector(8)
                    AverageGammaValuesS.Vector(9) = ReceiverFrequencySweep.Vector(9)
                Case 2
                    If ReceiverFrequencySweep.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return ToArray(SGammaReceiver)
                    End If
                    AverageGammaValuesS.Vector(8) = ReceiverFrequencySweep.Vector(2)
                    AverageGammaValuesS.Vector(9) = ReceiverFrequencySweep.Vector(3)
                Case Else
                    MechanismList1.ErrorReport = "The first pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(SGammaReceiver)
            End Select

            SAdapter = CType(MechValues(2).getSParams(MechanismList1), RealMatrix)

            ' The adapter must be a full 9-column two-port before any port reversal or inversion
            ' is attempted.
            If SAdapter.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return ToArray(SGammaReceiver)
            End If

            ' Selection 3 changes the adapter in place: 1 reverses its ports, 2 inverts it, 3
            ' reverses and then inverts, and -1 or 0 leaves it as read.
            Select Case myPullDownSelection3
                Case -1, 0
                    'nothing
                Case 1
                    SAdapter.ReversePorts()
                Case 2
                    SAdapter.Invert()
                Case 3
                    SAdapter.ReversePorts()
                    SAdapter.Invert()
                Case Else
                    MechanismList1.ErrorReport = "The third pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(SGammaReceiver)
            End Select

            ' The cascade result replaces the assembled matrix, so the column pairs read below
            ' come from the cascaded network, not from the raw inputs.
            AverageGammaValuesS = AverageGammaValuesS.CascadeSParameters(SAdapter)

            ' Selection 2 picks the output: -1 or 0 returns columns 8-9 of the cascade as a
            ' 3-column .s1p; every other value, with no range check, returns columns 4-5 tagged
            ' .complex.
            Select Case myPullDownSelection2
                Case -1, 0
                    InputSpectrum = MechanismList1.FrequencyList
                    AverageSpectrum = New RealMatrix(InputSpectrum.NRows, 3, ".s1p")
                    AverageSpectrum.Vector(1) = MechanismList1.FrequencyList
                    AverageSpectrum.Vector(2) = AverageGammaValuesS.Vector(8)
                    AverageSpectrum.Vector(3) = AverageGammaValuesS.Vector(9)
                    Return ToArray(AverageSpectrum)
                Case Else
                    InputSpectrum = MechanismList1.FrequencyList
                    AverageSpectrum = New RealMatrix(InputSpectrum.NRows, 3, ".complex")
                    AverageSpectrum.Vector(1) = MechanismList1.FrequencyList
                    AverageSpectrum.Vector(2) = AverageGammaValuesS.Vector(4)
                    AverageSpectrum.Vector(3) = AverageGammaValuesS.Vector(5)
                    Return ToArray(AverageSpectrum)

            End Select

        End Function


    End Class

    ''' <summary>
    ''' Serializable is required because Clone copies the object through a BinaryFormatter round
    ''' trip; a field added later must itself be serializable or Clone throws.
    ''' </summary>
    <Serializable()> _
    Public Class Post_FrequencyToTime
        Implements ICloneable
        ''' <summary>
        ''' Selections stay at -1 until setPullDownSelections runs; getRealMatrix handles -1 the
        ''' same as the first menu entry.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Produces a deep copy by serializing this instance to memory and deserializing it, so the
        ''' copy shares no field objects with the original.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New System.IO.MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            bf.Serialize(ms, Me)

            ' The stream must be rewound after writing; otherwise Deserialize would start reading
            ' at the end of the data.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Label for the single multiple-input slot, which getRealMatrix reads as
        ''' MultipleModelInput(0).
        ''' </summary>
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input single-sided spectrum (.complex)"
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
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
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The one named parameter is read as MechValues(0), and only when selection 2 is 1 or 2.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Pulse start time (.parameter)"}
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".meas", ".meas_archive", ".complex", ".parameter", ".s1p", ".s2p", ".w1p", ".w2p", ".w3p", ".w4p"}
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property
        ReadOnly Property setTimeList() As Int32
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Builds 50 entries; entry i makes getRealMatrix read the real part from column 2+2i and
        ''' the imaginary part from column 3+2i of the input spectrum.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Dim PullDownList1(49) As String
                Dim i As Integer
                For i = 0 To 49
                    PullDownList1(i) = "Input from complex-data column " & (i + 1).ToString
                Next
                Return PullDownList1
            End Get
        End Property

        ''' <summary>
        ''' Entry order matters: indices 0, 1 and 2 are the myPullDownSelection2 values
        ''' getRealMatrix branches on.
        ''' </summary>
        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Do not reset pulse start time", _
                    "Move pulse by ""Pulse start time"" above", _
                    "Reset pulse centroid to ""Pulse start time"" above"}
            End Get
        End Property

        ''' <summary>
        ''' Index 0 (or the unset -1) selects FrequencyToFixedTime and index 1 selects
        ''' VoltageWavesToFixedTime in getRealMatrix.
        ''' </summary>
        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Single-sided spectrum of finite-energy signal.", "Discrete voltage-wave spectrum of repetative voltage-waves measured by Agilent VNAs."}
            End Get
        End Property

        ''' <summary>
        ''' Values must hold at least three entries in menu order; a shorter array throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Values() As Integer)
                myPullDownSelection1 = Values(0)
                myPullDownSelection2 = Values(1)
                myPullDownSelection3 = Values(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor approximates the time-domain representation of a finite-energy pulse from the upper-half of its Fourier spectrum.", _
                    "The default frequency list is determined from the complex input frequency spectrum.", _
                    "If the units of frequency spectrum are u-ns or u/GHz. the units of temporal signal will be u.", _
                    "To get the total energy, you have to integrate over positive and negative frequencies.", _
                    Nothing, _
                    "If you select discrete voltage waves, the signal is repetative, and the temporal waveforms also have the units of voltage.", Nothing, _
                    "Written by Sam Porter."}

            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".waveform"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim TitleBar As String
                TitleBar = "Find temporal response from Fourier transform"
                Return TitleBar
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
        ''' Turns one complex column pair of the input spectrum into a waveform on the time list of
        ''' MechanismList1. The spectrum is optionally phase-shifted (selection 2), transformed by
        ''' the routine chosen by selection 3, and for centroid reset transformed a second time
        ''' after a shift computed from the first result. Returns a .waveform matrix with time in
        ''' column 1 and the result in column 2.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, _
            ByVal MultipleModelInput() As Object) As Object()

            Dim TimeValues As RealMatrix = MechanismList1.TimeList
            ' T, V and Waveform follow the time list while f and FTemp follow the frequency list,
            ' so the transform maps a frequency-length vector onto a time-length one.
            Dim T As New RealMatrix(TimeValues.NRows, 1)
            Dim V As New RealMatrix(TimeValues.NRows, 1)
            Dim Waveform As New RealMatrix(TimeValues.NRows, 3, ".waveform")

            Dim FrequencyValues As RealMatrix = MechanismList1.FrequencyList
            Dim f As New RealMatrix(FrequencyValues.NRows, 1)
            Dim FTemp As New ComplexMatrix(FrequencyValues.NRows, 1)
            Dim ftempInput As New RealMatrix(FrequencyValues.NRows, 1)

            T.Fill(MechanismList1.TimeList)
            f.Fill(MechanismList1.FrequencyList)

            ' The input spectrum replaces the placeholder created above; its column pair is chosen
            ' from selection 1.
            ftempInput = CType(MultipleModelInput(0).getSParams(MechanismList1), RealMatrix)

            Dim S11start As Integer
            S11start = myPullDownSelection1
            If myPullDownSelection1 < 0 Then
                S11start = 0
            End If


            ' Maps the menu index to the real-part column: index 0 gives column 2, index 3 gives
            ' column 8 with the imaginary part in 9. If the imaginary column would lie past the
            ' last column, for example index 5 on a 9-column file needing column 13, columns 2 and
            ' 3 are used instead.
            S11start = 2 + S11start * 2
            If S11start + 1 > ftempInput.NCols Then
                S11start = 2
            End If

            ' Combines the chosen columns row by row into one complex vector, real + j·imag.
            FTemp = ftempInput.Vector(S11start) + modComplexFunctions.toComplex(0, 1) * ftempInput.Vector(S11start + 1)

            Dim OffSet As Double = 0
            ' Option 1 shifts the spectrum by the pulse start time before transforming, using a
            ' translation of -OffSet; a zero offset skips the per-row phase loop.
            If myPullDownSelection2 = 1 Then
                OffSet = MechValues(0).MechanismValue(MechanismList1)
                If OffSet <> 0 Then
                    TranslateTime(FTemp, ftempInput, -OffSet)
                End If
            End If

            ' Values of selection 3 other than -1, 0 and 1 match no case, so V is left as
            ' constructed.
            Select Case myPullDownSelection3
                Case -1, 0
                    modComplexFunctions.FrequencyToFixedTime(T, V, f, FTemp)
                Case 1
                    modComplexFunctions.VoltageWavesToFixedTime(T, V, f, FTemp)
            End Select

            Dim Centroid As Double 'centroid of waveform
            ' Option 2 needs a first-pass waveform: its centroid, a sample index, becomes time by
            ' multiplying by the step between the first two times, which assumes a uniform grid of
            ' at least two points. With T starting at 1 and step 0.1, index 20 is 2.0 after the
            ' start; a target of 5 gives OffSet 3 and a translation of 1 - 3 = -2, the sign
            ' convention of option 1, then the spectrum is transformed again.
            Select Case myPullDownSelection2
                Case 2
                    OffSet = MechValues(0).MechanismValue(MechanismList1)
                    Centroid = Me.Centroid(V) * (T.Element(2, 1) - T.Element(1, 1))
                    OffSet = OffSet - Centroid
                    TranslateTime(FTemp, ftempInput, T.Element(1, 1) - OffSet)
                    Select Case myPullDownSelection3
                        Case -1, 0
                            modComplexFunctions.FrequencyToFixedTime(T, V, f, FTemp)
                        Case 1
                            modComplexFunctions.VoltageWavesToFixedTime(T, V, f, FTemp)
                    End Select
            End Select

            Dim rows1 As Integer = T.NRows
            Dim rows2 As Integer = Waveform.NRows
            Dim rows3 As Integer = V.NRows
            ' Column 3 of the .waveform result is not assigned here.
            Waveform.Vector(1) = T
            Waveform.Vector(2) = V
            Return ToArray(Waveform)

        End Function


        ''' <summary>
        ''' Returns the amplitude-weighted mean sample index counting from 0: for values 0, 1, 1 it
        ''' is (0·0 + 1·1 + 2·1) / 2 = 1.5. Values are not squared, so positive and negative samples
        ''' can cancel; a zero sum is a Double division by zero, giving Infinity or NaN rather than
        ''' an exception.
        ''' </summary>
        Function Centroid(ByRef T As RealMatrix) As Double
            Dim N As Integer = T.NRows
            Dim SumNT As Double = 0
            Dim SumT As Double = 0
            Dim k As Integer
            For k = 0 To N - 1
                SumNT = SumNT + k * T.Element(k + 1, 1)
                SumT = SumT + T.Element(k + 1, 1)
            Next k
            Centroid = SumNT / SumT
        End Function

        ''' <summary>
        ''' Multiplies each row of FrequencyValues in place by exp(j·2π·f·TimeTranslation), with f
        ''' taken from column 1 of FrequencyValuesInput, which needs at least as many rows. For f =
        ''' 1 and a translation of 0.25 the factor is exp(jπ/2) = j, a quarter-turn rotation.
        ''' </summary>
        Sub TranslateTime(ByRef FrequencyValues As ComplexMatrix, ByRef FrequencyValuesInput As RealMatrix, ByVal TimeTranslation As Double)
            Dim NFreq As Integer = FrequencyValues.NRows
            Dim k As Integer
            For k = 1 To NFreq
                Dim temp As New Complex
                temp = modComplexFunctions.Exp(modComplexFunctions.toComplex(0, 2 * Math.PI * FrequencyValuesInput.Element(k, 1) * TimeTranslation))
                FrequencyValues.Element(k, 1) = temp * FrequencyValues.Element(k, 1)
            Next k
        End Sub


    End Class

    ''' <summary>
    ''' Serializable for the same BinaryFormatter-based Clone as the other processors.
    ''' </summary>
    <Serializable()> _
    Public Class Post_TimeToFrequency
        Implements ICloneable
        ''' <summary>
        ''' Only selections 2 and 3 are read by getRealMatrix; selection 1 has no menu because
        ''' getPullDownList1 returns Nothing.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New System.IO.MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            bf.Serialize(ms, Me)

            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input temporal waveform (.waveform)"
            End Get
        End Property

        ReadOnly Property getTextBoxDescription() As String
            Get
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
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The named parameter becomes MechValues(0), which getRealMatrix reads only when selection
        ''' 3 is 1.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Frequency limit for detrending (.parameter)"}
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".waveform", ".meas", ".meas_archive", ".parameter"}
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property

        ReadOnly Property setTimeList() As Int32
            Get
                Return -1
            End Get
        End Property


        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Index 0 passes True as the last argument of TimeToFixedFrequency; index 1, and the unset
        ''' -1, pass False.
        ''' </summary>
        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Even number frequency components", "Odd number frequency components"}
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Do not detrend", "Detrend method 1"}
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Values() As Integer)
                myPullDownSelection1 = Values(0)
                myPullDownSelection2 = Values(1)
                myPullDownSelection3 = Values(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor approximates the upper-half of the actual continous frequency-domain spectrum of a temporal pulse with finite energy.", _
                 "The default time list is determined from the input waveform. The frequency grid is determined by the post processors output grid in the pull-down menu.", _
                 "If the units of temporal signal are u, the units of the frequency spectrum will be u-ns or u/GHz.", _
                 Nothing, _
                 "Written by Sam Porter."}

            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Dim TitleBar As String
                TitleBar = "Find frequency spectrum from Fourier transform"
                Return TitleBar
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
        ''' Feeds column 2 of the input waveform, with the frequency and time lists, to
        ''' TimeToFixedFrequency, which fills the complex vector V; the real and imaginary parts of
        ''' V go into columns 2 and 3 of a .complex result sized to the time list.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, _
             ByVal MultipleModelInput() As Object) As Object()


            Dim TimeValues As RealMatrix = MechanismList1.TimeList
            Dim t As New RealMatrix(TimeValues.NRows, 1)
            Dim V As New ComplexMatrix(TimeValues.NRows, 1)
            Dim Waveform As New RealMatrix(TimeValues.NRows, 3, ".complex")

            Dim FrequencyValues As RealMatrix = MechanismList1.FrequencyList
            Dim f As New RealMatrix(FrequencyValues.NRows, 1)
            Dim FTemp As New RealMatrix(FrequencyValues.NRows, 1)
            Dim ftempInput As New RealMatrix(FrequencyValues.NRows, 1)

            t.Fill(MechanismList1.TimeList)
            f.Fill(MechanismList1.FrequencyList)

            ' Only column 2 of this input is used, as the sample values.
            ftempInput = CType(MultipleModelInput(0).getSParams(MechanismList1), RealMatrix)

            FTemp = ftempInput.Vector(2)

            modComplexFunctions.TimeToFixedFrequency(f, FTemp, t, V, myPullDownSelection2 = 0)

            Select Case myPullDownSelection3
                Case 1
                    Dim Offset As Double = MechValues(0).MechanismValue(MechanismList1)
            End Select

            Waveform.Vector(1) = t
            Waveform.Vector(2) = V.VectorRealPart(1)
            Waveform.Vector(3) = V.VectorImagPart(1)
            Return ToArray(Waveform)

        End Function

    End Class

    <Serializable()> _
    Partial Public Class Post_FrequencyToTime_FFT
        Implements ICloneable
        ''' <summary>
        ''' Selections stay at -1 until setPullDownSelections stores the host's choices; the three
        ''' menus below offer two, three and two entries.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Deep copy by a BinaryFormatter round trip, which is why the class carries the
        ''' Serializable attribute.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New System.IO.MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            bf.Serialize(ms, Me)

            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input single-sided spectrum (.complex)"
            End Get
        End Property

        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Two named inputs are declared, in the order the host fills them: a .waveform file of
        ''' default pulse times and a .parameter start time.
        ''' </summary>
        ReadOnly Property getNameList() As String()

            Get
                Return New String() {"File with default pulse times (.waveform)", _
                    "Pulse start time (.parameter)"}
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                ' Accepts more network extensions (.s3p, .s4p) than Post_FrequencyToTime does.
                Return New String() {".complex", ".meas", ".meas_archive", ".parameter", ".waveform", _
                    ".s1p", ".s2p", ".s3p", ".s4p", ".w1p", ".w2p", ".w3p", ".w4p"}
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property


        ReadOnly Property setTimeList() As Int32
            Get
                Return 0
            End Get
        End Property

        ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Finite-energy pulse", "Repetative power signal"}
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Do not reset pulse start time", _
                    "Move pulse by ""Pulse start time"" above", _
                    "Reset pulse centroid to ""Pulse start time"" above"}
            End Get
        End Property


        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Build output time list from time step and max time determined from freq. step", _
                    "Only output times already in output time list"}
            End Get
        End Property


        ''' <summary>
        ''' Same contract as the other processors: Values(0) to Values(2) map to the three menus,
        ''' and a shorter array throws.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Values() As Integer)
                myPullDownSelection1 = Values(0)
                myPullDownSelection2 = Values(1)
                myPullDownSelection3 = Values(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor uses the FFT to calculate a temporal waveform from the upper-half of its frequency-domain spectrum.", Nothing, _
                    "The default frequency list is determined from the input specturm. You can over-ride this with the pull-down menu.", _
                    "If you select Finite-energy pulse and the units of frequency spectrum are u-ns or u/GHz, then the units of the temporal output will be u.", _
                    "Spectrums can be zero padded. The spacing deltaT of the temporal grid and the padded length of the frequency record will be determined from the temporal output grid in the pull-down menu.", _
                    "If you select repetative signal and the units of frequency spectrum are u, then the units of temporal signal will be u.", Nothing, _
                    "The spacing of the input temporal grid is used to resolve the ambiguity in the maximum frequency of the single-sided input frequency grid. By default this temporal spacing is determined from the file dropped onto the first slot in the input parameter list. However, you can over-ride the grid used to determine the temporal spacing with the pull-down menus.", _
                    "The processor issues an error if the spacing of the frequency list does not match the desired length of the time record. The processor can also pad the frequency list to obtain smaller time spacings.", _
                    "Detrending is disabled for repetative signals.", Nothing, _
                    "Written by Sam Porter."}

            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".waveform"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Dim TitleBar As String
                TitleBar = "Fast Fourier Transform Frequency to Time"
                Return TitleBar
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


    End Class

#End Region


End Module
