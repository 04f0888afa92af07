' Three post-processor classes describe themselves to a host through fixed descriptor properties
' (input names, file extensions, pull-down lists, description, title) and take pull-down choices
' through setPullDownSelections. Post_PowerMeterErrors and Post_AddNoise compute their output in
' getRealMatrix from the MechValues inputs and return it wrapped by ToArray. Post_PowerMeterErrors
' turns a measured power vector and scalar mechanism terms into a per-frequency uncertainty column
' of a 9-column .s2p matrix. Post_AddNoise adds drawn noise to chosen columns of a measurement,
' and needs an InitializeFlag call first, because that call builds the private mechanism list
' later calls draw from. Both Clone methods shown deep-copy through binary serialization.
Imports System.Math
Imports Agilent.SA.Vsa
Imports Complex_Number_Class.modComplexFunctions
Imports System.Reflection

Partial Public Module PostProcessorModule


    Partial Public Class Post_PowerMeterErrors
        Implements ICloneable

        ''' <summary>
        ''' Builds a 9-column .s2p result whose column 1 is the nominal frequency column, whose
        ''' columns 2 and 3 depend on myPullDownSelection1, and whose column 4 holds the derived
        ''' uncertainty for each frequency row.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim nominalPowerVector As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim errorPowerVector As Complex_Number_Class.RealMatrix = MechValues(1).getSParams(MechanismList1)

            ' Input not already typed ".power" is read as a complex value in columns 2 and 3, and
            ' is turned into ten times its squared magnitude in column 2.
            If errorPowerVector.DataType <> ".power" Then

                Dim ii As Integer

                For ii = 1 To errorPowerVector.NRows
                    ' For example, a row with 0.1 and 0.2 becomes 10 * (0.01 + 0.04) = 0.5 in
                    ' column 2, and column 3 is then zeroed.
                    errorPowerVector.Element(ii, 2) = 10 * (errorPowerVector.Element(ii, 2) * errorPowerVector.Element(ii, 2) + _
                        errorPowerVector.Element(ii, 3) * errorPowerVector.Element(ii, 3))
                    errorPowerVector.Element(ii, 3) = 0
                Next ii
            End If

            ' InitializeAsSParams sets the starting content, so columns 2 and 3 keep it when the
            ' selection is -1 or 0.
            Dim newM1 As New Complex_Number_Class.RealMatrix(nominalPowerVector.NRows, 9, ".s2p")
            newM1.InitializeAsSParams()

            newM1.Vector(1) = nominalPowerVector.Vector(1)

            ' Selection 1 copies nominal columns 2 and 3; selection 2 copies nominal columns 8 and
            ' 9 into those places.
            Select Case myPullDownSelection1

                Case 1

                    newM1.Vector(2) = nominalPowerVector.Vector(2)
                    newM1.Vector(3) = nominalPowerVector.Vector(3)

                Case 2

                    If nominalPowerVector.NCols <> 9 Then

                        ' On a nominal matrix without nine columns, the error is flagged fatal and
                        ' the partly built matrix is returned at once, with only column 1 filled
                        ' from the input.
                        MechanismList1.ErrorReport = "Number of columns in power-meter reflection coefficient should be nine."

                        MechanismList1.FatalError = True

                        Return ToArray(newM1)

                    End If

                    newM1.Vector(2) = nominalPowerVector.Vector(8)
                    newM1.Vector(3) = nominalPowerVector.Vector(9)

                ' Selections -1 and 0 leave columns 2 and 3 as initialized.
                Case -1

                Case 0

            End Select

            ' MechValues positions are fixed by getNameList: 0 is nominal, 1 is measured power, 2 to 12
            ' are scalar terms, and 13 is the vector read for sigR. Multiplied: 6 (oscillator mismatch)
            ' and 7 (oscillator power); added: 8 and 10 times full scale (2), 9 times low-range full
            ' scale (3); divided by 11, multiplied by 12; 5 (compression) only warns.
            Dim maxDisplayPowerPN1 As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim attenuatorPN As Double = MechValues(11).MechanismValue(MechanismList1)
            Dim conversionLossPN As Double = MechValues(5).MechanismValue(MechanismList1)
            Dim adjustmentFactorPN As Double = MechValues(12).MechanismValue(MechanismList1)
            Dim maxDisplayPowerPN As Double = MechValues(6).MechanismValue(MechanismList1)
            Dim uncertaintyDueToNonlinearityPN As Double = MechValues(7).MechanismValue(MechanismList1)
            Dim uncertaintyDuetoDriftPN As Double = MechValues(8).MechanismValue(MechanismList1)
            Dim uncertaintyDuetoMatchMeterPN As Double = MechValues(6).MechanismValue(MechanismList1)
            Dim resolutionPN As Double = MechValues(9).MechanismValue(MechanismList1)
            Dim hardRectificationPN As Double = MechValues(8).MechanismValue(MechanismList1)
            Dim hardRectificationMaxPN As Double = MechValues(10).MechanismValue(MechanismList1)

            ' Mech(13,14) = linearity models for powermeter

            Dim powerVector As Complex_Number_Class.RealMatrix = MechValues(13).getSParams(MechanismList1)

            ' Index 2 (full scale) scales the instrumentation and zero carry-over offsets, index 3
            ' (low-range full scale) the zero-set offset.
            Dim maxDisplayPower As Double = maxDisplayPowerPN1
            Dim maxDisplayPowerLinear As Double = MechValues(3).MechanismValue(MechanismList1)

            ' Rows are counted from the nominal vector, so errorPowerVector and powerVector must
            ' have at least as many rows.
            For indexFrequency As Integer = 1 To nominalPowerVector.NRows

                ' The starting power is column 2 of the error vector, after the squared-magnitude
                ' conversion above when that applied.
                Dim newPower As Double = errorPowerVector.Element(indexFrequency, 2)

                Dim trueValueRandomNumber As Double = newPower

                ' A nonzero compression term only sets a warning on each row; it never changes
                ' newPower.
                If conversionLossPN <> 0 Then

                    MechanismList1.ErrorReport = "Warning: Linearity models not yet implemented. No uncertainty due to linearity added."

                End If

                ' Example: a power of 1 with a mismatch term of 0.21 and every other term neutral
                ' (offsets 0, divisor 1, factor 1) gives 1.21, so the ratio below is 1.21 and its
                ' square root is 1.1.
                newPower *= (1 + uncertaintyDuetoMatchMeterPN)

                newPower *= (1 + uncertaintyDueToNonlinearityPN)

                newPower += hardRectificationPN * maxDisplayPower

                newPower += resolutionPN * maxDisplayPowerLinear

                newPower += hardRectificationMaxPN * maxDisplayPower

                ' The attenuator term divides the total, offsets included, before the adjustment
                ' factor scales it.
                newPower /= attenuatorPN

                newPower *= adjustmentFactorPN

                ' For Monte-Carlo calibration average power added by calibrator for exact calibration

                Dim sigR As Double = Math.Sqrt(Math.Abs(powerVector.Element(indexFrequency, 2)))

                'ratio of the newly created uncertainty to the new error to calculate new newuncertainty

                newM1.element(indexFrequency, 4) = (Math.Sqrt(Math.Abs(newPower / trueValueRandomNumber))) * sigR

            Next indexFrequency

            ' The matrix is returned in the array form the host expects from getRealMatrix.
            Return ToArray(newM1)

        End Function

    End Class

    <System.Serializable()> _
    Public Class Post_AddNoise
        Implements ICloneable

        ''' <summary>
        ''' Each selection stays -1 until setPullDownSelections supplies a value.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Private myExt As String = ".s2p"

        ''' <summary>
        ''' These three fields carry state from the initialization call to later calls: the noise
        ''' mechanism name, a private mechanism list made for it, and a flag that limits the
        ''' non-Monte-Carlo draw to one.
        ''' </summary>
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As Complex_Number_Class.MechanismList
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' The copy is made by serializing and deserializing the whole object graph, so every
        ''' object reachable from the fields must be serializable or Serialize throws.
        ''' </summary>
        Public Function Clone() Implements System.ICloneable.Clone

            Dim mem As New System.IO.MemoryStream()
            ' Create the BinaryFormatter object and perform serialization 
            Dim bFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bFormatter.Serialize(mem, Me)
            ' Move the position to the beginning of the stream 
            mem.Seek(0, System.IO.SeekOrigin.Begin)
            ' Deserialize the object copy from the stream 
            Return bFormatter.Deserialize(mem)
        End Function

        Public Sub New()

        End Sub

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList As Integer
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property setTimeList As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return ("")
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String

            Get
                Return ""
            End Get

        End Property

        Public WriteOnly Property setTextBoxContents As String

            Set(ByVal value As String)

                myTextBoxContents = value

            End Set
        End Property

        ''' <summary>
        ''' One reset flag per pull-down, all false, so changing a selection never asks the host to
        ''' reset.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()

            Get
                Return New Boolean(2) {False, False, False}
            End Get

        End Property

        ''' <summary>
        ''' The order here fixes the MechValues order in getRealMatrix: index 0 is the noise
        ''' generator and index 1 is the measurement.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return New String(1) {"Noise generator (.parameter)", "Measurement to which the noise is added"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()

            Get
                Return New String(13) {".meas", ".w1p", ".w2p", ".w3p", ".w4p", ".complex", ".s1p", ".s2p", ".s3p", ".s4p", ".parameter", ".model", ".cascade", ".waveform"}
            End Get
        End Property

        ''' <summary>
        ''' The list position is the value that reaches myPullDownSelection1: 0 for both parts, 1
        ''' for real, 2 for imaginary, 3 for magnitude, 4 for phase.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()

            Get
                Return New String(4) {"Add noise to real and imaginary parts", "Add noise to real parts only", "Add noise to imaginary parts only", "Add noise to in-phase (magnitude) components only", "Add noise to quadrature (phase) components only"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()

            Get

                Dim newList As String()

                ' Twelve entries: 0 is jitter, 1 is every pair, and 2 to 11 name pairs 1 to 10, so
                ' pair n is selection n + 1.
                ReDim newList(11)

                newList(0) = "Add jitter"
                newList(1) = "Add noise to all real/imaginary pairs"

                For ii As Integer = 0 To 9

                    newList(ii + 2) = "Add noise to real/imaginary pair " & (ii + 1).ToString

                Next ii

                Return newList

            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()

            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The value array must hold at least three elements, one for each pull-down.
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
                Return New String(4) {"This post processor noise to existing measurements and models. The first parameter generates the noise, and this noise is added to the measurement passed as the second paramter to the post processor. The sensitivity analysis is not designed to accurately propagate noise. However, noise should accurately propagate through the Monte-Carlo simulations if enough simulations are used in the analysis.", Nothing, "The default frequency list is determined from the measurement passed as the second parameter.", Nothing, "Written by Alex Morgan."}
            End Get

        End Property

        ''' <summary>
        ''' This returns the data type of the input measurement once an initialization call has
        ''' stored it, and ".s2p" before that.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String

            Get
                Return myExt
            End Get

        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Add noise to an existing measurement or model"
            End Get

        End Property

        Public ReadOnly Property setConditionLocations As Integer()

            Get
                Return New Integer(0) {1}
            End Get

        End Property
        Public ReadOnly Property setConditionNameList As String()

            Get
                Return New String(0) {""}
            End Get

        End Property

        ''' <summary>
        ''' A call with InitializeFlag set only prepares the noise state and returns the measurement
        ''' unchanged; later calls add noise to the chosen columns.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim NoiseMechanism1 As MechanismSuppport = CType(MechValues(0), MechanismSuppport)
            Dim NoiseMeanValue As Double = 0
            Dim M1 As Complex_Number_Class.RealMatrix
            M1 = MechValues(1).getSParams(MechanismList1)
            Dim newM As New Complex_Number_Class.RealMatrix(M1.NRows, 9, M1.DataType)

            newM.Vector(1) = M1.Vector(1)

            If MechanismList1.InitializeFlag = True Then
                myExt = M1.DataType
                myNoiseMechanismName = MechanismList1.ListOfNames(0)
                ' A separate single-name mechanism list over the caller's frequency list lets the
                ' noise generator be stepped with IncrementPointer without moving the caller's own
                ' list.
                myMechanismList2 = New Complex_Number_Class.MechanismList(MechanismList1.FrequencyList, 1, 0.0#, True, MechanismList1.ExperimentName, 0, False, 0.0#, False, 0.0#, 0.0#, 0.0#, 5, 0.001)
                myMechanismList2.addName(myNoiseMechanismName, False)
                myMechanismList2.InitializeFlag = True
                ' The value drawn here starts the private list while its InitializeFlag is set; it
                ' is not added to the output.
                NoiseMeanValue = NoiseMechanism1.MechanismValue(myMechanismList2)
                myMechanismList2.InitializeFlag = False
                ' Resetting the flag lets the first later non-Monte-Carlo call draw one fresh
                ' value.
                myFirstPass = True
                newM.Fill(M1)
            Else
                newM.Fill(M1)

                ' stopIndex is the loop step, and the default step of 1 from column 2 covers every
                ' real and imaginary column.
                Dim startIndex As Integer = 2
                Dim stopIndex As Integer = 1
                Dim maxIndex As Integer = M1.NCols
                ' A step of 2 from column 2 visits only real columns, and from column 3 only
                ' imaginary ones; choices 3 and 4 also start on real columns so that colIndex + 1
                ' is the matching imaginary column.
                Select Case myPullDownSelection1
                    Case -1, 0
                        startIndex = 2
                        stopIndex = 1
                    Case 1
                        startIndex = 2
                        stopIndex = 2
                    Case 2
                        startIndex = 3
                        stopIndex = 2
                    Case 3
                        startIndex = 2
                        stopIndex = 2
                    Case 4
                        startIndex = 2
                        stopIndex = 2
                End Select

                Dim noiseSelection As Integer = myPullDownSelection1

                ' Jitter (0, or no choice) switches to column 1 alone with plain addition; a
                ' single-pair choice narrows the range to the two columns of that pair.
                Select Case myPullDownSelection2
                    Case -1, 0
                        startIndex = 1
                        maxIndex = 1
                        stopIndex = 1
                        noiseSelection = 1

                    Case 1

                    Case Else

                        ' Example: pair 3 is selection 4, so with both parts chosen the start is 2
                        ' + 2 * 2 = 6 and the range is columns 6 to 7; with imaginary only the
                        ' start is 7, and the step of 2 keeps column 7 alone.
                        startIndex = startIndex + 2 * (myPullDownSelection2 - 2)
                        maxIndex = startIndex + 1
                End Select

                ' The value is zeroed for each call, so a non-Monte-Carlo call after the first
                ' draw, with no new initialization, adds zero.
                NoiseMeanValue = 0

                For colIndex As Integer = startIndex To maxIndex Step stopIndex


                    For rowIndex As Integer = 1 To M1.NRows

                        ' In Monte-Carlo runs each element gets its own draw, because the private
                        ' list's pointer advances before every value.
                        If MechanismList1.IsMonteCarloSimulation = True Then

                            myMechanismList2.IncrementPointer()
                            NoiseMeanValue = NoiseMechanism1.MechanismValue(myMechanismList2)

                        ElseIf colIndex = startIndex And rowIndex = 1 And myFirstPass = True Then

                            ' Outside Monte-Carlo one value is drawn from the caller's list at the
                            ' first element of the first pass, then reused for every element of
                            ' that call.
                            NoiseMeanValue = NoiseMechanism1.MechanismValue(MechanismList1)
                            myFirstPass = False

                        End If

                        ' Choices below 3, jitter included, add the noise straight to the element.
                        Select Case noiseSelection
                            Case Is < 3

                                newM.Element(rowIndex, colIndex) += NoiseMeanValue

                            Case 3

                                ' Magnitude mode scales the pair so that its length grows by the
                                ' noise: (3, 4) has length 5, and noise 0.5 gives factor 5.5 / 5 =
                                ' 1.1, so the pair becomes (3.3, 4.4).
                                Dim magV As Double = CDbl(Math.Sqrt(newM.Element(rowIndex, colIndex) * newM.Element(rowIndex, colIndex) + _
                                                                        newM.Element(rowIndex, colIndex + 1) * newM.Element(rowIndex, colIndex + 1)))

                                newM.Element(rowIndex, colIndex) = newM.Element(rowIndex, colIndex) * (magV + NoiseMeanValue) / magV

                                newM.Element(rowIndex, colIndex + 1) = newM.Element(rowIndex, colIndex + 1) * (magV + NoiseMeanValue) / magV

                            Case 4

                                Dim phaseCompComplex As New Complex_Number_Class.Complex(newM.Element(rowIndex, colIndex), newM.Element(rowIndex, colIndex + 1))

                                ' Phase mode adds the noise along the unit vector turned by j, at
                                ' right angles to the value: for (3, 4) the direction is (-0.8,
                                ' 0.6), and noise 0.5 gives (2.6, 4.3).
                                Dim phaseComp As Complex_Number_Class.Complex = toComplex(0, 1) * (phaseCompComplex / Complex_Number_Class.modComplexFunctions.Abs(phaseCompComplex))

                                phaseComp = NoiseMeanValue * phaseComp
                                newM.Element(rowIndex, colIndex) += phaseComp.Re
                                newM.Element(rowIndex, colIndex + 1) += phaseComp.Im

                        End Select
                    Next rowIndex
                Next colIndex

                ' When jitter was chosen (or no pair), the caller's frequency list is stored on
                ' the result as its interpolation frequency list, at the caller's magnitude/phase
                ' interpolation index.
                If myPullDownSelection2 <= 0 Then

                    newM.InterpolationFrequencyList(MechanismList1.MagnitudePhaseInterpolationIndex) = MechanismList1.FrequencyList

                End If

            End If

            Return ToArray(newM)

        End Function

    End Class

    <System.Serializable()> _
    Partial Public Class Post_BuildMatrix
        Implements ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Private myFirstTime As Boolean = True
        Private myFirstRealMatrixNominal1 As Complex_Number_Class.RealMatrix
        Private myExtension As String = ""

        Public Function Clone() Implements System.ICloneable.Clone

            Dim mem As New System.IO.MemoryStream()
            ' Create the BinaryFormatter object and perform serialization 
            Dim bFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bFormatter.Serialize(mem, Me)
            ' Move the position to the beginning of the stream 
            mem.Seek(0, System.IO.SeekOrigin.Begin)
            ' Deserialize the object copy from the stream 
            Return bFormatter.Deserialize(mem)
        End Function


        Public Sub New()

        End Sub


        ''' <summary>
        ''' True asks the host to pass every input measurement together, listed under the caption
        ''' below.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return ("List of input matrices")
            End Get
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()

            Get
                Return New Boolean(2) {False, False, False}
            End Get

        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()

            Get
                Return New String(11) {".raw", ".waveform", ".complex", ".s1p", ".s2p", ".s3p", ".s4p", ".w1p", ".w2p", ".w3p", ".w4p", ".meas"}
            End Get
        End Property
        ''' <summary>
        ''' The frequency and time list sources are both set to -2, unlike the 1 and -1 used by
        ''' Post_AddNoise.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer

            Get
                Return -2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer

            Get
                Return -2
            End Get
        End Property
        ''' <summary>
        ''' Eleven output types, indexed 0 to 10 in the order the host reports the selection.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()

            Get
                Return New String(10) {"Output as .raw", "Output as .waveform", "Output as .complex", "Output as .s1p", "Output as .s2p", "Output as .s3p", "Output as .s4p", "Output as .w1p", "Output as .w2p", "Output as .w3p", "Output as .w4p"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()

            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()

            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property


        Public ReadOnly Property getTextBoxDescription() As String

            Get
                Return ("")
            End Get

        End Property

        Public WriteOnly Property setTextBoxContents As String

            Set(ByVal value As String)

                myTextBoxContents = value

            End Set
        End Property


        Public ReadOnly Property getDescription() As String()

            Get
                Return New String(2) {"This post processor builds a matrix from the columns of other matrices.", Nothing, "Written by Alex Morgan."}
            End Get

        End Property

        Public ReadOnly Property getResultExtension() As String

            Get
                ' Returns "" until the first run sets myExtension.
                Return myExtension
            End Get

        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Build a matrix from columns of other matrices"
            End Get

        End Property
        Public ReadOnly Property setConditionLocations As Integer()

            Get
                ' A condition location of -1, where Post_AddNoise gives 1.
                Return New Integer(0) {-1}
            End Get

        End Property
        Public ReadOnly Property setConditionNameList As String()

            Get
                Return New String(0) {""}
            End Get

        End Property

    End Class


End Module
