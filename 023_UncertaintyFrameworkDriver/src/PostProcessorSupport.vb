' Wraps a post-processor model, built from an XML settings document, together with the input
' objects for its mechanisms and multiple measurements. The constructor creates the main model and
' builds one input per mechanism item and per measurement item through PickModel. It then pushes
' the combo-box selections, the optional text and the stopping conditions into the model, and
' caches the frequency index, time index and condition lists the model reports. myBase1Result
' hands all the stored inputs to the model, and the other properties forward to it. Calls on the
' Object-typed fields are late-bound, so a member the model lacks fails at run time with
' MissingMemberException.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports CustomFormControls
Imports Complex_Number_Class.modComplexFunctions


<Serializable()> _
Public Class PostProcessorSupport
    Implements ICloneable

    Dim MechanismCount As Integer = 0
    Dim MechanismName As String = Nothing

    ''' <summary>
    ''' Excluded from the BinaryFormatter stream, so Clone must copy it separately through the
    ''' model's own clone.
    ''' </summary>
    <NonSerialized()> Private myModel1 As Object = Nothing
    ''' <summary>
    ''' Holds one entry per PostProcessorMechanisms item, in item-index order; an entry is Nothing
    ''' when its SubItem has no child element.
    ''' </summary>
    <NonSerialized()> Private myModelInputs() As Object

    ''' <summary>
    ''' Holds a single entry when the constructor is given an index, one entry per
    ''' MultipleMeasurementsList item otherwise, and stays Nothing when that list's Count is zero.
    ''' </summary>
    <NonSerialized()> Private myMultipleModelInput() As Object

    ''' <summary>
    ''' Taken from the model once in the constructor; serialized, so a clone keeps it without asking
    ''' the model again.
    ''' </summary>
    Dim mySetFrequencyIndex As Integer = 0

    Dim mySetTimeIndex As Integer = 0

    ''' <summary>
    ''' Cached from the model and handed out only as copies by getConditionNameList.
    ''' </summary>
    Dim myConditionNameList() As String = Nothing

    Dim myConditionLocations() As Integer = Nothing

    ''' <summary>
    ''' GetAttribute is called on each node read here without a null check, so every node except
    ''' UserTextInput must exist in Doc.
    ''' </summary>
    Public Sub New(ByVal Doc As XmlDocument,
                   ByVal DLLPath As String,
                   Optional ByVal MultipleModelInputIndex As Integer = -1)

        'create the model
        myModel1 = CustomFormControls.PostProcessorModule.myPostProcessorModel(Doc, DLLPath)


        Dim Root As XmlElement = Doc.DocumentElement
        Dim SubElem As XmlElement = Root
        SubElem = SubElem.SelectSingleNode("Controls/PostProcessorMechanisms")
        ' Val gives 0 for an empty or missing Count, and ReDim to -1 then yields an empty array
        ' with no loop passes; a Count of "3" loads items with Index 0, 1 and 2.
        Dim numMechanism As Integer = Val(SubElem.GetAttribute("Count"))
        ReDim myModelInputs(numMechanism - 1)
        For i As Integer = 0 To numMechanism - 1
            SubElem = Root
            SubElem = SubElem.SelectSingleNode("Controls/PostProcessorMechanisms/Item[@Index='" & i.ToString & "']/SubItem[@Index='1']")
            ' The array element is passed ByRef, so PickModel stores the built input straight into
            ' slot i.
            PickModel(SubElem, myModelInputs(i), DLLPath)
        Next i

        ' A non-negative index loads only that measurement item into slot 0; for example, 2 reads
        ' Item Index='2' into a one-element array.
        If MultipleModelInputIndex >= 0 Then
            ReDim myMultipleModelInput(0)
            SubElem = Root
            SubElem = SubElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" & MultipleModelInputIndex.ToString & "']/SubItem[@Index='1']")
            PickModel(SubElem, myMultipleModelInput(0), DLLPath)
        Else
            SubElem = Root
            SubElem = SubElem.SelectSingleNode("Controls/MultipleMeasurementsList")
            Dim myCount As Integer = Val(SubElem.GetAttribute("Count"))
            ' With a zero count no array is allocated, which GetNumberOfDegreesOfFreedom later
            ' treats as zero measurement inputs.
            If myCount > 0 Then
                ReDim myMultipleModelInput(myCount - 1)
                For i As Integer = 0 To myCount - 1
                    SubElem = Root
                    SubElem = SubElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" & i.ToString & "']/SubItem[@Index='1']")
                    PickModel(SubElem, myMultipleModelInput(i), DLLPath)
                Next i
            End If
        End If

        'set the time and frequency lists
        Dim iPD(2) As Integer

        ' The three SelectedIndex values fill iPD in ComboBox1, ComboBox2, ComboBox3 order; a
        ' missing attribute reads as 0 through Val.
        SubElem = Root
        SubElem = SubElem.SelectSingleNode("Controls/ComboBox1")
        Dim SubElemValue As String = SubElem.GetAttribute("SelectedIndex")
        iPD(0) = Val(SubElemValue)

        SubElem = Root
        SubElem = SubElem.SelectSingleNode("Controls/ComboBox2")
        SubElemValue = SubElem.GetAttribute("SelectedIndex")
        iPD(1) = Val(SubElemValue)

        SubElem = Root
        SubElem = SubElem.SelectSingleNode("Controls/ComboBox3")
        SubElemValue = SubElem.GetAttribute("SelectedIndex")
        iPD(2) = Val(SubElemValue)

        ' The selections and the optional text are set before the model is asked below for its
        ' frequency, time and condition values.
        myModel1.setPullDownSelections = iPD

        SubElem = Root
        SubElem = SubElem.SelectSingleNode("Controls/UserTextInput")
        ' This node is optional; when it is absent the model's text contents are never set.
        If Not SubElem Is Nothing Then
            SubElemValue = SubElem.GetAttribute("ControlText")
            myModel1.setTextBoxContents = SubElemValue
        End If

        ' Despite the set prefix, these members are read from the model and the results are stored
        ' here.
        mySetFrequencyIndex = myModel1.setFrequencyList
        mySetTimeIndex = myModel1.setTimeList

        myConditionNameList = myModel1.setConditionNameList
        myConditionLocations = myModel1.setConditionLocations


        'set the stopping condition vector
        Dim gradpst As Double = 0.0#
        Dim normpst As Double = 0.0#
        Dim deltaxstc As Double = 0.0#
        Dim maxits As Double = 0.0#
        SubElem = Root
        SubElem = SubElem.SelectSingleNode("MenuStripTextBoxes/GradientStoppingCondition")
        Dim SubText1 As String = SubElem.GetAttribute("Text")
        ' Text that fails the numeric check leaves the value at 0.0, and the same holds for the
        ' three conditions that follow.
        If IsNumericInternational(SubText1) Then
            gradpst = ValInternational(SubText1)
        End If
        SubElem = Root
        SubElem = SubElem.SelectSingleNode("MenuStripTextBoxes/NormStoppingCondition")
        SubText1 = SubElem.GetAttribute("Text")
        If IsNumericInternational(SubText1) Then
            normpst = ValInternational(SubText1)
        End If
        SubElem = Root
        SubElem = SubElem.SelectSingleNode("MenuStripTextBoxes/DeltaxStoppingCondition")
        SubText1 = SubElem.GetAttribute("Text")
        If IsNumericInternational(SubText1) Then
            deltaxstc = ValInternational(SubText1)
        End If
        SubElem = Root
        SubElem = SubElem.SelectSingleNode("MenuStripTextBoxes/maxits")
        SubText1 = SubElem.GetAttribute("Text")
        If IsNumericInternational(SubText1) Then
            maxits = ValInternational(SubText1)
        End If
        ' The vector order is gradient, norm, delta-x, then maximum iterations, with the iteration
        ' limit also held as a Double.
        Dim xctli(3) As Double
        xctli(0) = gradpst
        xctli(1) = normpst
        xctli(2) = deltaxstc
        xctli(3) = maxits
        Try
            ' A model without this property raises MissingMemberException, which is swallowed so
            ' construction still completes.
            myModel1.setStoppingConditions = xctli
        Catch ex As System.MissingMemberException
            'older class id does not have a stopping condition vector property
        End Try

    End Sub

    ''' <summary>
    ''' clones myself
    ''' memberwise clone does not work for deep copies (i.e. Objects)
    '''
    ''' the following code creates a true deep copy
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' BinaryFormatter copies only the serializable fields, such as the indices and condition
        ' arrays; the non-serialized model and input arrays arrive as Nothing in the copy and are
        ' filled in below.
        Dim mStream As New MemoryStream()
        Dim binaryFormatter As New BinaryFormatter()
        binaryFormatter.Serialize(mStream, Me)
        ' The stream is rewound so that deserialization reads from its start.
        mStream.Seek(0, System.IO.SeekOrigin.Begin)

        Dim myClone As PostProcessorSupport = DirectCast(binaryFormatter.Deserialize(mStream), PostProcessorSupport)

        'the model is not serializable, licensed objects can't be cloned
        If Not IsNothing(myModel1) Then
            myClone.myModel1 = myModel1.clone
        End If
        ' Each input is cloned into a new array of the same length; Nothing entries stay Nothing
        ' in the copy.
        If Not IsNothing(myModelInputs) AndAlso myModelInputs.Count > 0 Then
            Dim ctr1 As Integer
            Dim myTemp1(myModelInputs.Count - 1) As Object
            For ctr1 = 0 To myModelInputs.Count - 1
                If Not IsNothing(myModelInputs(ctr1)) Then
                    myTemp1(ctr1) = myModelInputs(ctr1).clone
                End If
            Next ctr1
            myClone.myModelInputs = myTemp1
        End If
        If Not IsNothing(myMultipleModelInput) AndAlso myMultipleModelInput.Count > 0 Then
            Dim ctr1 As Integer
            Dim myTemp1(myMultipleModelInput.Count - 1) As Object
            For ctr1 = 0 To myMultipleModelInput.Count - 1
                If Not IsNothing(myMultipleModelInput(ctr1)) Then
                    myTemp1(ctr1) = myMultipleModelInput(ctr1).clone
                End If
            Next ctr1
            myClone.myMultipleModelInput = myTemp1
        End If

        Clone = myClone
    End Function

    Public ReadOnly Property getConditionLocations() As Integer()
        Get
            Dim Locations() As Integer = Nothing
            getConditionLocations = Nothing
            ' Returns a new copy so callers cannot alter the cached array; both Nothing and an
            ' empty cache give Nothing, not an empty array.
            If Not IsNothing(myConditionLocations) AndAlso myConditionLocations.Count > 0 Then
                ReDim Locations(myConditionLocations.Count - 1)
                For i1 As Integer = 0 To myConditionLocations.Count - 1
                    Locations(i1) = myConditionLocations(i1)
                Next i1
            End If
            getConditionLocations = Locations
        End Get
    End Property

    Public ReadOnly Property getConditionNameList() As String()
        Get
            Dim Names() As String = Nothing
            getConditionNameList = Nothing
            ' Same copying rule as getConditionLocations: a Nothing or empty cache returns
            ' Nothing.
            If Not IsNothing(myConditionNameList) AndAlso myConditionNameList.Count > 0 Then
                ReDim Names(myConditionNameList.Count - 1)
                For i1 As Integer = 0 To myConditionNameList.Count - 1
                    Names(i1) = myConditionNameList(i1)
                Next i1
            End If
            getConditionNameList = Names
        End Get
    End Property

    ''' <summary>
    ''' Returns only the value cached at construction, not a fresh query of the model.
    ''' </summary>
    Public ReadOnly Property setTimeList() As Integer
        Get
            setTimeList = mySetTimeIndex
        End Get
    End Property

    Public ReadOnly Property setFrequencyList() As Integer
        Get
            setFrequencyList = mySetFrequencyIndex
        End Get
    End Property

    ''' <summary>
    ''' Takes the first child of the SubItem, imports it into a new standalone document, and picks
    ''' the support class from the child's element name; a SubItem with no child yields Nothing.
    ''' </summary>
    Private Sub PickModel(ByVal SubElem As XmlElement, ByRef PickedModel As Object, ByVal DLLPath As String)
        Dim NextNode As XmlElement = SubElem.FirstChild
        If IsNothing(NextNode) Then
            PickedModel = Nothing
        Else
            'create the XmlDoc
            Dim Doc As XmlDocument = New XmlDocument()
            Dim xmlDeclaration As XmlDeclaration = Doc.CreateXmlDeclaration("1.0", Nothing, Nothing)
            Doc.AppendChild(xmlDeclaration)
            ' ImportNode with deep set to true copies the whole subtree, so the new document owns
            ' its own nodes and the caller's document is not changed.
            Dim Elem As XmlNode = Doc.ImportNode(NextNode, True)
            Doc.AppendChild(Elem)

            Dim MySubName As String = NextNode.Name
            Select Case MySubName
                Case "Model"
                    PickedModel = New ModelSupport(Doc, DLLPath, -1)
                Case "Parameter"
                    PickedModel = New MechanismSuppport(Doc)
                Case "SumofParameters"
                    PickedModel = New SumOfParametersSupport(Doc)
                Case "Cascade"
                    PickedModel = New CascadeSupport(Doc, DLLPath, -1)
                Case "Measurement"
                    PickedModel = New MeasurementSupport(Doc, DLLPath)
                ' Corrected measurements are built by the same class as plain measurements.
                Case "CorrectedMeasurement"
                    PickedModel = New MeasurementSupport(Doc, DLLPath)
                Case "FileMeasurement"
                    PickedModel = New FileMeasurementSupport(Doc, Nothing)
                Case Else
                    ' Any unlisted element name stops construction with an exception that names
                    ' the type.
                    Throw New ApplicationException("Post Processor Support: Pick Model: Did not recognize model type " & MySubName)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' must return the extension that this model writes to
    ''' </summary>
    Public ReadOnly Property getResultExtension() As String
        Get
            Return myModel1.getResultExtension
        End Get
    End Property

    ''' <summary>
    ''' must return the result names
    ''' </summary>
    Public ReadOnly Property GetOutputNames() As String()
        Get
            Return myModel1.GetOutputNames
        End Get
    End Property

    ''' <summary>
    ''' must return the degrees of freedom of the model and its input
    ''' </summary>
    Public ReadOnly Property GetNumberOfDegreesOfFreedom() As Integer
        Get
            ' Starts at 0, which is the result when the model lacks this member; the measurement
            ' count passed in is 0 when no measurement inputs were built.
            GetNumberOfDegreesOfFreedom = 0
            Try
                GetNumberOfDegreesOfFreedom = myModel1.NumberOfDegreesOfFreedom(If(IsNothing(myMultipleModelInput), 0, myMultipleModelInput.Length))
            Catch ex As MissingMemberException
            End Try
        End Get
    End Property

    ''' <summary>
    ''' returns the number of residual parameters
    ''' </summary>
    Public ReadOnly Property GetNumberOfResidualParameters() As Integer
        Get
            GetNumberOfResidualParameters = 0
            Try
                ' When myMultipleModelInput is Nothing, reading Length throws
                ' NullReferenceException, which is also caught here and leaves the result at 0.
                GetNumberOfResidualParameters = myModel1.NumberOfResidualParameters(myMultipleModelInput.Length)
            Catch ex As MissingMemberException
            Catch ex As NullReferenceException
                'probably SigmaYList is nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns one result per output of the post processor (the model's getRealMatrix gives an
    ''' Object array of RealMatrix), computed from the mechanism inputs and multiple-measurement inputs.
    ''' </summary>
    Public Function myBase1Result(ByVal MechanismList1 As Complex_Number_Class.MechanismList) As Object()
        ' All three arguments are passed as they stand; either input array may hold Nothing
        ' entries or be Nothing itself.
        myBase1Result = myModel1.getRealMatrix(myModelInputs, MechanismList1, myMultipleModelInput)
    End Function

    Public WriteOnly Property ResidualParameterValues() As Double()
        Set(value() As Double)
            ' The array is handed to the model as given; no copy is made here.
            myModel1.ResidualParameterValues = value
        End Set
    End Property
End Class
