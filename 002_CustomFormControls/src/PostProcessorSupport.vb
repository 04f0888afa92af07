Imports System.Xml
Imports Complex_Number_Class

''' <summary>
''' Wraps a post-processor model built from a saved configuration, along with the mechanism inputs
''' and multiple-measurement inputs it needs, and passes them to that model when results are
''' requested.
''' </summary>
Public Class PostProcessorSupport
    Dim MechanismCount As Integer = 0
    Dim MechanismName As String = Nothing
    ''' <summary>
    ''' Declared as Object, so every member call on it is late bound and a missing member only fails
    ''' when that line runs.
    ''' </summary>
    Dim myModel1 As Object = Nothing
    Dim myModelInputs() As Object
    Dim myMultipleModelInput() As Object
    Dim mySetFrequencyIndex As Integer = 0
    Dim mySetTimeIndex As Integer = 0
    Dim myConditionNameList() As String = Nothing
    Dim myConditionLocations() As Integer = Nothing

    Sub New(ByVal Doc As XmlDocument, ByVal DLLPath As String, Optional ByVal MultipleModelInputIndex As Integer = -1)
        'This is basically a constructor for the Post Processor Model.
        ' Give this object an XML DOM to parse in order to set up some child models

        myModel1 = PostProcessorModule.myPostProcessorModel(Doc, DLLPath)
        Dim tempElem As XmlElement = Doc.DocumentElement
        Dim tempNode As XmlNode = Doc.DocumentElement

        Dim NumItemsStr As String
        Dim NumItems As Integer
        Dim TempStr As String
        Dim PullDownSetting() As Integer

        Dim subElem As XmlElement
        Dim TempList As XmlNodeList

        subElem = tempElem.SelectSingleNode("Controls/PostProcessorMechanisms")
        NumItemsStr = subElem.GetAttribute("Count")
        NumItems = Val(NumItemsStr)

        ' Val of a missing Count gives 0, which makes this an empty array; a Count of "3" gives
        ' slots 0 to 2.
        ReDim myModelInputs(0 To NumItems - 1)

        For ItemIndex = 0 To NumItems - 1
            ' Each Item must exist with an Index from 0 to Count-1, and its definition must sit in
            ' SubItem 1.
            subElem = tempElem.SelectSingleNode("Controls/PostProcessorMechanisms/Item[@Index='" _
                                                            & ItemIndex.ToString & "']/SubItem[@Index='1']")
            PickModel(subElem, myModelInputs(ItemIndex), DLLPath)
        Next

        ' Inside a cascade within a multiple, only the entry at the given index is built, into a
        ' one-slot array.
        If (MultipleModelInputIndex >= 0) Then
            'this mechanism was called by a cascade within a multiple
            '  Only need the desired input
            ReDim myMultipleModelInput(0 To 0)

            subElem = tempElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" _
                                    & MultipleModelInputIndex.ToString & "']/SubItem[@Index='1']")
            PickModel(subElem, myMultipleModelInput(0), DLLPath)
        Else
            subElem = tempElem.SelectSingleNode("Controls/MultipleMeasurementsList")
            NumItemsStr = subElem.GetAttribute("Count")
            NumItems = Val(NumItemsStr)
            ' With a zero count the array is never allocated and reaches the model as Nothing.
            If NumItems > 0 Then
                ReDim myMultipleModelInput(0 To NumItems - 1)
                For ItemIndex = 0 To NumItems - 1
                    subElem = tempElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" _
                                                    & ItemIndex.ToString & "']/SubItem[@Index='1']")
                    PickModel(subElem, myMultipleModelInput(ItemIndex), DLLPath)
                Next
            End If
        End If

        ReDim PullDownSetting(0 To 2)

        ' A missing SelectedIndex attribute reads as 0 through Val.
        subElem = tempElem.SelectSingleNode("Controls/ComboBox1")
        TempStr = subElem.GetAttribute("SelectedIndex")
        PullDownSetting(0) = Val(TempStr)

        subElem = tempElem.SelectSingleNode("Controls/ComboBox2")
        TempStr = subElem.GetAttribute("SelectedIndex")
        PullDownSetting(1) = Val(TempStr)

        subElem = tempElem.SelectSingleNode("Controls/ComboBox3")
        TempStr = subElem.GetAttribute("SelectedIndex")
        PullDownSetting(2) = Val(TempStr)

        ' Selections and text reach the model before the time, frequency and condition values are
        ' read below; keep that order.
        myModel1.setPullDownSelections = PullDownSetting

        ' See if the model contains the newer type of control for user inputs, a text box
        subElem = tempElem.SelectSingleNode("Controls/UserTextInput")
        ' Configurations without this element skip it, so no text is sent to the model.
        If Not subElem Is Nothing Then
            TempStr = subElem.GetAttribute("ControlText")
            myModel1.setTextBoxContents = TempStr
        End If

        ' Read once here; the properties below return these cached values without asking the model
        ' again.
        mySetFrequencyIndex = myModel1.setFrequencyList
        mySetTimeIndex = myModel1.setTimeList
        myConditionNameList = myModel1.setConditionNameList()
        myConditionLocations = myModel1.setConditionLocations()
    End Sub

    Public ReadOnly Property getConditionLocations() As Integer()
        Get
            ' Returns the locations of the conditions for this post processor.  Can be undefined, or zero count, if not set to a mechanism
            Dim outputvalue As Integer() = Nothing
            ' Hands out a copy so callers cannot change the cached array; an empty array comes
            ' back as Nothing.
            If Not IsNothing(myConditionLocations) AndAlso (myConditionLocations.Count > 0) Then
                ReDim outputvalue(0 To myConditionLocations.Count - 1)
                For ii = 0 To myConditionLocations.Count - 1
                    outputvalue(ii) = myConditionLocations(ii)
                Next
            End If
            Return outputvalue
        End Get
    End Property

    Public ReadOnly Property getConditionNameList() As String()
        Get
            ' Returns the hard coded condition name list.  Can be unset, or zero count, if it differs between mechanisms
            Dim outputarray As String() = Nothing
            ' Hands out a copy so callers cannot change the cached array; an empty array comes
            ' back as Nothing.
            If Not IsNothing(myConditionNameList) AndAlso (myConditionNameList.Count > 0) Then
                ReDim outputarray(0 To myConditionNameList.Count - 1)
                For ii = 0 To myConditionNameList.Count - 1
                    outputarray(ii) = myConditionNameList(ii)
                Next
            End If
            Return outputarray
        End Get
    End Property

    Public ReadOnly Property setTimeList() As Integer
        Get
            Dim outputvalue As Integer
            outputvalue = mySetTimeIndex
            Return outputvalue
        End Get
    End Property

    Public ReadOnly Property setFrequencyList() As Integer
        Get
            Dim outputvalue As Integer = mySetFrequencyIndex
            Return outputvalue
        End Get
    End Property

    Private Sub PickModel(ByVal SubElem As XmlElement, ByRef PickedModel As Object, ByVal DLLPath As String)
        'takes an XML element
        ' If this is empty, returns nothing as the selected model
        ' If the element contains a specific model, creates the model and returns it

        Dim ChildElement As XmlElement
        Dim TempDoc As XmlDocument
        Dim newDeclare As XmlDeclaration

        ' An empty SubItem leaves the slot as Nothing.
        ChildElement = SubElem.FirstChild
        'Use this next section to create a child document
        If ChildElement Is Nothing Then
            PickedModel = Nothing
            GoTo GetOut
        End If

        ' The child definition is copied into a standalone document so the support class sees it
        ' as the document element; the source document is left unchanged.
        TempDoc = New XmlDocument
        newDeclare = TempDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
        TempDoc.AppendChild(newDeclare)
        Dim newNode As XmlNode

        newNode = TempDoc.ImportNode(ChildElement, True)
        TempDoc.AppendChild(newNode)

        Dim Xtype = ChildElement.Name

        ' The element name picks the support type; an unrecognised name throws.
        Select Case Xtype
            Case "Model"
                PickedModel = New ModelSupport(TempDoc, DLLPath, -1)
            Case "Parameter"
                PickedModel = New MechanismSuppport(TempDoc)
            Case "SumofParameters"
                PickedModel = New SumOfParametersSupport(TempDoc)
            Case "Cascade"
                PickedModel = New CascadeSupport(TempDoc, DLLPath, -1)
            Case "Measurement", "CorrectedMeasurement"
                PickedModel = New MeasurementSupport(TempDoc, DLLPath)   ' Have a measurement, go look at traces
            Case "FileMeasurement"
                PickedModel = New FileMeasurementSupport(TempDoc, Nothing)   ' Have a measurement, go look at a file
            Case Else
                Throw New ApplicationException("Post Processor Support: Pick Model: Did not recognize model type " & Xtype)
        End Select
GetOut:
    End Sub

    Public ReadOnly Property getResultExtension() As String
        Get
            Dim retValue As String
            retValue = myModel1.getResultExtension
            Return retValue
        End Get
    End Property

    Public ReadOnly Property GetOutputNames() As String()

        Get
            Dim retString() As String
            retString = myModel1.GetOutputNames()
            Return retString
        End Get
    End Property

    ''' <summary>
    ''' Returns one result matrix per controlled mechanism.
    ''' </summary>
    Public Function myBase1Result(ByVal MechanismList1 As MechanismList) As RealMatrix()

        'needs an array of result matrices, same number as the controlled mechanisms
        ' In other words, the number of desired modifications
        myBase1Result = myModel1.getRealMatrix(myModelInputs, MechanismList1, myMultipleModelInput)

    End Function

End Class
