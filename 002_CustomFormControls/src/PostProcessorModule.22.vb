' Corrects a measured power response for mismatch and loss between a source, an adapter and a
' receiver, and describes the options of a companion post processor that cascades an adapter onto
' a source or receiver. getRealMatrix reads six inputs from MechValues and checks the column count
' of each one. It turns them into three two-port S-parameter matrices for the source, the adapter
' and the receiver. It cascades these in that order and divides the square root of the photodiode
' response by the cascade's S21 at each frequency. The pull-down selections, stored as fields,
' choose which gamma columns are read and whether the adapter ports are swapped. The second class
' only exposes the menu texts, file extensions and result type that go with those selections, plus
' a deep Clone.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports Complex_Number_Class
Imports Agilent.SA.Vsa
Imports System.Xml.Serialization
Imports System.Math
Imports CustomFormControls.CustomFormControls



Partial Public Module PostProcessorModule


    Partial Public Class Post_HeterodyneMismatchCorrection
        Implements ICloneable

        ''' <summary>
        ''' Returns a .power matrix with frequency in column 1 and the corrected power ratio in
        ''' column 2. On any bad input it stores a message in MechanismList1.ErrorReport, sets
        ''' FatalError and returns one of the input matrices as it is. Every new matrix has as many
        ''' rows as MechanismList1.FrequencyList, and the element loops index the inputs by that
        ''' same row number.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim S11SourceRealMatrix As RealMatrix
            Dim S22SourceRealMatrix As RealMatrix
            Dim S11ReceiverRealMatrix As RealMatrix
            Dim S22ReceiverRealMatrix As RealMatrix
            Dim ReceiverGammaRealMatrix As RealMatrix
            Dim PowerMeterEfficiencyRealMatrix As RealMatrix
            Dim PhotoDiodePowerResponse As RealMatrix
            Dim DeEmbeded2PortS As RealMatrix
            Dim CorrectedPowerResponse As RealMatrix
            Dim AlteredReceiverS As RealMatrix
            Dim OneVector As RealMatrix
            Dim i As Integer

            ' The source becomes a two-port whose column 1 is frequency and column 4 is 1. Columns
            ' 8 and 9 hold the source gamma, so the cascade below sees the source reflection at
            ' its output port.
            S22SourceRealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            AlteredReceiverS = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            OneVector = New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            ' Column of ones copied into column 4 of the source two-port, so the source passes the
            ' signal with unit transmission.
            For i = 1 To OneVector.NRows
                OneVector.Element(i, 1) = 1
            Next i

            ' MechValues(0) supplies the source gamma, either as a 9-column .s2p or a 3-column
            ' .s1p.
            S11SourceRealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            S22SourceRealMatrix.Vector(1) = MechanismList1.FrequencyList
            S22SourceRealMatrix.Vector(4) = OneVector

            ' Selections 0 and 2 take the gamma from columns 2 and 3 (S11 of an .s2p, or the only
            ' reflection of an .s1p). Selection 1 takes it from columns 8 and 9 (S22). Each case
            ' first checks that the column count fits its file type.
            Select Case myPullDownSelection1
                Case 0
                    If S11SourceRealMatrix.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(S11SourceRealMatrix)
                    End If
                    S22SourceRealMatrix.Vector(8) = S11SourceRealMatrix.Vector(2)
                    S22SourceRealMatrix.Vector(9) = S11SourceRealMatrix.Vector(3)
                Case 1
                    If S11SourceRealMatrix.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return ToArray(S11SourceRealMatrix)
                    End If
                    S22SourceRealMatrix.Vector(8) = S11SourceRealMatrix.Vector(8)
                    S22SourceRealMatrix.Vector(9) = S11SourceRealMatrix.Vector(9)
                Case 2
                    If S11SourceRealMatrix.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the source gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return ToArray(S11SourceRealMatrix)
                    End If
                    S22SourceRealMatrix.Vector(8) = S11SourceRealMatrix.Vector(2)
                    S22SourceRealMatrix.Vector(9) = S11SourceRealMatrix.Vector(3)
                ' Any other value, including the field's unset state, stops processing.
                Case Else
                    MechanismList1.ErrorReport = "The first pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(S11SourceRealMatrix)
            End Select

            ' MechValues(1) is the adapter's full 9-column S-parameter set.
            S11ReceiverRealMatrix = CType(MechValues(1).getSParams(MechanismList1), RealMatrix)

            If S11ReceiverRealMatrix.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return ToArray(S11SourceRealMatrix)
            End If

            ' Selection 1 swaps the adapter's ports before cascading. Selections 0 and -1 leave
            ' them as read, and any other value is fatal.
            Select Case myPullDownSelection3
                Case 1
                    S11ReceiverRealMatrix.ReversePorts()
                Case -1
                Case 0
                Case Else
                    MechanismList1.ErrorReport = "The third pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return ToArray(S11SourceRealMatrix)
            End Select

            ' MechValues(2) is the photodiode's power-normalized response, read as frequency plus
            ' a complex value in columns 2 and 3.
            PhotoDiodePowerResponse = CType(MechValues(2).getSParams(MechanismList1), RealMatrix)

            If PhotoDiodePowerResponse.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the power-normalized resonse of the photodiode must be 3."
                MechanismList1.FatalError = True
                Return ToArray(S11SourceRealMatrix)
            End If

            ' MechValues(4) is read before MechValues(3). It is the power-meter efficiency, with
            ' complex values in columns 2 and 3.
            PowerMeterEfficiencyRealMatrix = CType(MechValues(4).getSParams(MechanismList1), RealMatrix)
            If PowerMeterEfficiencyRealMatrix.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the power-meter efficiency must be 3."
                MechanismList1.FatalError = True
                Return ToArray(S11SourceRealMatrix)
            End If

            ' MechValues(3) supplies the receiver gamma written into AlteredReceiverS, and
            ' MechValues(5) the gamma used in the mismatch term. The column count of MechValues(3)
            ' is checked in the selection below, after the loop.
            S22ReceiverRealMatrix = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)
            ReceiverGammaRealMatrix = CType(MechValues(5).getSParams(MechanismList1), RealMatrix)

            AlteredReceiverS.Vector(1) = MechanismList1.FrequencyList

            Dim s21hetsq, Gg As Complex

            ' For each frequency, builds the receiver transmission magnitude from the efficiency
            ' and the receiver's mismatch loss. The result goes in column 4 (S21 real part).
            For i = 1 To AlteredReceiverS.NRows
                s21hetsq = modComplexFunctions.toComplex(PowerMeterEfficiencyRealMatrix.Element(i, 2), PowerMeterEfficiencyRealMatrix.Element(i, 3))
                Gg = modComplexFunctions.toComplex(ReceiverGammaRealMatrix.Element(i, 2), ReceiverGammaRealMatrix.Element(i, 3))
                ' Selection 2 of 1 takes the gamma from the S22 columns 8 and 9 instead of columns
                ' 2 and 3.
                If myPullDownSelection2 = 1 Then
                   Gg = modComplexFunctions.toComplex(ReceiverGammaRealMatrix.Element(i, 8), ReceiverGammaRealMatrix.Element(i, 9))
                End If
                ' Abs(Gg*Gg) equals |Gg|². With an efficiency of 0.81 and Gg = 0.3, this gives 1 -
                ' 0.09 = 0.91, then 0.81 × 0.91 = 0.7371, and the square root is about 0.8585.
                AlteredReceiverS.Element(i, 4) = Sqrt(modComplexFunctions.Abs(s21hetsq * (modComplexFunctions.toComplex(1, 0) - modComplexFunctions.Abs(Gg * Gg))))
                
            Next i

            ' Places the receiver gamma in columns 2 and 3 of AlteredReceiverS. Selections -1 and
            ' 0 use S11 of an .s2p, 1 uses S22 of an .s2p and 2 uses an .s1p. Failures here return
            ' the photodiode matrix instead of the source matrix.
            Select Case myPullDownSelection2
                   Case -1, 0
                       If S22ReceiverRealMatrix.NCols <> 9 Then
                    MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                    MechanismList1.FatalError = True
                    Return ToArray(PhotoDiodePowerResponse)
                End If
                AlteredReceiverS.Vector(2) = S22ReceiverRealMatrix.Vector(2)
                AlteredReceiverS.Vector(3) = S22ReceiverRealMatrix.Vector(3)
                   Case 1
                       If S22ReceiverRealMatrix.NCols <> 9 Then
                    MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                    MechanismList1.FatalError = True
                    Return ToArray(PhotoDiodePowerResponse)
                End If
                AlteredReceiverS.Vector(2) = S22ReceiverRealMatrix.Vector(8)
                AlteredReceiverS.Vector(3) = S22ReceiverRealMatrix.Vector(9)
            Case 2
                If S22ReceiverRealMatrix.NCols <> 3 Then
                    MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s1p file must be 3."
                    MechanismList1.FatalError = True
                    Return ToArray(PhotoDiodePowerResponse)
                End If
                AlteredReceiverS.Vector(2) = S22ReceiverRealMatrix.Vector(2)
                AlteredReceiverS.Vector(3) = S22ReceiverRealMatrix.Vector(3)
            Case Else
                MechanismList1.ErrorReport = "The second pull-down selection is not valid."
                MechanismList1.FatalError = True
                Return ToArray(S11SourceRealMatrix)
            End Select

            ' The starting matrix is set up by InitializeAsSParams and then gets the frequency
            ' column, so that the three cascades below act on it.
            DeEmbeded2PortS = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            DeEmbeded2PortS.InitializeAsSParams()
            DeEmbeded2PortS.Vector(1) = MechanismList1.FrequencyList

            ' The cascade order follows the signal path: source, then adapter, then receiver.
            ' Changing the order changes the resulting S21.
            DeEmbeded2PortS = DeEmbeded2PortS.CascadeSParameters(S22SourceRealMatrix)
            DeEmbeded2PortS = DeEmbeded2PortS.CascadeSParameters(S11ReceiverRealMatrix)
            DeEmbeded2PortS = DeEmbeded2PortS.CascadeSParameters(AlteredReceiverS)

            Dim P As Complex
            Dim absDeEmbeded2PortS21, Gh As Complex

            ' Column 3 of the result is never written in the loop.
            CorrectedPowerResponse = New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".power")
            CorrectedPowerResponse.Vector(1) = MechanismList1.FrequencyList
            ' For each frequency, the amplitude ratio P is the square root of the photodiode
            ' response divided by the cascade's complex S21. The stored value is |P|².
            For i = 1 To MechanismList1.FrequencyList.NRows
                absDeEmbeded2PortS21 = modComplexFunctions.toComplex(DeEmbeded2PortS.Element(i, 4), DeEmbeded2PortS.Element(i, 5))
                Gh = modComplexFunctions.toComplex(PhotoDiodePowerResponse.Element(i, 2), PhotoDiodePowerResponse.Element(i, 3))
                Gh = modComplexFunctions.Sqrt(Gh)
                P = modComplexFunctions.toComplex(0, 0)
                ' A zero S21 would divide by zero. Instead the message is stored without setting
                ' FatalError, and P = 1, so the stored value is 1. Only the last such frequency's
                ' message remains in ErrorReport.
                If absDeEmbeded2PortS21.Re = 0 And absDeEmbeded2PortS21.Im = 0 Then
                    MechanismList1.ErrorReport = "The signal from the source at " + MechanismList1.FrequencyList.Element(i, 1).ToString + " GHz is zero."
                    P = 1
                Else
                    P = Gh / absDeEmbeded2PortS21
                End If
                ' Worked example: a photodiode response of 0.64 gives Gh = 0.8. With S21 = 0.5, P
                ' = 1.6 and the stored value is |1.6|² = 2.56.
                CorrectedPowerResponse.Element(i, 2) = modComplexFunctions.Abs(P * P)
            Next i

            Return ToArray(CorrectedPowerResponse)

        End Function

    End Class

    <Serializable()> Partial Public Class Post_SourceReceiverAdapterAddition
        Implements ICloneable

        ''' <summary>
        ''' All three selections start at -1 and stay there until setPullDownSelections is called.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Makes a deep copy by serializing the whole object graph to memory and reading it back.
        ''' Every field reachable from the instance must be serializable, or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim myBinaryFormatter As New BinaryFormatter()
            myBinaryFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return myBinaryFormatter.Deserialize(memStream)
        End Function

        ''' <summary>
        ''' Fixed answers to the host's queries: measurements are not handled all at once, and no
        ''' multiple-measurement text or text-box prompt is given.
        ''' </summary>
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

        ''' <summary>
        ''' The text is kept but is not read anywhere in this class.
        ''' </summary>
        WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ''' <summary>
        ''' One flag per pull-down, in the order of getPullDownList1 to getPullDownList3. None of
        ''' them resets the inputs when changed.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Names the three inputs in order: spectrum, reflection coefficient, then adapter
        ''' S-parameters. Their positions match the indexes of the input array the host fills.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Dim DummyStringArray(2) As String

                DummyStringArray(0) = "Complex spectrum of the source or receiver (.complex,.meas)"
                DummyStringArray(1) = "Reflection coefficient of the source or receiver (.s1p,.s2p,.meas)"
                DummyStringArray(2) = "Scattering parameters of the adapter connected to the source or receiver (.s2p,.meas)"
                Return DummyStringArray
            End Get
        End Property

        ''' <summary>
        ''' The file types accepted for the inputs, including the archive, model and cascade forms.
        ''' </summary>
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".complex", ".meas", ".s1p", ".s2p", ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive"}
            End Get
        End Property

        ''' <summary>
        ''' Fixed values returned to the host for its frequency-list and time-list settings.
        ''' </summary>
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

        ''' <summary>
        ''' The position of each entry is the value stored in myPullDownSelection1: 0 is S11, 1 is
        ''' S22 and 2 is .s1p.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Source or receiver gamma in S11 (.s2p)", "Source or receiver gamma in S22 (.s2p)", "Source or receiver gamma in .s1p file"}
            End Get
        End Property

        ''' <summary>
        ''' Position 0 selects an .s1p result and position 1 a .complex result; see
        ''' getResultExtension.
        ''' </summary>
        ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Return gamma of source or receiver and adapter in .s1p file", "Return spectral response of source or receiver and adapter in .complex file"}
            End Get
        End Property

        ''' <summary>
        ''' Four entries, indexed 0 to 3, stored in myPullDownSelection3.
        ''' </summary>
        ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Source or receiver on adapter port 1", "Source or receiver on adapter port 2 (reversed)", "Source or receiver on adapter port 1 and de-embed adapter", "Source or receiver on adapter port 2 (reversed) and de-embed adapter"}
            End Get
        End Property

        ''' <summary>
        ''' Reads exactly elements 0, 1 and 2, so the array must have at least three entries or an
        ''' index error is thrown.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ''' <summary>
        ''' Help text shown to the user. The Nothing entry splits the explanation from the closing
        ''' line.
        ''' </summary>
        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor cascades an adapter onto the response of a source or receiver from the measurement of a known source.",
                                     "All of the inputs and outputs are complex frequency-domain spectra. The default frequency list is determined from the complex spectrum of the source or receiver.",
                                     "You can also use the middle pull-down menu to save the reflection coefficient and response of the source or reciever and adapter combination.",
                                     "The right-most pull-down menu is used to control embedding and de-embedding of the adapter. The default selection adds the adapter to the source.",
                                     "When you are de-embedding an adapter from the measurement of the source or reciever with the adapter, the responce and reflection coeffiecient of " +
                                     "the source or reciever you enter into the menu will be the response and reflection coefficient of the adapter connected to the source or reciever.", Nothing, "Written by Jordan Avery."}
            End Get
        End Property

        ''' <summary>
        ''' Only selection 0 gives .s1p. Every other value, including the initial -1, gives
        ''' .complex.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Select Case myPullDownSelection2
                    Case 0
                        Return ".s1p"
                    Case Else
                        Return ".complex"
                End Select
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Cascade adapter on source or receiver"
            End Get
        End Property

        ''' <summary>
        ''' No condition locations or condition names are supplied, so both return Nothing.
        ''' </summary>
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

End Module
