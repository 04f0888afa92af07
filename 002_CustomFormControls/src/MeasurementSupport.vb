' Wraps a measurement's XML description and returns its S-parameters as a RealMatrix, choosing the
' nominal data set or a perturbed one according to the MechanismList passed in. The constructor
' keeps a private copy of the document and builds a ConditionSupport on that same copy. The main
' getSParams finds the chosen data element and makes its first child the root of a standalone
' document. FileMeasurementSupport parses that document, and the nominal result is cached between
' calls. MechanismValue and the cascading overload both build on the main getSParams.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Xml
Imports System
Imports System.Math
Imports Complex_Number_Class
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.IO

<Serializable()> Public Class MeasurementSupport
    Implements ICloneable
    ''' <summary>
    ''' Marked non-serialized, so the binary copy in Clone leaves it out, and Clone rebuilds it from
    ''' saved XML.
    ''' </summary>
    <NonSerialized()> Public myDoc As New XmlDocument
    ''' <summary>
    ''' Cached nominal parameters. NominalRealMatrixFull says whether getSParams may reuse them, and
    ''' both are set only when a nominal data set is parsed.
    ''' </summary>
    Dim NominalRealMatrix As Complex_Number_Class.RealMatrix = Nothing
    Dim NominalRealMatrixFull As Boolean = False
    Dim myConditions As ConditionSupport

    Public Sub New(ByVal Doc As XmlDocument, Optional ByVal DLLPath As String = "")
        ' The caller's document is cloned, so later edits by the caller change neither this
        ' object's data nor the condition support that shares the clone.
        myDoc = CType(Doc.Clone(), XmlDocument)
        myConditions = New ConditionSupport(myDoc, DLLPath)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim stream As New MemoryStream()

        Dim formatter As New BinaryFormatter()
        ' Every field except myDoc goes through the formatter, including the cached nominal matrix
        ' and its flag, so a clone can reuse the cache.
        formatter.Serialize(stream, Me)
        stream.Seek(0, SeekOrigin.Begin)
        Dim M As MeasurementSupport = CType(formatter.Deserialize(stream), MeasurementSupport)

        ' Restores the skipped document by saving this instance's XML to memory and loading it
        ' into a fresh XmlDocument for the copy.
        Dim Streampath1 As New MemoryStream()
        myDoc.Save(Streampath1)
        Streampath1.Seek(0, SeekOrigin.Begin)
        M.myDoc = New XmlDocument()
        M.myDoc.Load(Streampath1)
        Return M
    End Function

    Public ReadOnly Property getConditionSupport() As ConditionSupport
        Get
            Return myConditions
        End Get
    End Property


    ''' <summary>
    ''' Reads row 1, column 2 of the matrix that getSParams yields for the list's current state.
    ''' </summary>
    Public Function MechanismValue(ByVal MechanismList1 As Complex_Number_Class.MechanismList) As Double
        Dim S As Complex_Number_Class.RealMatrix = getSParams(MechanismList1)
        Return S(1, 2)
    End Function

    ''' <summary>
    ''' Any input other than a two-port throws before parsing. This measurement is the receiver of
    ''' CascadeSParameters and SParamsIn is its argument, so swapping them changes the cascaded
    ''' result.
    ''' </summary>
    Public Function getSParams(ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
        If SParamsIn.NPorts <> 2 Then Throw New ApplicationException("Only know how to cascade 2-ports. MeasurementSupport.getSParams")
        Dim SParam1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        Dim SParams1 As RealMatrix
        SParams1 = getSParams(MechanismList1)
        SParam1.Fill(SParams1)
        SParam1 = SParam1.CascadeSParameters(SParamsIn)
        Return SParam1
    End Function


    ''' <summary>
    ''' Item 0 of MeasSParams is the default data set, and a perturbed set replaces it only when the
    ''' list marks the matching mechanism as perturbed. Every XPath is absolute and is tried under
    ''' CorrectedMeasurement and then under Measurement, so either root name works.
    ''' </summary>
    Public Function getSParams(ByVal MechanismList1 As Complex_Number_Class.MechanismList) As Complex_Number_Class.RealMatrix
        Dim theMeasurementDocumentElement As XmlElement
        theMeasurementDocumentElement = myDoc.DocumentElement
        Dim root As XmlNode
        root = myDoc.DocumentElement

        Dim ControlType As XmlElement
        Dim value As String

        ControlType = root.SelectSingleNode("/CorrectedMeasurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']")
        If ControlType Is Nothing Then
            ControlType = root.SelectSingleNode("/Measurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']")
        End If
        Dim PointerToSParams As XmlElement = ControlType
        Dim NominalType As Boolean = True

        ControlType = root.SelectSingleNode("/CorrectedMeasurement/Controls/MeasurementName")
        If ControlType Is Nothing Then
            ControlType = root.SelectSingleNode("/Measurement/Controls/MeasurementName")
        End If
        value = ControlType.GetAttribute("ControlText")
        Dim Name As String = value
        If Not MechanismList1 Is Nothing Then

            ' In a Monte Carlo run, the list's sub-index for this measurement picks one of the
            ' stored perturbed sets, but never during the initializing pass.
            If MechanismList1.IsMonteCarloSimulation Then
                Dim i As Integer = MechanismList1.Index(Name)
                If i >= 0 Then
                    Dim SubIndex As Integer
                    SubIndex = MechanismList1.SubIndex(i)
                    If MechanismList1.IsPerturbed(i) And Not MechanismList1.InitializeFlag Then
                        ControlType = root.SelectSingleNode("/CorrectedMeasurement/Controls/MonteCarloPerturbedSParams")
                        If ControlType Is Nothing Then
                            ControlType = root.SelectSingleNode("/Measurement/Controls/MonteCarloPerturbedSParams")
                        End If
                        value = ControlType.GetAttribute("Count")
                        Dim count As Integer
                        count = CInt(Val(value))
                        If count > 0 Then
                            ' Wraps the sub-index by repeated subtraction: with count 3, sub-index
                            ' 7 becomes 4 and then 1, which selects item 1. A negative sub-index
                            ' fails the range test and keeps the nominal data.
                            While SubIndex >= count
                                SubIndex = SubIndex - count
                            End While
                            If SubIndex >= 0 And SubIndex < count Then
                                PointerToSParams = CType(ControlType.SelectSingleNode("Item[@Index='" + SubIndex.ToString + "']/SubItem[@Index='1']"), XmlElement)
                                NominalType = False
                            End If
                        End If
                    End If
                End If
            Else
                ' Outside Monte Carlo, each PerturbedSParams item names a mechanism in sub-item 2
                ' and holds its data in sub-item 1.
                ControlType = root.SelectSingleNode("/CorrectedMeasurement/Controls/PerturbedSParams")
                If ControlType Is Nothing Then
                    ControlType = root.SelectSingleNode("/Measurement/Controls/PerturbedSParams")
                End If
                value = ControlType.GetAttribute("Count")
                Dim Count As Integer
                Count = CInt(Val(value))
                If Count > 0 Then
                    Dim i As Integer
                    ' The loop does not stop at a match, so the last perturbed item wins: if items
                    ' 0 and 2 are perturbed, item 2's data is used.
                    For i = 0 To Count - 1
                        ControlType = root.SelectSingleNode("/CorrectedMeasurement/Controls/PerturbedSParams/Item[@Index='" + _
                                                            i.ToString + "']/SubItem[@Index='2']")
                        If ControlType Is Nothing Then
                            ControlType = root.SelectSingleNode("/Measurement/Controls/PerturbedSParams/Item[@Index='" + i.ToString + "']/SubItem[@Index='2']")
                        End If
                        value = ControlType.GetAttribute("Text")
                        Dim index As Integer = MechanismList1.Index(value)
                        If index >= 0 Then
                            If MechanismList1.IsPerturbed(index) Then
                                PointerToSParams = CType(root.SelectSingleNode("/CorrectedMeasurement/Controls/PerturbedSParams/Item[@Index='" + _
                                                i.ToString + "']/SubItem[@Index='1']"), XmlElement)
                                If PointerToSParams Is Nothing Then
                                    PointerToSParams = CType(root.SelectSingleNode("/Measurement/Controls/PerturbedSParams/Item[@Index='" + i.ToString + "']/SubItem[@Index='1']"), XmlElement)
                                End If
                                NominalType = False
                            End If
                        End If
                    Next
                End If
            End If
        End If
        ' Parses afresh when nothing is cached, when a perturbed set was chosen, or during the
        ' initializing or pre-solution pass. Only a plain nominal lookup reuses the cache.
        If (Not NominalRealMatrixFull OrElse Not NominalType OrElse (Not MechanismList1 Is Nothing AndAlso (MechanismList1.InitializeFlag OrElse MechanismList1.PreSolutionFlag))) Then
            Dim child As XmlElement
            ' Requires the chosen element to exist and its first child to be an element.
            child = CType(PointerToSParams.FirstChild, XmlElement)
            Dim myFileDoc As New XmlDocument()
            Dim xmlDeclaration As XmlDeclaration = myFileDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
            myFileDoc.AppendChild(xmlDeclaration)
            Dim nodeImported As XmlNode = myFileDoc.ImportNode(child, True)
            myFileDoc.AppendChild(nodeImported)

            Dim FileSupport1 As New FileMeasurementSupport(myFileDoc, Nothing)
            Dim SParams1 As Complex_Number_Class.RealMatrix = FileSupport1.getSParams(MechanismList1, False)
            ' The caller gets a new matrix, and the cache gets a separate instance.
            Dim SParams2 As New Complex_Number_Class.RealMatrix(1, 1, "")
            SParams2.Fill(SParams1)
            If NominalType = True Then
                NominalRealMatrix = New Complex_Number_Class.RealMatrix(1, 1, "")
                NominalRealMatrix.Fill(SParams1)
                NominalRealMatrixFull = True
            End If
            Return SParams2
        Else
            Dim SParams1 As New Complex_Number_Class.RealMatrix(1, 1, "")
            SParams1.Fill(NominalRealMatrix)
            Return SParams1
        End If
    End Function

End Class
