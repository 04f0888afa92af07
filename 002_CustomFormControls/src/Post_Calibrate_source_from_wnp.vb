' Post-processor that builds a one-port wave file (.w1p) for a source from three inputs: a
' multi-port wave measurement, a reflection-coefficient (gamma) file and a two-port adapter. The
' descriptive properties supply input names, extensions, pull-down lists and text, and
' getRealMatrix does the computation. The three pull-down choices must arrive through
' setPullDownSelections before getRealMatrix runs; until then each stays -1, which getRealMatrix
' treats as port 1. getRealMatrix reads the inputs from MechValues in getNameList order and checks
' their data types and the chosen ports. For each frequency row it de-embeds the adapter and
' combines the result with gamma. A failure sets ErrorReport and FatalError on the passed
' MechanismList and returns the measurement matrix in place of a result.
Partial Public Module PostProcessorModule
    <Serializable()> _
  Public Class Post_Calibrate_source_from_wnp
        Implements ICloneable

        ''' <summary>
        ''' Shallow copy; the fields are Integers and a String, so setting selections on the copy
        ''' leaves the original's fields as they were.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Return Me.MemberwiseClone()

        End Function

        ''' <summary>
        ''' Zero-based indexes into getPullDownList1, 2 and 3: the HPR port in the measurement, the
        ''' VNA drive port, and the port of the gamma file to read; -1 means nothing chosen yet.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String

        Public Sub New()

            ' With -1, getRealMatrix's +1 gives 0, which its clamp raises to port 1.
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
            myTextBoxContents = ""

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
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Input labels in the order getRealMatrix reads MechValues: index 0 the wave measurement,
        ''' 1 the gamma file, 2 the adapter.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim myStringArray(2) As String
                myStringArray(0) = "Comb-generator measurement (.wnp)"
                myStringArray(1) = "Comb-generator reflection coefficient gamma (.snp)"
                myStringArray(2) = "Adapter S-params [P1=VNA, P2=HPR] (.s2p)"
                getNameList = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Extensions offered for picking inputs; getRealMatrix still checks each input's DataType,
        ''' so a file accepted here can still be rejected there.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(9) As String
                myStringArray(0) = ".w2p"
                myStringArray(1) = ".meas"
                myStringArray(2) = ".meas_archive"
                myStringArray(3) = ".w3p"
                myStringArray(4) = ".w4p"
                myStringArray(5) = ".s2p"
                myStringArray(6) = ".s3p"
                myStringArray(7) = ".s4p"
                myStringArray(8) = ".w1p"
                myStringArray(9) = ".s1p"
                SetFileExtensions = myStringArray
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                'The frequency list is for the first S-param file
                setFrequencyList = 0
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myStringArray(3) As String
                myStringArray(0) = "HPR connected to port 1"
                myStringArray(1) = "HPR connected to port 2"
                myStringArray(2) = "HPR connected to port 3"
                myStringArray(3) = "HPR connected to port 4"
                getPullDownList1 = myStringArray
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myStringArray(3) As String
                myStringArray(0) = "VNA drive set to port 1"
                myStringArray(1) = "VNA drive set to port 2"
                myStringArray(2) = "VNA drive set to port 3"
                myStringArray(3) = "VNA drive set to port 4"
                getPullDownList2 = myStringArray
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim myStringArray(3) As String
                myStringArray(0) = "HPR gamma from .snp port 1"
                myStringArray(1) = "HPR gamma from .snp port 2"
                myStringArray(2) = "HPR gamma from .snp port 3"
                myStringArray(3) = "HPR gamma from .snp port 4"
                getPullDownList3 = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Needs at least three entries; values are stored as given, and range checks against real
        ''' port counts happen only in getRealMatrix.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myStringArray(4) As String
                myStringArray(0) = "This post processor extracts a .w1p file characterizing a source or HPR from a .wnp file measurement of the source and a .snp file with the gamma of the source. This is useful when measuring a Harmonic Phase Reference with drive off or set to some other port."
                myStringArray(1) = Nothing
                myStringArray(2) = "The default frequency list is determined from the first input to the post processor."
                myStringArray(3) = Nothing
                myStringArray(4) = "Written by Sam Porter."
                getDescription = myStringArray
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".w1p"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String = "Calibrate source (HPR) from .wnp measurement."
                getTitle = myTitle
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
        ''' Returns the new .w1p matrix through ToArray: column 1 is the measurement's frequency
        ''' column, and columns 4 and 5 hold the real and imaginary parts computed per row; this
        ''' method does not write columns 2 and 3.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim MeasurementMatrix, GammaMatrix, AdapterSParameters As Complex_Number_Class.RealMatrix
            Dim CalibratedSourceWaveParameter As Complex_Number_Class.RealMatrix
            Dim PortCount, SourcePort, LoadPort, VectorStartPosition As Integer 'User input port number calculated so paraemter counting parameter starts at zero.
            Dim GammaPortCount As Integer
            Dim ReturnLoadPort As Integer
            Dim VectorReturnLoadStartPosition As Integer


            MeasurementMatrix = MechValues(0).getSParams(MechanismList1)

            GammaMatrix = MechValues(1).getSParams(MechanismList1)

            AdapterSParameters = MechValues(2).getSParams(MechanismList1)

            ' The accepted wave types include .w1p, which SetFileExtensions does not list.
            If MeasurementMatrix.DataType <> ".w1p" And MeasurementMatrix.DataType <> ".w2p" And MeasurementMatrix.DataType <> ".w3p" And MeasurementMatrix.DataType <> ".w4p" Then
                MechanismList1.ErrorReport = "The wave-parameter input was not a .w1p, .w2p, .w3p or a .w4p wave file."
                MechanismList1.FatalError = True
                Return ToArray(MeasurementMatrix)
            End If

            If GammaMatrix.DataType <> ".s1p" And GammaMatrix.DataType <> ".s2p" And GammaMatrix.DataType <> ".s3p" And GammaMatrix.DataType <> ".s4p" Then
                MechanismList1.ErrorReport = "The gamma was not a .s1p, .s2p, .s3p or a .s4p wave file."
                MechanismList1.FatalError = True
                Return ToArray(MeasurementMatrix)
            End If

            ' A wrong adapter type is not fatal: the message stays in ErrorReport and processing
            ' goes on with a new nine-column .s2p matrix that shares the measurement's frequency
            ' column and is set up by InitializeAsSParams.
            If AdapterSParameters.DataType <> ".s2p" Then
                MechanismList1.ErrorReport = "The adapter was not an .s2p file. It will be ignored."
                AdapterSParameters = New Complex_Number_Class.RealMatrix(MeasurementMatrix.NRows, 9, ".s2p")
                AdapterSParameters.Vector(1) = MeasurementMatrix.Vector(1)
                AdapterSParameters.InitializeAsSParams()
            End If

            ' Five columns: frequency in column 1 plus four data columns.
            CalibratedSourceWaveParameter = New Complex_Number_Class.RealMatrix(MeasurementMatrix.NRows, 5, "")
            CalibratedSourceWaveParameter.DataType = ".w1p"

            PortCount = MeasurementMatrix.NPorts
            ' Pull-down indexes are zero-based; +1 turns them into port numbers, and the clamps
            ' below map the unset -1 to port 1.
            LoadPort = myPullDownSelection1 + 1
            SourcePort = myPullDownSelection2 + 1

            If LoadPort < 1 Then LoadPort = 1
            If SourcePort < 1 Then SourcePort = 1

            ' Both ports are checked against the measurement's own port count, so for example HPR
            ' port 3 on a .w2p input is fatal.
            If PortCount = 0 Or LoadPort > PortCount Or SourcePort > PortCount Then
                MechanismList1.ErrorReport = "Invalid port selection."
                MechanismList1.FatalError = True
                Return ToArray(MeasurementMatrix)
            End If

            ' A drive port equal to the HPR port only warns, and only while InitializeFlag is set;
            ' the run continues.
            If SourcePort = LoadPort And MechanismList1.InitializeFlag = True Then
                MechanismList1.ErrorReport = "Warning: Source port set to HPR port."
            End If

            ' After the frequency column each port takes four columns (two complex values), and
            ' each drive-port block covers 4*PortCount columns. Example: PortCount 2, HPR port 2,
            ' drive port 1 gives 2 + 4 + 0 = 6; HPR port 1 with drive port 2 gives 2 + 0 + 8 = 10.
            VectorStartPosition = 2 + (LoadPort - 1) * 4 + (SourcePort - 1) * 4 * PortCount
            GammaPortCount = GammaMatrix.NPorts
            ' Same zero-based conversion and clamp as above, but checked against the gamma file's
            ' own port count.
            ReturnLoadPort = myPullDownSelection3 + 1

            If ReturnLoadPort < 1 Then ReturnLoadPort = 1

            If GammaPortCount = 0 Or ReturnLoadPort > GammaPortCount Then
                MechanismList1.ErrorReport = "Invalid port selection."
                MechanismList1.FatalError = True
                Return ToArray(MeasurementMatrix)
            End If

            ' First column of the diagonal entry (R,R) of the gamma file's N-by-N matrix, at two
            ' columns per complex entry: 2 + 2*(R-1)*(N+1). Example: N 2, R 2 gives 2 + 2 + 4 = 8,
            ' so columns 8 and 9 of a nine-column .s2p row.
            VectorReturnLoadStartPosition = 2 + 2 * (ReturnLoadPort - 1) + 2 * (ReturnLoadPort - 1) * GammaPortCount


            ' Copies the frequency column; the loop then indexes the gamma and adapter matrices
            ' with the measurement's row numbers, so their rows must line up.
            CalibratedSourceWaveParameter.Vector(1) = MeasurementMatrix.Vector(1)

            For RowCount = 1 To MeasurementMatrix.NRows
                Dim AdapterSParameterOneRow As Complex_Number_Class.ComplexMatrix
                ' Turns this row's adapter S-matrix into a transfer matrix so it can be inverted
                ' and applied to a wave vector.
                AdapterSParameterOneRow = Complex_Number_Class.modComplexFunctions.TFromS(AdapterSParameters.SMatrix(RowCount))
                ' The selected block's first complex value (columns start, start+1) is read as a1,
                ' and its second (start+2, start+3) as b2.
                Dim Measurement_Port_a1 As New Complex_Number_Class.Complex(MeasurementMatrix.Element(RowCount, VectorStartPosition), MeasurementMatrix.Element(RowCount, VectorStartPosition + 1))
                Dim Measurement_Port_b2 As New Complex_Number_Class.Complex(MeasurementMatrix.Element(RowCount, VectorStartPosition + 2), MeasurementMatrix.Element(RowCount, VectorStartPosition + 3))
                ' Stacked as [b2; a1], the order the inverse transfer matrix expects below.
                Dim myMeasurementMatrix As New Complex_Number_Class.ComplexMatrix(2, 1)
                myMeasurementMatrix.Element(1, 1) = Measurement_Port_b2
                myMeasurementMatrix.Element(2, 1) = Measurement_Port_a1

                Dim Source_Port_a3_Port_a1 As New Complex_Number_Class.ComplexMatrix(2, 1)
                ' Inverse adapter T times the measured vector; element 1 of the product is read as
                ' a1 and element 2 as a3.
                Source_Port_a3_Port_a1 = AdapterSParameterOneRow ^ -1 * myMeasurementMatrix

                Dim Source_Port_a3 As Complex_Number_Class.Complex
                Dim Source_Port_a1 As Complex_Number_Class.Complex
                Source_Port_a3 = Source_Port_a3_Port_a1.Element(2, 1)
                Source_Port_a1 = Source_Port_a3_Port_a1.Element(1, 1)
                ' This row's gamma for the chosen port, from the column pair found before the
                ' loop.
                Dim GammaElement As New Complex_Number_Class.Complex(GammaMatrix.Element(RowCount, VectorReturnLoadStartPosition), GammaMatrix.Element(RowCount, VectorReturnLoadStartPosition + 1))

                Dim CalibratedSourceWaveParameterElement As Complex_Number_Class.Complex
                ' Result = a1 - a3 * gamma; its real and imaginary parts become columns 4 and 5 of
                ' the output row.
                CalibratedSourceWaveParameterElement = Source_Port_a1 - Source_Port_a3 * GammaElement
                CalibratedSourceWaveParameter.Element(RowCount, 4) = CalibratedSourceWaveParameterElement.Re
                CalibratedSourceWaveParameter.Element(RowCount, 5) = CalibratedSourceWaveParameterElement.Im

            Next

            Return ToArray(CalibratedSourceWaveParameter)

        End Function

    End Class
End Module
