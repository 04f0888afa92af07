Partial Public Module PostProcessorModule
    <Serializable()> _
  Public Class Post_ConvertToErrorBox
        Implements ICloneable
        ''' <summary>
        ''' Shallow copy; the copy's fields can be reassigned without affecting the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Return Me.MemberwiseClone()

        End Function

        ''' <summary>
        ''' getRealMatrix reads only the first selection: 0 picks the port 1 error box, and any
        ''' other value picks port 2.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String

        Public Sub New()

            ' Left at -1, the selection falls into getRealMatrix's port 2 branch, not port 1.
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
                myStringArray(0) = "Solution matrix for two-port calibration (.s4p)"
                getNameList = myStringArray
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim myStringArray(2) As String
                myStringArray(0) = ".s4p"
                myStringArray(1) = ".meas"
                myStringArray(2) = ".meas_archive"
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
        ''' <summary>
        ''' Index 0 selects the port 1 branch of getRealMatrix; index 1, like any value other than
        ''' 0, selects the port 2 branch.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myStringArray(1) As String
                myStringArray(0) = "Convert port 1 error box"
                myStringArray(1) = "Convert port 2 error box"
                getPullDownList1 = myStringArray
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                getPullDownList2 = Nothing
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                getPullDownList3 = Nothing
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myStringArray(2) As String
                myStringArray(0) = "This post processor extracts the 2x2 error boxes from a 4x4 error box describing a 2-port VNA calibration. " & _
                        "The second error box is already reversed so that port 1 of both error boxes point toward the VNA. " & _
                        "The default frequency list is determined from the first input to the post processor."
                myStringArray(1) = Nothing
                myStringArray(2) = "Written by Sam Porter."
                getDescription = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Output is two-port even though the input is four-port.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Get error box."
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
        ''' Returns ToArray of a nine-column .s2p matrix: column 1 frequency, then four complex
        ''' entries as real/imaginary column pairs.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            'getRealMatrix not currently affected by multiple input... does not impact multiple measurement post_processing.

            Dim mySParams, mySParams2 As Complex_Number_Class.RealMatrix

            mySParams = MechValues(0).getSParams(MechanismList1)
            ' 33 columns means frequency plus 16 complex entries in real/imaginary pairs, a 4x4
            ' matrix; any other count is fatal and the input is returned as the result.
            If mySParams.NCols <> 33 Then
                MechanismList1.ErrorReport = "The input was not a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
                Return ToArray(mySParams)
            End If

            mySParams2 = New Complex_Number_Class.RealMatrix(mySParams.NRows, 9, "")
            mySParams2.DataType = ".s2p"
            mySParams2.Vector(1) = mySParams.Vector(1)

            ' Column pair 2k, 2k+1 holds zero-based complex entry k-1 of the 16, so each branch
            ' picks four entries out of the 4x4 matrix.
            For rowcount = 1 To mySParams.NRows

                ' Port 1: entries 0, 8, 2, 10 (column pairs starting at 2, 18, 6, 22) fill the
                ' four output entries in order.
                If myPullDownSelection1 = 0 Then
                    mySParams2.Element(rowcount, 2) = mySParams.Element(rowcount, 2)
                    mySParams2.Element(rowcount, 3) = mySParams.Element(rowcount, 3)
                    mySParams2.Element(rowcount, 4) = mySParams.Element(rowcount, 18)
                    mySParams2.Element(rowcount, 5) = mySParams.Element(rowcount, 19)

                    mySParams2.Element(rowcount, 6) = mySParams.Element(rowcount, 6)
                    mySParams2.Element(rowcount, 7) = mySParams.Element(rowcount, 7)
                    mySParams2.Element(rowcount, 8) = mySParams.Element(rowcount, 22)
                    mySParams2.Element(rowcount, 9) = mySParams.Element(rowcount, 23)
                Else 'port 2
                    ' Port 2: entries 15, 7, 13, 5 (column pairs starting at 32, 16, 28, 12); each
                    ' is 15 minus its port 1 counterpart, which mirrors the 4x4 matrix through its
                    ' centre and reverses the second box.
                    mySParams2.Element(rowcount, 2) = mySParams.Element(rowcount, 32)
                    mySParams2.Element(rowcount, 3) = mySParams.Element(rowcount, 33)
                    mySParams2.Element(rowcount, 4) = mySParams.Element(rowcount, 16)
                    mySParams2.Element(rowcount, 5) = mySParams.Element(rowcount, 17)

                    mySParams2.Element(rowcount, 6) = mySParams.Element(rowcount, 28)
                    mySParams2.Element(rowcount, 7) = mySParams.Element(rowcount, 29)
                    mySParams2.Element(rowcount, 8) = mySParams.Element(rowcount, 12)
                    mySParams2.Element(rowcount, 9) = mySParams.Element(rowcount, 13)
                End If

            Next

            Return ToArray(mySParams2)

        End Function
    End Class
End Module
