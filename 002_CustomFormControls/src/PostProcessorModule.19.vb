' Defines three post-processor classes in the module that turn loaded network data into new
' frequency-domain results. The host passes loaded inputs to each class's getRealMatrix together
' with a MechanismList, which carries the frequency list and receives any error text and fatal
' flag. The pull-down selections must be set through setPullDownSelections before getRealMatrix
' runs, because they choose the branch taken. One class converts wave-parameter data into
' S-parameters or switch terms. The second divides a receiver's measured spectrum by the cascade
' of a known source, adapter and receiver match. The third holds the input list and settings for
' an autocorrelator-based variant of that calibration.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Module PostProcessorModule
    Partial Public Class Post_WnP_To_SnP_Improved
        Implements ICloneable

        ''' <summary>
        ''' Reads the model in MultipleModelInput(0) and checks it in four steps: port count, then
        ''' column count, then data type, then row count against the frequency list. The first
        ''' failed check sets ErrorReport and FatalError and returns an empty one-column matrix
        ''' sized to the frequency list. For example, 2 ports and NDrive = 2 need 1 + 4*2*2 = 17
        ''' columns and the data type ".w2p".
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim MyModel As Object = MultipleModelInput(0)
            Dim newResult As Complex_Number_Class.RealMatrix = MyModel.getSParams(MechanismList1)
            Dim NumberOfPorts As Integer = newResult.NPorts
            Dim newNport As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 1)
            If NumberOfPorts < 1 Then
                MechanismList1.ErrorReport = "The number of ports was zero."
                MechanismList1.FatalError = True
                Return ToArray(newNport)
            End If
            If newResult.NCols <> 1 + 4 * NumberOfPorts * newResult.NDrive Then
                MechanismList1.ErrorReport = "The number of columns in the .wnp file was incorrect."
                MechanismList1.FatalError = True
                Return ToArray(newNport)
            End If
            If newResult.DataType <> ".w" & NumberOfPorts.ToString & "p" Then
                MechanismList1.ErrorReport = "The data type " & newResult.DataType & " of the .wnp file was incorrect."
                MechanismList1.FatalError = True
                Return ToArray(newNport)
            End If
            If newResult.NRows <> MechanismList1.FrequencyList.NRows Then
                MechanismList1.ErrorReport = "The number of frequencies in the .wnp files are inconsistent."
                MechanismList1.FatalError = True
                Return ToArray(newNport)
            End If

            ' Selection 0 gives plain S-parameters, selection 1 gives a port-pair transform of
            ' them, and any other value gives switch terms. Each branch also sets myExtension so
            ' the saved file's extension matches the output.
            Select Case myPullDownSelection2
                Case 0
                    newNport = newResult.WnP_to_SnP
                    myExtension = ".s" & NumberOfPorts.ToString & "p"
                Case 1
                    newNport = newResult.WnP_to_SnP
                    myExtension = ".s" & NumberOfPorts.ToString & "p"
                    Dim nport As Integer = newNport.NPorts
                    ' The pairing transform is applied only for an even, nonzero port count; odd
                    ' counts fall through and keep the plain S-parameters from the line above.
                    If 2 * (nport \ 2) = nport And nport > 0 Then
                        Dim OneOverSqrt2 As New Complex_Number_Class.Complex(1.0 / Math.Sqrt(2.0), 0)
                        Dim Qterm As New Complex_Number_Class.ComplexMatrix(nport, nport)
                        Dim QInverse As New Complex_Number_Class.ComplexMatrix(nport, nport)
                        ' Row i of Q combines ports 2i-1 and 2i as a scaled difference, and row i
                        ' + n/2 combines them as a scaled sum. With 4 ports, row 1 uses ports 1
                        ' and 2, row 3 is their sum, row 2 uses ports 3 and 4, and row 4 is their
                        ' sum.
                        For i As Integer = 1 To nport \ 2
                            Qterm.Element(i, 2 * i - 1) = OneOverSqrt2
                            Qterm.Element(i, 2 * i) = -OneOverSqrt2
                            Qterm.Element(i + nport \ 2, 2 * i - 1) = OneOverSqrt2
                            Qterm.Element(i + nport \ 2, 2 * i) = OneOverSqrt2
                        Next
                        ' The inverse is computed once and reused for every frequency row, because
                        ' Q does not depend on frequency.
                        QInverse = Qterm ^ -1
                        For i As Integer = 1 To newNport.NRows
                            ' The similarity transform Q·S·Q⁻¹ is applied to the S-matrix of each
                            ' frequency in place.
                            newNport.SMatrix(i) = Qterm * newNport.SMatrix(i) * QInverse
                        Next
                    End If
                Case Else
                    ' Keeps at least 9 columns even for one port. For 2 ports, max(9, 1 + 2*2*2) =
                    ' 9.
                    Dim newNCols As Integer = Math.Max(1 + 8, 1 + 2 * newResult.NPorts * newResult.NPorts)
                    newNport = New Complex_Number_Class.RealMatrix(newResult.NRows, newNCols, ".switch")
                    myExtension = ".switch"
                    newNport.Vector(1) = newResult.Vector(1)
                    For src As Integer = 1 To newResult.NPorts
                        ' Each source port is paired with the next port, and the last port wraps
                        ' to port 1. With 3 ports the pairs are 1→2, 2→3 and 3→1.
                        Dim det As Integer = src + 1
                        If det > NumberOfPorts Then
                            det = 1
                        End If
                        For j As Integer = 1 To newResult.NRows
                            ' The wave data holds 4 real columns per (source, drive) block. For 2
                            ' ports with src = 1 and det = 2, gammas comes from columns 10 and 11
                            ' and gammad from columns 12 and 13.
                            Dim gammas As New Complex_Number_Class.Complex(newResult.Element(j, 2 + 4 * (src - 1) + 4 * (det - 1) * NumberOfPorts), newResult.Element(j, 3 + 4 * (src - 1) + 4 * (det - 1) * NumberOfPorts))
                            Dim gammad As New Complex_Number_Class.Complex(newResult.Element(j, 4 + 4 * (src - 1) + 4 * (det - 1) * NumberOfPorts), newResult.Element(j, 5 + 4 * (src - 1) + 4 * (det - 1) * NumberOfPorts))
                            ' The switch term is the ratio of the two complex waves. A zero gammad
                            ' reaches the Complex division without any check here.
                            Dim loss As Complex_Number_Class.Complex = gammas / gammad
                            ' Source port src writes columns 2*src and 2*src + 1. With 2 ports
                            ' that gives columns 2–5, and the other columns are not written here.
                            newNport.Element(j, 2 + 2 * (src - 1)) = loss.Re
                            newNport.Element(j, 3 + 2 * (src - 1)) = loss.Im
                        Next
                    Next

            End Select

            Return ToArray(newNport)
        End Function

    End Class
    ''' <summary>
    ''' Calibrates a receiver from a known source. It builds the source and the receiver match as
    ''' two-port networks, cascades them with an adapter, and divides the receiver's measured
    ''' spectrum by the cascaded transmission.
    ''' </summary>
    <Serializable()> _
    Public Class Post_SourceCalibratesReceiver
        Implements ICloneable
        ''' <summary>
        ''' All three selections start at -1 until setPullDownSelections runs. getRealMatrix treats
        ''' -1 like 0 for every selection.
        ''' </summary>
        Dim myPullDownSelection1 As Int32 = -1
        Dim myPullDownSelection2 As Int32 = -1
        Dim myPullDownSelection3 As Int32 = -1
        Dim myTextBoxContents As String = ""

        ''' <summary>
        ''' A shallow member copy is enough here, because every field is an Int32 or a String.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean 'true if the custom object wants to take all possible values at once
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String 'for all multiple measurements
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
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property


        ''' <summary>
        ''' Has one entry per pull-down list; none of the selections asks the host to reset.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                ' The order of this list fixes the MechValues index read in getRealMatrix: 0 is
                ' the source spectrum, 1 the source gamma, 2 the adapter, 3 the receiver spectrum
                ' and 4 the receiver gamma.
                Return New String() {"Complex spectrum of the source (.complex,.meas)", _
                                     "Reflection coefficient of the source (.s1p,.s2p,.meas)", _
                                     "Scattering parameters of the adapter between source and receiver (.s2p,.meas)", _
                                     "Complex spectrum measured by the receiver (.complex,.meas)", _
                                     "Reflection coefficient of the receiver (.s1p,.s2p,.meas)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".complex", ".meas", ".s1p", ".s2p", _
                                     ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive"}
            End Get
        End Property

        ''' <summary>
        ''' Index 3 points at the receiver's measured spectrum in getNameList, which supplies the
        ''' default frequency list.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Position in this list is the value of myPullDownSelection1, which tells getRealMatrix
        ''' which S-parameter columns hold the source gamma.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Source gamma in S11 (.s2p)", _
                                     "Source gamma in S22 (.s2p)", _
                                     "Source gamma in .s1p file"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Receiver gamma in S11 (.s2p)", _
                                     "Receiver gamma in S22 (.s2p)", _
                                     "Receiver gamma in .s1p file", _
                                     "Return source/adapter gamma in .s1p file", _
                                     "Return source/adapter spectrum response"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Source on adapter port 1", _
                                     "Source on adapter port 2 (reversed)"}
            End Get
        End Property

        ''' <summary>
        ''' The array must hold at least three entries, in pull-down order.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor calculates the response of a receiver from the measurement of a known source.", _
                                     "All of the inputs and outputs are complex frequency-domain spectra. " & _
                                     "The default frequency list is determined from the complex spectrum measured by the receiver.", _
                                     "You can also use the middle pull-down menu to save the reflection coefficient and response of the source/adapter combination.", _
                                     Nothing, _
                                     "Written by Jordan Avery."}
            End Get
        End Property

        ''' <summary>
        ''' Kept in step with the final branches of getRealMatrix: selection 3 returns a .s1p
        ''' reflection, and every other selection returns a .complex spectrum.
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
                Return "Calibrate receiver with known source"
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
        ''' Validates and collects the five inputs in list order. It returns early with FatalError
        ''' set on the first failure, then cascades source, adapter and, for selections 0–2, the
        ''' receiver match.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim MyGamma_s As Complex_Number_Class.RealMatrix
            Dim MyASparams As Complex_Number_Class.RealMatrix
            Dim MyReceive As Complex_Number_Class.RealMatrix
            Dim MyReceiveGamma As Complex_Number_Class.RealMatrix
            ' Uses the standard two-port column layout: frequency, S11 (2,3), S21 (4,5), S12 (6,7)
            ' and S22 (8,9).
            Dim MySourceRef As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Dim MyReceiveRef As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            ' A column of 1.0 values that becomes the real part of the receiver network's
            ' transmission.
            Dim unity As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 1)

            For i As Integer = 1 To unity.NRows
                unity.Element(i, 1) = 1.0
            Next
            ' The source spectrum must be a .complex-style matrix with 3 columns: frequency, real
            ' part and imaginary part.
            MyGamma_s = MechValues(0).getSParams(MechanismList1)
            If MyGamma_s.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the source spectrum must be 3."
                MechanismList1.FatalError = True
                Return ToArray(MyGamma_s)
            End If
            MyASparams = MechValues(1).getSParams(MechanismList1)
            MySourceRef.Vector(1) = MechanismList1.FrequencyList
            ' The source spectrum becomes S21 of the source network.
            MySourceRef.Vector(4) = MyGamma_s.Vector(2)
            MySourceRef.Vector(5) = MyGamma_s.Vector(3)

            ' Places the source reflection coefficient in S22 of the source network. Selection 0
            ' takes it from S11 of an .s2p file, selection 1 from S22 of an .s2p file, and
            ' selection 2 from a 3-column .s1p file.
            Select Case myPullDownSelection1
                Case Is < 0, 0

                    If MyASparams.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(MyGamma_s)
                    End If

                    MySourceRef.Vector(8) = MyASparams.Vector(2)
                    MySourceRef.Vector(9) = MyASparams.Vector(3)
                Case 1
                    If MyASparams.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(MyGamma_s)
                    End If

                    MySourceRef.Vector(8) = MyASparams.Vector(8)
                    MySourceRef.Vector(9) = MyASparams.Vector(9)
                Case 2
                    If MyASparams.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return ToArray(MyGamma_s)
                    End If
                    MySourceRef.Vector(8) = MyASparams.Vector(2)
                    MySourceRef.Vector(9) = MyASparams.Vector(3)
                Case Else
                    MechanismList1.ErrorReport = "The first pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(MyGamma_s)
            End Select

            ' The same variable now holds the adapter S-parameters. The source-gamma values are
            ' already copied into MySourceRef, so reusing the variable loses nothing.
            MyASparams = MechValues(2).getSParams(MechanismList1)
            If MyASparams.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return ToArray(MyGamma_s)
            End If
            ' Selection 1 swaps the adapter's port order before cascading, so the source connects
            ' to what was port 2.
            Select Case myPullDownSelection3
                Case 1
                    MyASparams.ReversePorts()
                Case -1, 0
                Case Else
                    MechanismList1.ErrorReport = "The third pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(MyGamma_s)
            End Select

            MyReceive = MechValues(3).getSParams(MechanismList1)
            If MyReceive.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the receiver spectrum must be 3."
                MechanismList1.FatalError = True
                Return ToArray(MyGamma_s)
            End If

            MyReceiveGamma = MechValues(4).getSParams(MechanismList1)
            ' The receiver is modelled as a two-port with unit transmission and its reflection
            ' coefficient in S11.
            MyReceiveRef.Vector(1) = MechanismList1.FrequencyList
            MyReceiveRef.Vector(4) = unity

            ' Fills S11 of the receiver network from the chosen file layout. Selections 3 and 4
            ' skip the receiver gamma, because the receiver is not added to the cascade for them.
            Select Case myPullDownSelection2
                Case Is < 0, 0
                    If MyReceiveGamma.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(MyReceive)
                    End If
                    MyReceiveRef.Vector(2) = MyReceiveGamma.Vector(2)
                    MyReceiveRef.Vector(3) = MyReceiveGamma.Vector(3)
                Case 1
                    If MyReceiveGamma.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(MyReceive)
                    End If

                    MyReceiveRef.Vector(2) = MyReceiveGamma.Vector(8)
                    MyReceiveRef.Vector(3) = MyReceiveGamma.Vector(9)
                Case 2
                    If MyReceiveGamma.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return ToArray(MyReceive)
                    End If
                    MyReceiveRef.Vector(2) = MyReceiveGamma.Vector(2)
                    MyReceiveRef.Vector(3) = MyReceiveGamma.Vector(3)
                Case 3
                Case 4
                Case Else
                    MechanismList1.ErrorReport = "The second pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(MyGamma_s)
            End Select
            ' The cascade starts from a 9-column .s2p matrix set up by InitializeAsSParams on the
            ' frequency list. The source and then the adapter are cascaded onto it, in that order.
            Dim SourceAdapterAndReceiver As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SourceAdapterAndReceiver.InitializeAsSParams()
            SourceAdapterAndReceiver.Vector(1) = MechanismList1.FrequencyList
            SourceAdapterAndReceiver = SourceAdapterAndReceiver.CascadeSParameters(MySourceRef)
            SourceAdapterAndReceiver = SourceAdapterAndReceiver.CascadeSParameters(MyASparams)

            ' Only selections 0–2 add the receiver match. Selections 3 and 4 keep the
            ' source-plus-adapter network for the returns below.
            If myPullDownSelection2 < 3 Then SourceAdapterAndReceiver = SourceAdapterAndReceiver.CascadeSParameters(MyReceiveRef)
            If myPullDownSelection2 < 3 Then
                Dim tempResult As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
                If myPullDownSelection2 = 3 Then tempResult.DataType = ".s1p"
                tempResult.Vector(1) = MechanismList1.FrequencyList
                ' For each frequency, divides the receiver's measured complex spectrum by the
                ' cascaded S21. For example, a measured value of 1+1j over a cascaded S21 of 2+0j
                ' gives 0.5+0.5j.
                For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                    Dim gammasource As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(SourceAdapterAndReceiver.Element(i, 4), SourceAdapterAndReceiver.Element(i, 5))
                    Dim gammareceiver As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(MyReceive.Element(i, 2), MyReceive.Element(i, 3))
                    Dim gammaSourceOverReceiver As New Complex_Number_Class.Complex(0.0, 0.0)

                    ' A zero transmission writes ErrorReport without setting FatalError and stores
                    ' 1.0 for that frequency, so the loop finishes every row.
                    If gammasource.Re = 0.0 And gammasource.Im = 0.0 Then
                        MechanismList1.ErrorReport = "The signal from the source at " & MechanismList1.FrequencyList.Element(i, 1).ToString & " GHz is zero."
                        gammaSourceOverReceiver = 1.0
                    Else
                        gammaSourceOverReceiver = gammareceiver / gammasource
                    End If
                    tempResult.Element(i, 2) = gammaSourceOverReceiver.Re
                    tempResult.Element(i, 3) = gammaSourceOverReceiver.Im
                Next
                Return ToArray(tempResult)

            Else
                ' Selection 3 returns S22 of the source-plus-adapter cascade as a .s1p reflection.
                ' Selection 4 returns its S21 as a .complex spectrum.
                If (myPullDownSelection2 = 3) Then
                    Dim tempResult As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".s1p")
                    tempResult.Vector(1) = MechanismList1.FrequencyList
                    tempResult.Vector(2) = SourceAdapterAndReceiver.Vector(8)
                    tempResult.Vector(3) = SourceAdapterAndReceiver.Vector(9)
                    Return ToArray(tempResult)
                Else
                    Dim tempResult As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
                    tempResult.Vector(1) = MechanismList1.FrequencyList
                    tempResult.Vector(2) = SourceAdapterAndReceiver.Vector(4)
                    tempResult.Vector(3) = SourceAdapterAndReceiver.Vector(5)
                    Return ToArray(tempResult)
                End If
            End If

        End Function


    End Class
    <Serializable()> _
    Partial Public Class Post_SourceCalibratesReceiver_withAutoCor
        Implements ICloneable
        ''' <summary>
        ''' These fields mirror the selections and text box contents of the simpler calibration
        ''' class.
        ''' </summary>
        Dim myPullDownSelection1 As Int32 = -1
        Dim myPullDownSelection2 As Int32 = -1
        Dim myPullDownSelection3 As Int32 = -1
        Dim myTextBoxContents As String = ""

        ''' <summary>
        ''' Makes a deep copy by round-tripping the object through an in-memory binary
        ''' serialization. This depends on the Serializable attribute on the class.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As New MemoryStream()
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ' The stream must be rewound to its start before Deserialize can read back what was
            ' just written.
            ms.Seek(0, SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean 'true if the custom object wants to take all possible values at once
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String 'for all multiple measurements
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
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property


        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Extends the five-input list with autocorrelator pulses, multipliers, rate, photocurrent
        ''' and swept-sine inputs. The entry text states the negative-value conventions that select
        ''' which swept-sine and normalization paths are used.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Complex photodiode spectrum (.complex,.meas)", _
                                     "Reflection coefficient of the photodiode (.s1p,.s2p,.meas)", _
                                     "Scattering parameters of the adapter between photodiode and scope (.s2p,.meas)", _
                                     "Complex spectrum measured by the scope (.complex,.meas)", _
                                     "Reflection coefficient of the scope (.s1p,.s2p,.meas)", _
                                     "Complex spectrum of the laser pulses from autocorrelator (.complex,.meas)", _
                                     "Phase-response distribution multiplier (.parameter, nominal value=0)", _
                                     "Time-scale multiplier (.parameter, nominal value = 1)", _
                                     "Laser repetition rate (.parameter)", _
                                     "Photocurrent (.parameter)", _
                                     "Complex swept-sine spectrum (.complex,.meas)", _
                                     "Lowest frequency to apply swept-sine calibration (.parameter)", _
                                     "Highest frequency to apply swept-sine calibration (set < 0 to ignore swept sine data, .parameter)", _
                                     "Normalize photodiode response with scope DC calibration at this frequency (.parameter, set < 0 to use photocurrent to normalize photodiode response)"}
            End Get
        End Property

        ''' <summary>
        ''' Adds .parameter to the accepted extensions for the scalar inputs in the name list.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".complex", ".meas", ".s1p", ".s2p", _
                                     ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive", ".parameter"}
            End Get
        End Property
        ''' <summary>
        ''' Index 3 in this name list is the spectrum measured by the scope, which supplies the
        ''' default frequency list.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

    End Class
End Module
