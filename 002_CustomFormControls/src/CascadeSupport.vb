Imports Complex_Number_Class
Imports System.Xml
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' S-parameters of a cascade menu (root element Cascade): the elements listed in
''' Controls/CascadeElements (models, operators, measurements, other cascades, .s2p files, each
''' embedded under its SubItem by ExpandXMLMenu) cascaded in list order, the first element
''' nearest port 1.
''' </summary>
<Serializable()>
Public Class CascadeSupport
    Implements ICloneable

    ''' <summary>
    ''' The supports of the elements in list order (ModelSupport, MeasurementSupport,
    ''' FileMeasurementSupport or CascadeSupport).
    ''' </summary>
    <NonSerialized()> Private myElements() As Object
    ''' <summary>
    ''' The number of elements, read from the list's Count attribute. The walk in getSParams uses it
    ''' rather than myElements.Length. When Count is missing, zero or negative, that loop runs zero
    ''' times and the input comes back unchanged.
    ''' </summary>
    Private ElementCount As Integer = 0

    ''' <summary>
    ''' The menu and its arguments, kept so that a copy made by serialization (as part of a
    ''' ConditionSupport, say) builds its elements again.
    ''' </summary>
    Private myXml As String
    Private myDLLPath As String
    Private myMultipleModelInputIndex As Integer

    ''' <summary>
    ''' Keeps the menu as text and builds the element supports at once. MultipleModelInputIndex, -1
    ''' by default, is passed unchanged to every model and nested cascade.
    ''' </summary>
    Public Sub New(ByVal Doc As XmlDocument, ByVal DLLPath As String, Optional ByVal MultipleModelInputIndex As Integer = -1)
        myXml = Doc.OuterXml
        myDLLPath = DLLPath
        myMultipleModelInputIndex = MultipleModelInputIndex
        Build(Doc)
    End Sub

    ''' <summary>
    ''' myElements is NonSerialized, so after deserialization the supports are built again from
    ''' myXml with the stored DLL path and index; without this a deserialized copy would have no
    ''' elements to walk.
    ''' </summary>
    <System.Runtime.Serialization.OnDeserialized()>
    Private Sub Rebuild(ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim Doc As New XmlDocument
        Doc.LoadXml(myXml)
        Build(Doc)
    End Sub

    Private Sub Build(ByVal Doc As XmlDocument)
        Dim DLLPath As String = myDLLPath
        Dim MultipleModelInputIndex As Integer = myMultipleModelInputIndex
        Dim Root As XmlElement = Doc.DocumentElement
        ' A menu without Controls/CascadeElements throws rather than giving an empty cascade.
        Dim List As XmlElement = CType(Root.SelectSingleNode("Controls/CascadeElements"), XmlElement)
        If List Is Nothing Then Throw New ApplicationException("CascadeSupport: the menu has no cascade elements.")
        ElementCount = CInt(Val(List.GetAttribute("Count")))
        If ElementCount <= 0 Then Return
        ReDim myElements(ElementCount - 1)
        For Index As Integer = 0 To ElementCount - 1
            ' Rows are found by their Index attribute, not by document order, and the element sits
            ' under SubItem 1. With Count 3, Items with Index 0, 1 and 2 must each exist, or the
            ' build throws naming element 1, 2 or 3.
            Dim SubItem As XmlElement = CType(List.SelectSingleNode("Item[@Index='" & Index.ToString & "']/SubItem[@Index='1']"), XmlElement)
            If SubItem Is Nothing OrElse Not TypeOf SubItem.FirstChild Is XmlElement Then
                Throw New ApplicationException("CascadeSupport: element " & (Index + 1).ToString & " of the cascade was not found in the menu.")
            End If
            Dim Element As XmlElement = CType(SubItem.FirstChild, XmlElement)
            ' Each element is copied into a document of its own with a declaration, so its support
            ' reads it as a whole menu.
            Dim ElementDoc As New XmlDocument
            ElementDoc.AppendChild(ElementDoc.CreateXmlDeclaration("1.0", Nothing, Nothing))
            ElementDoc.AppendChild(ElementDoc.ImportNode(Element, True))
            ' The element's name picks the support; a nested Cascade is built recursively with the
            ' same DLL path and index.
            Select Case Element.Name
                Case "Model"
                    myElements(Index) = New ModelSupport(ElementDoc, DLLPath, MultipleModelInputIndex)
                Case "Measurement", "CorrectedMeasurement"
                    myElements(Index) = New MeasurementSupport(ElementDoc, DLLPath)
                Case "FileMeasurement"
                    myElements(Index) = New FileMeasurementSupport(ElementDoc, Nothing)
                Case "Cascade"
                    myElements(Index) = New CascadeSupport(ElementDoc, DLLPath, MultipleModelInputIndex)
                Case Else
                    Throw New ApplicationException("CascadeSupport: cascade element " & Element.Name & " not identified.")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Serialization copies the fields, and Rebuild makes fresh supports from myXml. Those are then
    ''' replaced by clones of this instance's own supports, each cast to ICloneable.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim stream As New MemoryStream
        Dim formatter As New BinaryFormatter
        formatter.Serialize(stream, Me)
        stream.Seek(0, SeekOrigin.Begin)
        Dim myClone As CascadeSupport = DirectCast(formatter.Deserialize(stream), CascadeSupport)
        If Not IsNothing(myElements) Then
            Dim Elements(myElements.Length - 1) As Object
            For Index As Integer = 0 To myElements.Length - 1
                Elements(Index) = CType(myElements(Index), ICloneable).Clone()
            Next
            myClone.myElements = Elements
        End If
        Return myClone
    End Function

    Public ReadOnly Property getConditionSupport() As ConditionSupport
        Get
            ' A cascade has no condition of its own.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property getResultExtension() As String
        Get
            Return ".s2p"
        End Get
    End Property

    Public Function myBase1Result(ByVal MechanismList1 As MechanismList) As RealMatrix
        Return getSParams(MechanismList1)
    End Function

    Public Function getSParams(ByVal MechanismList1 As MechanismList) As RealMatrix
        ' One row per frequency in the mechanism list, with nine columns; column 1 is set to the
        ' frequencies before the cascade is applied.
        Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        SParams1.Vector(1) = MechanismList1.FrequencyList
        SParams1.InitializeAsSParams()
        Return getSParams(MechanismList1, SParams1)
    End Function

    ''' <summary>
    ''' The cascade followed by SParamsIn. Each element puts itself in front of what follows it,
    ''' so the list is walked from its last element to its first.
    ''' </summary>
    Public Function getSParams(ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
        Dim SParams1 As New RealMatrix(SParamsIn.NRows, SParamsIn.NCols, ".s2p")
        SParams1.Fill(SParamsIn)
        ' With elements A, B and C the result is A(B(C(SParamsIn))). C is applied first, then B in
        ' front of it, and A last, so A ends up nearest port 1.
        For Index As Integer = ElementCount - 1 To 0 Step -1
            ' myElements holds Object, so this call is late-bound: every support kind that Build
            ' creates must offer getSParams(MechanismList, RealMatrix).
            SParams1 = myElements(Index).getSParams(MechanismList1, SParams1)
        Next
        ' The type is reset to .s2p, whatever the last element set.
        SParams1.DataType = ".s2p"
        Return SParams1
    End Function

    Public Function MechanismValue(ByVal MechanismList1 As MechanismList) As Double
        ' Row 1, column 2 is the first value after the frequency column, at the first frequency in
        ' the list.
        Return getSParams(MechanismList1).Element(1, 2)
    End Function
End Class
