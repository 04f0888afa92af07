' Computes a receiver's complex frequency response from a photodiode measurement, and in a second
' class holds the selections and input labels of a source-calibration processor. In getRealMatrix
' the source spectrum is scaled by an autocorrelation spectrum, a gain and a pulse amplitude. The
' scaled spectrum becomes the transmission term of a source two-port whose other reflection term
' is the source reflection coefficient. That two-port is cascaded with the adapter and with a
' receiver two-port of unit transmission, and at each frequency the receiver's measured spectrum
' is divided by the cascaded transmission. The pull-down selections are stored through
' setPullDownSelections before getRealMatrix runs; they choose which columns carry each reflection
' coefficient and whether the adapter ports are reversed, and any failed input check writes
' ErrorReport, sets FatalError on the shared MechanismList and returns at once.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports Agilent.SA.Vsa
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Module PostProcessorModule


    Partial Public Class Post_SourceCalibratesReceiver_withAutoCor
        Implements ICloneable


        ''' <summary>
        ''' List position is the selection number that setPullDownSelections stores: 0 reads columns
        ''' 2–3 of a nine-column .s2p, 1 reads columns 8–9, and 2 reads a three-column .s1p.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Source gamma in S11 (.s2p)", "Source gamma in S22 (.s2p)", "Source gamma in .s1p file"}
            End Get
        End Property
        ''' <summary>
        ''' Uses the same numbering as the source list, applied here to the receiver reflection
        ''' coefficient.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Scope gamma in S11 (.s2p)", "Scope gamma in S22 (.s2p)", "Scope gamma in .s1p file"}
            End Get
        End Property
        ''' <summary>
        ''' Selection 1 reverses the adapter's ports in getRealMatrix; 0, or the unset value -1,
        ''' leaves them as measured.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return {"Source on adapter port 1", "Source on adapter port 2 (reversed)"}
            End Get
        End Property
        ''' <summary>
        ''' Expects at least three elements in pull-down order, with element 0 for the source list,
        ''' 1 for the receiver list and 2 for the adapter list; a shorter array throws when it is
        ''' indexed.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(ByVal value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the response of a scope from the measurement of an EOS photodiode, and includes the spectrum of the laser pulses.", _
                    "All of the inputs and outputs are complex frequency-domain spectra. The default frequency list is determined from the complex spectrum measured by the scope.", _
                    "You can also use the middle pull-down menu to save the reflection coefficient and response of the source/adapter combination.", _
                    Nothing, _
                    "Proceedure developed by Sam Porter. Written by Lee Carver."}
            End Get
        End Property

        ''' <summary>
        ''' Only a second-pull-down value of 3 yields .s1p; every other value yields .complex.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Select Case myPullDownSelection2
                    Case 3
                        Return ".s1p"
                    Case Else
                        Return ".complex"
                End Select
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Calibrate receiver with EOS photodiode"
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing for both condition properties, so the processor declares no condition
        ''' inputs.
        ''' </summary>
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
        ''' Reads its inputs by position in MechValues: 0 source spectrum, 1 source gamma, 2 adapter
        ''' S-parameters, 3 receiver spectrum, 4 receiver gamma, 5 autocorrelation spectrum, 6 time
        ''' sign, 7 time-scale multiplier, 8 pulse amplitude, 9 gain, 11 and 12 impedances, and 13
        ''' the frequency used for normalization. Spectra are taken to have one row per entry of
        ''' MechanismList1.FrequencyList, in the same order.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            'calculates a complex RealMatrix from MechList
            Dim MySrcGamma As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            ' Uses the nine-column .s2p layout: column 1 is frequency, followed by real/imaginary
            ' pairs. Per the pull-down labels S11 sits in columns 2–3 and S22 in 8–9, and the
            ' cascade below reads columns 4–5 as the transmission term.
            Dim MyScpGamma As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            ' Holds a column of ones, used below as the receiver two-port's transmission so that
            ' the receiver contributes only its mismatch to the cascade.
            Dim MyOneVector As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            Dim myspecRealMatrix As RealMatrix
            Dim myAutoCorSpecRealMatrix As RealMatrix
            Dim myAutoCorRealMatrix, myAutoCorNormalizedRealMatrix As RealMatrix
            Dim mySrcReflectionCoefficientRealMatrix As RealMatrix
            Dim myAdapterSParamRealMatrix As RealMatrix
            Dim myScpReflectionCoefficientRealMatrix As RealMatrix
            Dim myReceiverGammaRealMatrix As RealMatrix
            Dim myCascadedSrcScpSparamsRealMatrix As RealMatrix
            Dim myComponentResponseRealMatrix As RealMatrix
            Dim myTimeSign, mytScaleMultiplier, myTRange, myLaserPulseAmplitude As Double
            Dim myGain, myInputImpedance, myOutputImpedance As Double

            'set the RealMatrices to one
            For myrowIndex As Integer = 1 To MyOneVector.NRows Step 1
                MyOneVector.Element(myrowIndex, 1) = 1.0
            Next

            'get the source spectrum
            myspecRealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            'If we have an error then return
            If Not (myspecRealMatrix.NCols = 3) Then
                ' A .complex spectrum has three columns: frequency, real part and imaginary part.
                MechanismList1.ErrorReport = "The number of columns in the source spectrum must be 3."
                MechanismList1.FatalError = True
                ' Each error path still returns a matrix through ToArray, so the caller always
                ' receives an array alongside FatalError.
                Return ToArray(myspecRealMatrix)
            End If
            ' Both parts are scaled by 10^9, and the 10^9 in the divisor at the gain step cancels
            ' it. For example, a gain of 2 and a pulse amplitude of 0.5 leave a net factor of 4 on
            ' the product of spectrum and autocorrelation.
            myspecRealMatrix.Vector(2) = myspecRealMatrix.Vector(2) * 10 ^ 9
            myspecRealMatrix.Vector(3) = myspecRealMatrix.Vector(3) * 10 ^ 9

            ' The time sign multiplies the imaginary part of the autocorrelation in the loop
            ' below: +1 keeps it and -1 conjugates it.
            myTimeSign = CType(MechValues(6).MechanismValue(MechanismList1), Double)
            mytScaleMultiplier = CType(MechValues(7).MechanismValue(MechanismList1), Double)

            ' Guards the 1/multiplier rescaling of the autocorrelation axis further down.
            If mytScaleMultiplier = 0 Then
                MechanismList1.ErrorReport = "The time-scale multiplier is set to 0."
                MechanismList1.FatalError = True
                Return ToArray(myspecRealMatrix)
            End If

            'get the autocorrelation spectrum to interpolate 
            myAutoCorSpecRealMatrix = CType(MechValues(5).getSParams(MechanismList1), RealMatrix)

            If myAutoCorSpecRealMatrix.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the auto-correlation spectrum must be 3."
                MechanismList1.FatalError = True
                Return ToArray(myspecRealMatrix)
            End If

            'normalize the autocorrelation spectrum
            myAutoCorNormalizedRealMatrix = New RealMatrix(myAutoCorSpecRealMatrix.NRows, 3, ".complex")

            'set the first column of the auto-correlation function equal to the frequencies only for sake of filter
            myAutoCorNormalizedRealMatrix.Vector(1) = myAutoCorSpecRealMatrix.Vector(1)

            'convert the time to ns then normalize 
            myAutoCorSpecRealMatrix.Vector(1) = (1 / (mytScaleMultiplier)) * myAutoCorSpecRealMatrix.Vector(1)

            'interpolate the auto-correlation function onto the correct frequency grid for the source
            myAutoCorNormalizedRealMatrix.Vector(2) = Linterp(myAutoCorNormalizedRealMatrix.Vector(1), myAutoCorSpecRealMatrix.Vector(2), myAutoCorSpecRealMatrix.Vector(1), False)
            ' Linterp receives the saved original axis, each value column and the axis divided by
            ' the multiplier; with a multiplier of 2, a sample recorded at 10 sits at 5 on the
            ' rescaled axis. Column 1 of the normalized matrix keeps the original axis values.
            myAutoCorNormalizedRealMatrix.Vector(3) = Linterp(myAutoCorNormalizedRealMatrix.Vector(1), myAutoCorSpecRealMatrix.Vector(3), myAutoCorSpecRealMatrix.Vector(1), False)

            'get the things we need from the photodiode
            myLaserPulseAmplitude = CType(MechValues(8).MechanismValue(MechanismList1), Double)
            ' Gain and pulse amplitude feed the scaling in the loop below, and index 13 gives the
            ' frequency at which the final response may be normalized.
            myGain = CType(MechValues(9).MechanismValue(MechanismList1), Double)
            myTRange = CType(MechValues(13).MechanismValue(MechanismList1), Double)
            myInputImpedance = CType(MechValues(11).MechanismValue(MechanismList1), Double)
            myOutputImpedance = CType(MechValues(12).MechanismValue(MechanismList1), Double)

            'get the auto-correlation S-parameters
            myAutoCorRealMatrix = CType(MechValues(10).getSParams(MechanismList1), RealMatrix)

            'apply the normalized auto-correlation spectrum to the source spectrum
            Dim myAutoCorComplex, mySpecComplex As Complex
            ' Walks the autocorrelation rows and multiplies the same row of the source spectrum,
            ' so the source spectrum needs at least as many rows; any extra source rows stay
            ' unscaled.
            For myAutoCorIndex As Integer = 1 To myAutoCorNormalizedRealMatrix.NRows
                myAutoCorComplex = New Complex(myAutoCorNormalizedRealMatrix.Element(myAutoCorIndex, 2), myTimeSign * myAutoCorNormalizedRealMatrix.Element(myAutoCorIndex, 3))
                myAutoCorComplex = myAutoCorComplex * myGain / (myLaserPulseAmplitude * 10 ^ 9)
                mySpecComplex = New Complex(myspecRealMatrix.Element(myAutoCorIndex, 2), myspecRealMatrix.Element(myAutoCorIndex, 3))
                mySpecComplex *= myAutoCorComplex
                myspecRealMatrix.Element(myAutoCorIndex, 2) = mySpecComplex.Re
                myspecRealMatrix.Element(myAutoCorIndex, 3) = mySpecComplex.Im
            Next

            'get the source S-parameters
            mySrcReflectionCoefficientRealMatrix = CType(MechValues(1).getSParams(MechanismList1), RealMatrix)

            'put the source spectrum into the source S-parameters
            MySrcGamma.Vector(1) = MechanismList1.FrequencyList
            ' The scaled source spectrum becomes the transmission pair, columns 4–5, of the source
            ' two-port.
            MySrcGamma.Vector(4) = myspecRealMatrix.Vector(2)
            MySrcGamma.Vector(5) = myspecRealMatrix.Vector(3)

            'check that the srcReflectionCoefficientRealMatrix is the correct size
            Select Case myPullDownSelection1
                ' The unset value -1 behaves like 0. Selections 0 and 2 copy columns 2–3, while
                ' selection 1 copies the S22 columns 8–9; either way the result lands in the
                ' source two-port's columns 8–9.
                Case 0, -1
                    If mySrcReflectionCoefficientRealMatrix.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(myspecRealMatrix)
                    Else
                        MySrcGamma.Vector(8) = mySrcReflectionCoefficientRealMatrix.Vector(2)
                        MySrcGamma.Vector(9) = mySrcReflectionCoefficientRealMatrix.Vector(3)
                    End If
                Case 1
                    If mySrcReflectionCoefficientRealMatrix.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(myspecRealMatrix)
                    Else
                        MySrcGamma.Vector(8) = mySrcReflectionCoefficientRealMatrix.Vector(8)
                        MySrcGamma.Vector(9) = mySrcReflectionCoefficientRealMatrix.Vector(9)
                    End If
                Case 2
                    If mySrcReflectionCoefficientRealMatrix.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return ToArray(myspecRealMatrix)
                    Else
                        MySrcGamma.Vector(8) = mySrcReflectionCoefficientRealMatrix.Vector(2)
                        MySrcGamma.Vector(9) = mySrcReflectionCoefficientRealMatrix.Vector(3)
                    End If
                Case Else
                    MechanismList1.ErrorReport = "The first pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(myspecRealMatrix)
            End Select

            'get the adapter S-parameters
            myAdapterSParamRealMatrix = CType(MechValues(2).getSParams(MechanismList1), RealMatrix)

            ' The adapter must be a full nine-column two-port; apart from the optional port
            ' reversal it is cascaded exactly as read.
            If myAdapterSParamRealMatrix.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return ToArray(myspecRealMatrix)
            Else
                'flip the ports if the myPullDownSelection3.selection value is 1
                Select Case myPullDownSelection3
                    Case 1
                        ' Swaps the adapter's ports in place, for a source attached to adapter
                        ' port 2.
                        myAdapterSParamRealMatrix.ReversePorts()
                    Case 0, -1
                    Case Else
                        MechanismList1.ErrorReport = "The third pull-down selection is not valid."
                        MechanismList1.FatalError = True
                        Return ToArray(myspecRealMatrix)
                End Select


                'get the scope spectrum
                myScpReflectionCoefficientRealMatrix = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)

                'check that the myScpReflectionCoefficientRealMatrix is the correct size
                If myScpReflectionCoefficientRealMatrix.NCols <> 3 Then
                    ' The three-column receiver spectrum supplies the numerator of the response
                    ' computed after the cascade.
                    MechanismList1.ErrorReport = "The number of columns in the receiver spectrum must be 3."
                    MechanismList1.FatalError = True
                    Return ToArray(myspecRealMatrix)
                End If


                'get the receiver reflection coefficient
                myReceiverGammaRealMatrix = CType(MechValues(4).getSParams(MechanismList1), RealMatrix)
                'If we have an S2P then put it in correctly
                MyScpGamma.Vector(1) = MechanismList1.FrequencyList
                ' Builds the receiver two-port: columns 2–3 get its reflection coefficient from
                ' the switch below and column 4 gets 1, a unit transmission, so the cascade sees
                ' only the receiver's mismatch.
                MyScpGamma.Vector(4) = MyOneVector

                ' Follows the same column rules as the source selection: 0, -1 and 2 read columns
                ' 2–3, and 1 reads the S22 columns 8–9; here the result is written into columns
                ' 2–3.
                Select Case myPullDownSelection2
                    Case 0, -1
                        If myReceiverGammaRealMatrix.NCols <> 9 Then
                            MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                            MechanismList1.FatalError = True
                            Return ToArray(myScpReflectionCoefficientRealMatrix)
                        Else
                            MyScpGamma.Vector(2) = myReceiverGammaRealMatrix.Vector(2)
                            MyScpGamma.Vector(3) = myReceiverGammaRealMatrix.Vector(3)
                        End If
                    Case 1
                        If myReceiverGammaRealMatrix.NCols <> 9 Then
                            MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                            MechanismList1.FatalError = True
                            Return ToArray(myScpReflectionCoefficientRealMatrix)
                        Else
                            MyScpGamma.Vector(2) = myReceiverGammaRealMatrix.Vector(8)
                            MyScpGamma.Vector(3) = myReceiverGammaRealMatrix.Vector(9)
                        End If
                    Case 2
                        If myReceiverGammaRealMatrix.NCols <> 3 Then
                            MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s1p file must be 3."
                            MechanismList1.FatalError = True
                            Return ToArray(myScpReflectionCoefficientRealMatrix)
                        Else
                            MyScpGamma.Vector(2) = myReceiverGammaRealMatrix.Vector(2)
                            MyScpGamma.Vector(3) = myReceiverGammaRealMatrix.Vector(3)
                        End If
                    Case Else
                        MechanismList1.ErrorReport = "The second pull-down selection is not valid."
                        MechanismList1.FatalError = True
                        Return ToArray(myspecRealMatrix)
                End Select

                'get the cascaded S-parameters for the source and receiver

                ' initialize our cascaded RealMatrix
                myCascadedSrcScpSparamsRealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                'initialize our cascaded S-Parameters RealMatrix
                myCascadedSrcScpSparamsRealMatrix.InitializeAsSParams()
                'set the frequencyList for our cascaded S-Parameters RealMatrix
                myCascadedSrcScpSparamsRealMatrix.Vector(1) = MechanismList1.FrequencyList
                'add the source S-parameters to the cascade RealMatrix
                myCascadedSrcScpSparamsRealMatrix = myCascadedSrcScpSparamsRealMatrix.CascadeSParameters(MySrcGamma)
                'add the adapter S-parameters to the cascade RealMatrix
                myCascadedSrcScpSparamsRealMatrix = myCascadedSrcScpSparamsRealMatrix.CascadeSParameters(myAdapterSParamRealMatrix)
                'add the receiver S-parameters to the cascade RealMatrix
                myCascadedSrcScpSparamsRealMatrix = myCascadedSrcScpSparamsRealMatrix.CascadeSParameters(MyScpGamma)

                'get the complex spectrum to start with
                myComponentResponseRealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
                myComponentResponseRealMatrix.Vector(1) = MechanismList1.FrequencyList

                ' The cascade order is source, adapter, receiver, and columns 4–5 of the result
                ' are the transmission. At each frequency the response is the measured receiver
                ' spectrum divided by that transmission; for example, a measured 2+0i over a
                ' transmission of 0+1i gives 0−2i.
                For myIndex As Integer = 1 To MechanismList1.FrequencyList.NRows
                    Dim myCascadedSrcScpSparamsComplex As New Complex(myCascadedSrcScpSparamsRealMatrix.Element(myIndex, 4), myCascadedSrcScpSparamsRealMatrix.Element(myIndex, 5))

                    Dim myCompleteComplex As New Complex(myScpReflectionCoefficientRealMatrix.Element(myIndex, 2), myScpReflectionCoefficientRealMatrix.Element(myIndex, 3))

                    Dim myComponentResponseComplex As New Complex(0, 0)
                    ' A zero transmission would divide by zero, so that frequency gets a response
                    ' of 1 plus a message. FatalError is not set and the loop continues, so a
                    ' later zero overwrites the earlier message.
                    If (myCascadedSrcScpSparamsComplex.Re = 0 And myCascadedSrcScpSparamsComplex.Im = 0) Then
                        MechanismList1.ErrorReport = "The signal from the source at " & MechanismList1.FrequencyList.Element(myIndex, 1).ToString & " GHz is zero."
                        myComponentResponseComplex = 1
                    Else
                        myComponentResponseComplex = myCompleteComplex / myCascadedSrcScpSparamsComplex
                    End If
                    myComponentResponseRealMatrix.Element(myIndex, 2) = myComponentResponseComplex.Re
                    myComponentResponseRealMatrix.Element(myIndex, 3) = myComponentResponseComplex.Im

                Next myIndex

                'now check if we need to normalize the response to one at a particular frequency
                'if the value is less than zero do nothing
                If myTRange >= 0 Then
                    ' A negative value skips normalization. The scan below takes column 1 as
                    ' ascending and stops at the first row not below the target, or at the last
                    ' row. Only an exact match normalizes; otherwise the response is returned
                    ' unscaled.
                    Dim myFNormIndex As Integer = 1
                    'find the index number corresponding to the desired t=0
                    While myFNormIndex < myComponentResponseRealMatrix.NRows AndAlso myComponentResponseRealMatrix.Element(myFNormIndex, 1) < myTRange
                        myFNormIndex += 1
                    End While
                    'if you've found a frequency equal to zero then set the response to 1 at t=0
                    If myComponentResponseRealMatrix.Element(myFNormIndex, 1) = myTRange Then
                        'normalize the computed repsonse to 1 at myFNormIndex
                        Dim mymagnitude As Double = Math.Sqrt((myComponentResponseRealMatrix.Element(myFNormIndex, 2)) ^ 2 + (myComponentResponseRealMatrix.Element(myFNormIndex, 3)) ^ 2)
                        For myMRndex As Integer = 1 To myComponentResponseRealMatrix.NRows
                            myComponentResponseRealMatrix.Element(myMRndex, 2) = myComponentResponseRealMatrix.Element(myMRndex, 2) / mymagnitude
                            myComponentResponseRealMatrix.Element(myMRndex, 3) = myComponentResponseRealMatrix.Element(myMRndex, 3) / mymagnitude
                        Next
                    End If


                End If
                'now put our ComponentResponse back in the RealMatrix with the myComponentResponseRealMatrix
                Return ToArray(myComponentResponseRealMatrix)
            End If
        End Function

    End Class
    <Serializable()> _
    Partial Public Class Post_ReceiverCalibratesSource
        Implements ICloneable

        ''' <summary>
        ''' The selections start at -1, the value meaning no entry has been chosen yet.
        ''' </summary>
        Dim myPullDownSelection1 As Int32 = -1
        Dim myPullDownSelection2 As Int32 = -1
        Dim myPullDownSelection3 As Int32 = -1
        Dim myTextBoxContents As String = ""
        ''' <summary>
        ''' Makes a deep copy by serializing the whole object graph into memory and deserializing a
        ''' new instance. Every field reachable from the object must therefore be serializable,
        ''' which the Serializable attribute on the class enables.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As MemoryStream = New MemoryStream()
            Dim bf As BinaryFormatter = New BinaryFormatter()
            bf.Serialize(ms, Me)
            ' The stream must be rewound here; otherwise Deserialize would begin reading at the
            ' end of what was just written.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function
        ''' <summary>
        ''' Returns fixed answers: no all-at-once multiple-measurement mode, an empty
        ''' multiple-measurement string and no text-box prompt.
        ''' </summary>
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
        ''' <summary>
        ''' Stores the text exactly as given, including an empty string.
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property


        ''' <summary>
        ''' Holds one False per pull-down, matching the three lists below.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Gives five input labels in a fixed order, each naming the file types it accepts.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Reflection coefficient of the source (.s1p,.s2p,.meas)", _
                        "Scattering parameters of the adapter between source and receiver (.s2p,.meas)", _
                        "Complex spectrum measured by the receiver (.complex,.meas)", _
                        "Reflection coefficient of the receiver (.s1p,.s2p,.meas)", _
                        "Receiver impulse response (.complex,.meas)"}
            End Get
        End Property
        ''' <summary>
        ''' Lists nine extensions, covering every type named in the labels plus the archive, model
        ''' and cascade forms.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".complex", ".meas", ".s1p", ".s2p", ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive"}
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Uses the same wording and positions as the receiver-calibration lists, so a given
        ''' selection number means the same column choice in both.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Source gamma in S11 (.s2p)", "Source gamma in S22 (.s2p)", "Source gamma in .s1p file"}
            End Get
        End Property
        ''' <summary>
        ''' Holds the receiver-worded version of the gamma list, with the same three positions.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Receiver gamma in S11 (.s2p)", "Receiver gamma in S22 (.s2p)", "Receiver gamma in .s1p file"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return {"Source on adapter port 1", "Source on adapter port 2 (reversed)"}
            End Get
        End Property


    End Class

End Module
