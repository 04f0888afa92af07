' Builds a catalogue of named measurement conditions from an XML document and answers queries
' about them by name. The constructor stores each condition in parallel arrays: a display name,
' the condition's element name as its type, and a support object held only in the array that
' matches that type. getSParams, getDouble and IsRealMatrix each find the condition's index
' through IndexFromName and then dispatch on the stored type. Clone gives an independent deep copy
' of the whole set.
Option Explicit On
Option Strict On
Imports Complex_Number_Class
Imports System.IO

'CONSTRUCTORS:
' ConditionSupport
'PROPERTIES:
'PUBLIC:  		
' getNameList		'list of names of measurement conditions
' IsRealMatrix 		'True if condition is a real matrix
' getSParams 		'S-parameters specified by a condition
' getDouble 		'Value of condition resulting in a scalar
'PRIVATE:
' IndexFromName		'Index of a measurement condition (type) specified by name
''' <summary>
''' Serializable is required because Clone copies the object through a binary formatter.
''' </summary>
<Serializable()> _
Public Class ConditionSupport
    Implements ICloneable
    ''' <summary>
    ''' NameList, CondType and the five support arrays always have the same length, and one index
    ''' refers to the same condition in all of them.
    ''' </summary>
    Dim NameList() As String = Nothing 'list of names (short display names)
    Dim CondType() As String = Nothing
    'In the following, only elements corresponding to appropriate condition will be defined
    Dim MechanismSupports() As MechanismSuppport
    Dim SumOfParametersSupports() As SumOfParametersSupport
    Dim MeasurementSupports() As MeasurementSupport
    Dim CascadeSupports() As CascadeSupport
    Dim FileMeasurementSupports() As FileMeasurementSupport

    ''' <summary>
    ''' Each accepted Item contributes one condition: its Text attribute is the display name and the
    ''' first child of its last child is the condition element. Items with an empty Text are
    ''' skipped. For example, Items "A" holding Parameter and "B" holding Cascade give NameList
    ''' {"A","B"}, with MechanismSupports(0) and CascadeSupports(1) set and every other support slot
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal Doc As Xml.XmlDocument, ByVal DLLPath As String)
        Dim RootElem As Xml.XmlElement = Doc.DocumentElement
        Dim N As Integer = 0
        Dim ItemNodes As Xml.XmlNodeList = RootElem.SelectNodes("/CorrectedMeasurement/Controls/MeasurementConditionsList/Item")
        For Each Item As Xml.XmlElement In ItemNodes
            If Not IsNothing(Item) Then
                Dim ShortName As String = Item.GetAttribute("Text")
                If ShortName <> "" Then
                    Dim Cond As Xml.XmlElement = CType(Item.LastChild.FirstChild, Xml.XmlElement)

                    If Not IsNothing(Cond) Then
                        ' All seven arrays grow together by one slot, so the new condition's data
                        ' sits at index N - 1 in each of them.
                        N += 1
                        ReDim Preserve NameList(0 To N - 1)
                        ReDim Preserve CondType(0 To N - 1)
                        ReDim Preserve MechanismSupports(0 To N - 1)
                        ReDim Preserve MeasurementSupports(0 To N - 1)
                        ReDim Preserve CascadeSupports(0 To N - 1)
                        ReDim Preserve SumOfParametersSupports(0 To N - 1)
                        ReDim Preserve FileMeasurementSupports(0 To N - 1)
                        CondType(N - 1) = Cond.Name
                        NameList(N - 1) = ShortName
                        ' The condition element is copied into its own document, with an XML
                        ' declaration, where it becomes the root. Each support class is
                        ' constructed from that standalone document.
                        Dim SimDoc As New Xml.XmlDocument
                        Dim Dec As Xml.XmlDeclaration = SimDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                        SimDoc.AppendChild(Dec)
                        Dim Root As Xml.XmlNode = SimDoc.ImportNode(Cond, True)
                        SimDoc.AppendChild(Root)
                        Select Case CondType(N - 1)
                            Case "Parameter"
                                MechanismSupports(N - 1) = New MechanismSuppport(SimDoc)
                            Case "SumofParameters"
                                SumOfParametersSupports(N - 1) = New SumOfParametersSupport(SimDoc)
                            Case "CorrectedMeasurement"
                                MeasurementSupports(N - 1) = New MeasurementSupport(SimDoc, DLLPath)
                            Case "Cascade"
                                CascadeSupports(N - 1) = New CascadeSupport(SimDoc, DLLPath, -1)
                            Case "FileMeasurement"
                                FileMeasurementSupports(N - 1) = New FileMeasurementSupport(SimDoc, Nothing)
                            ' An unrecognised type still keeps its name and type, but it gets no
                            ' support object, so later queries on it reach their own fallback
                            ' branches.
                            Case Else
                                MsgBox("Unknown condition type " & ShortName, MsgBoxStyle.Exclamation, "ComponentSupport:New")
                        End Select
                    End If
                End If
            End If
        Next Item
    End Sub
    ''' <summary>
    ''' BinaryFormatter writes out the whole object graph and reads it back, so the support objects
    ''' are copied too. Every object that can be reached from this instance must therefore be
    ''' serializable, or Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim stream As New System.IO.MemoryStream
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        formatter.Serialize(stream, Me)
        ' The stream has to be rewound to the start before Deserialize can read what was just
        ' written.
        stream.Seek(0L, IO.SeekOrigin.Begin)
        Return formatter.Deserialize(stream)
    End Function
    ''' <summary>
    ''' Only the three matrix-producing types are handled here. A FileMeasurement condition is
    ''' queried with True as its second argument.
    ''' </summary>
    Public Function getSParams(ByVal Name As String, ByRef MechanismList1 As MechanismList) As RealMatrix
        Dim index As Integer = IndexFromName(Name)
        If index < 0 Then
            MsgBox("Condition type " & Name & " not found!", MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
        Else
            Select Case CondType(index)
                Case "CorrectedMeasurement"
                    Return MeasurementSupports(index).getSParams(MechanismList1)
                Case "Cascade"
                    Return CascadeSupports(index).getSParams(MechanismList1)
                Case "FileMeasurement"
                    Return FileMeasurementSupports(index).getSParams(MechanismList1, True)
                Case Else
                    MsgBox("Condition type " & CondType(index) & " does not return a real matrix!", MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
            End Select
        End If
        ' Reached when the name is not found or the type does not produce a matrix. After the
        ' warning, the caller gets a 1×1 RealMatrix instead of Nothing.
        Return New RealMatrix(1, 1, "")
    End Function
    ''' <summary>
    ''' Only Parameter and SumofParameters conditions produce a scalar. Any other case shows a
    ''' warning and returns 0, so a caller cannot tell a failure from a genuine zero.
    ''' </summary>
    Public Function getDouble(ByVal Name As String, ByRef MechanismList1 As MechanismList) As Double
        Dim index As Integer = IndexFromName(Name)
        If index < 0 Then
            MsgBox("Condition type " & Name & " not found!", MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
        Else
            Select Case CondType(index)
                Case "Parameter"
                    Return MechanismSupports(index).MechanismValue(MechanismList1)
                Case "SumofParameters"
                    Return SumOfParametersSupports(index).MechanismValue(MechanismList1)
                Case Else
                    MsgBox("Condition type " & CondType(index) & " does not return a double!", MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
            End Select
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Hands back a copy of the names, so callers cannot change the internal list. The result is
    ''' Nothing when no conditions were loaded.
    ''' </summary>
    Public ReadOnly Property getNameList() As String()
        Get
            Dim ReturnNameList() As String = Nothing
            If Not IsNothing(NameList) AndAlso NameList.Count > 0 Then
                ReDim ReturnNameList(0 To NameList.Count - 1)
                For i As Integer = 0 To NameList.Count - 1
                    ReturnNameList(i) = NameList(i)
                Next
            End If
            Return ReturnNameList
        End Get
    End Property
    ''' <summary>
    ''' Because this is the Default property, an instance can be indexed directly by a condition
    ''' name. An unknown type counts as a matrix, so callers will send it to getSParams.
    ''' </summary>
    Default Public ReadOnly Property IsRealMatrix(ByVal Name As String) As Boolean
        Get
            Dim index As Integer = IndexFromName(Name)
            If index < 0 Then
                MsgBox("Condition type " & Name & " not found!", MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
                Return False
            Else
                Select Case CondType(index)
                    Case "Parameter", "SumofParameters"
                        Return False
                    Case "CorrectedMeasurement", "Cascade", "FileMeasurement"
                        Return True
                    Case Else
                        MsgBox("Unknown condition type " & CondType(index), MsgBoxStyle.Exclamation, "ComponentSupport:IsRealMatrix")
                        Return True
                End Select
            End If
        End Get
    End Property
    ''' <summary>
    ''' The loop scans every entry without stopping early, so when names are duplicated the last
    ''' matching index wins. The result is -1 when nothing matches or no names exist.
    ''' </summary>
    Private Function IndexFromName(ByVal Name As String) As Integer
        If IsNothing(NameList) Then Return -1
        Dim ii As Integer = -1
        For i As Integer = 0 To NameList.Count - 1
            If NameList(i) = Name Then
                ii = i
            End If
        Next
        Return ii
    End Function
End Class
