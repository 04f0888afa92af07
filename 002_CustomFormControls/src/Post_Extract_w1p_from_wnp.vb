' Post-processor that pulls the one-port wave data for a single HPR port out of a multi-port wave
' measurement (.w2p, .w3p or .w4p) and returns it as a .w1p matrix. The first two pull-downs
' choose the HPR port and the drive port. They must be set through setPullDownSelections before
' getRealMatrix runs, and unset (-1) values become port 1. getRealMatrix checks the data type and
' the ports and reports failures through ErrorReport and FatalError on the MechanismList. It then
' copies the frequency column and the selected block's four columns into a new five-column matrix.
Partial Public Module PostProcessorModule
    <Serializable()> _
  Public Class Post_Extract_w1p_from_wnp
        Implements ICloneable

        ''' <summary>
        ''' Shallow copy; reassigning the copy's fields leaves the original unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Return Me.MemberwiseClone()

        End Function

        ''' <summary>
        ''' Zero-based pull-down indexes for getRealMatrix: first the HPR port, then the drive port;
        ''' -1 until setPullDownSelections runs.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String

        Public Sub New()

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
        ''' Single input, read by getRealMatrix as MechValues(0).
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim myStringArray(0) As String
                myStringArray(0) = "Comb-generator measurement (.wnp)"
                getNameList = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Extensions offered for picking the input; getRealMatrix also rejects anything whose
        ''' DataType is not .w2p, .w3p or .w4p.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(4) As String
                myStringArray(0) = ".w2p"
                myStringArray(1) = ".meas"
                myStringArray(2) = ".meas_archive"
                myStringArray(3) = ".w3p"
                myStringArray(4) = ".w4p"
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
                myStringArray(0) = "Source drive on port 1"
                myStringArray(1) = "Source drive on port 2"
                myStringArray(2) = "Source drive on port 3"
                myStringArray(3) = "Source drive on port 4"
                getPullDownList2 = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing, so this processor offers two pull-downs.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                getPullDownList3 = Nothing
            End Get
        End Property
        ''' <summary>
        ''' Needs at least three entries even though only two pull-downs are listed.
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
                myStringArray(0) = "This post processor extracts a .w1p file from a .wnp file. This is useful when measuring a Harmonic Phase Reference with drive on some other port."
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
                Dim myTitle As String = "Extract .w1p file from HPR .wnp measurement."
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
        ''' Returns ToArray of the result: column 1 frequency, columns 2-5 the four values of the
        ''' selected HPR/drive block in their original order.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim myRealMatrix, myReturnRealMatrix As Complex_Number_Class.RealMatrix
            Dim PortCount, SourcePort, LoadPort, VectorStartPosition As Integer 'User input port number calculated so paraemter counting parameter starts at zero.

            myRealMatrix = MechValues(0).getSParams(MechanismList1)

            ' .w1p input is refused here, while Post_Calibrate_source_from_wnp accepts it.
            If myRealMatrix.DataType <> ".w2p" And myRealMatrix.DataType <> ".w3p" And myRealMatrix.DataType <> ".w4p" Then
                MechanismList1.ErrorReport = "The input was not a .w2p, .w3p or a .w4p wave file."
                MechanismList1.FatalError = True
                Return ToArray(myRealMatrix)
            End If

            myReturnRealMatrix = New Complex_Number_Class.RealMatrix(myRealMatrix.NRows, 5, "")
            myReturnRealMatrix.DataType = ".w1p"

            PortCount = myRealMatrix.NPorts
            ' +1 converts the zero-based indexes to port numbers; the clamps below map the unset
            ' -1 to port 1.
            LoadPort = myPullDownSelection1 + 1
            SourcePort = myPullDownSelection2 + 1

            If LoadPort < 1 Then LoadPort = 1
            If SourcePort < 1 Then SourcePort = 1

            ' A port beyond the measurement's port count is fatal, for example port 4 on a .w3p
            ' input.
            If PortCount = 0 Or LoadPort > PortCount Or SourcePort > PortCount Then
                MechanismList1.ErrorReport = "Invalid port selection."
                MechanismList1.FatalError = True
                Return ToArray(myRealMatrix)
            End If

            ' Four columns per port and 4*PortCount per drive-port block, after the frequency
            ' column. Example: PortCount 3, HPR port 2, drive port 3 gives 2 + 4 + 24 = 30, so
            ' columns 30 to 33 are copied.
            VectorStartPosition = 2 + (LoadPort - 1) * 4 + (SourcePort - 1) * 4 * PortCount

            myReturnRealMatrix.Vector(1) = myRealMatrix.Vector(1)

            ' Copies the selected block for each frequency row without changing any value.
            For RowCount = 1 To myRealMatrix.NRows
                myReturnRealMatrix.Element(RowCount, 2) = myRealMatrix.Element(RowCount, VectorStartPosition)
                myReturnRealMatrix.Element(RowCount, 3) = myRealMatrix.Element(RowCount, VectorStartPosition + 1)
                myReturnRealMatrix.Element(RowCount, 4) = myRealMatrix.Element(RowCount, VectorStartPosition + 2)
                myReturnRealMatrix.Element(RowCount, 5) = myRealMatrix.Element(RowCount, VectorStartPosition + 3)
            Next

            Return ToArray(myReturnRealMatrix)

        End Function

    End Class
End Module
