' Holds the saved settings and loaded objects for one uncertainty experiment, and helps build
' model objects from XML. Clone makes a deep copy in two steps. A binary serialization round trip
' copies every serializable field, then each NonSerialized object field that is set is restored by
' calling its own late-bound clone. CreateCascadeElement wraps the children of a cascade element
' in a fresh Parent/Cascade/Controls/CascadeElements document. PickModel lifts the first child of
' an element into its own document and builds a support object, choosing the type by that child's
' element name.
Imports System.IO, System.Windows.Forms, System.Drawing, System.Text, System.Threading, System.Xml, System.Xml.XPath, System.Xml.Serialization
Imports Complex_Number_Class, Complex_Number_Class.Complex, Complex_Number_Class.Mathematics, Complex_Number_Class.Statistics
Imports CustomFormControls



<Serializable()> _
Partial Public Class VNAUncertaintySupport : Implements ICloneable
    Public MechanismListMC, MechanismListCV As Complex_Number_Class.MechanismList
    Public myDocumentation As String = ""
    Public RunCalculationsInParallel As Boolean = False
    Public Binary As Boolean = False
    Public ResultsDirectory_Text As String = "<not yet defined>"
    ''' <summary>
    ''' NonSerialized, so Clone copies this by calling its clone member whenever it is not Nothing.
    ''' </summary>
    <NonSerialized()> Public TLCap As Object = Nothing
    Public myExperimentName As String = ""
    Public MonteCarloAnalysisToolStripMenuItem_Checked As Boolean = False
    Public NumberMonteCarloSimulations_Text As String = "0"
    Public CovarianceAnalysisToolStripMenuItem_Checked As Boolean = False
    Public i1Port As Integer = 0
    ''' <summary>
    ''' Like TLCap, this is held as Object and copied in Clone through a late-bound clone call. Its
    ''' runtime type must therefore expose a clone member.
    ''' </summary>
    <NonSerialized()> Public myCurrentCalibrationEngine As Object
    Public DUTCount As Integer = 0
    ''' <summary>
    ''' NonSerialized array, so Clone rebuilds it element by element. Entries that are Nothing stay
    ''' Nothing at the same index.
    ''' </summary>
    <NonSerialized()> Public DUTMeasurements() As Object
    Public SaveSnP As Boolean = False
    Public VerboseReportingToolStripMenuItem_Checked As Boolean = False
    Public DUTMeasurementNames(), DUTMeasurementPaths() As String
    ''' <summary>
    ''' Although private, this field is still serialized, so Clone copies it along with the public
    ''' path arrays.
    ''' </summary>
    Private DUTRawMeasurementPaths() As String
    Public DUTMeasurementDoc() As String
    Public SaveIQErrorsWithDUTs_Checked As Boolean = False
    ''' <summary>
    ''' Jagged arrays of string arrays, which the formatter copies in full, inner arrays included.
    ''' </summary>
    Public NameListCondLists()(), FileNameListCondLists()() As String
    Public FormAverageOfDUTMeasurementsToolStripMenuItem_Checked As Boolean = False
    Public DUTSuffix As String = ""
    Private AddDCTerms_val As Boolean = False
    Private PM_Port_SelectedIndex As Integer = 0
    Private HPR_Port_SelectedIndex As Integer = 0
    Private WaveNormalization_SelectedIndex As Integer = 0
    Private myInitializationFile As String = ""
    Private TurnOnSmoothingChecked As Boolean = False
    Private TurnOnSmoothingValue As Double = 0.1
    Private PresolutionPath As String = ""
    Private UseOscilloscopeToCalibratePhase As Boolean = False
    Public NumberOfPorts As Integer = 2
    Private AlgorithIsWaveRepresentation As Boolean = False
    Private AlgorithmIsMultiport As Boolean = False
    Private AlgorithmIsOneport As Boolean = False
    Private VNADataType_SelectedIndex As Integer = 0
    Public CalculatesnpFilesFromwnp As Boolean = True
    Private myMenuFile As String = ""
    ''' <summary>
    ''' Serialized with the object. When it holds a value, RealMatrix must be serializable or
    ''' bf.Serialize in Clone throws.
    ''' </summary>
    Private mySwitchTerms As RealMatrix
    Private BeforeCount As Integer = 0
    ''' <summary>
    ''' The Before group of calibration arrays and single objects is NonSerialized, and Clone
    ''' restores each one individually. The name, type and port-connection arrays alongside them are
    ''' serialized and copied automatically.
    ''' </summary>
    <NonSerialized()> Private BeforeCalibrationModels() As Object
    Private BeforeCalibrationModelNames() As String
    Private BeforeCalibrationStdTypes() As String
    <NonSerialized()> Private BeforeCalibrationLengths() As Object
    <NonSerialized()> Private BeforeCalibrationMeasurements() As Object
    Private BeforePort1Connection() As Integer
    Private BeforePort2Connection() As Integer
    <NonSerialized()> Private BeforePMMeasurementW1P As Object
    <NonSerialized()> Private BeforePMEfficiencyComplex As Object
    <NonSerialized()> Private BeforeHPRMeasurementW1P As Object
    <NonSerialized()> Private BeforePMAdapterS2P As Object
    <NonSerialized()> Private BeforeHPRAdapterS2P As Object
    <NonSerialized()> Private BeforePMMismatchS2P As Object
    <NonSerialized()> Private BeforeHPRMismatchS2P As Object
    <NonSerialized()> Private BeforePMW1P As Object
    <NonSerialized()> Private BeforeHPRW1P As Object
    Private AfterCount As Integer = 0
    ''' <summary>
    ''' The After group mirrors the Before group field for field, and Clone handles it the same way.
    ''' </summary>
    <NonSerialized()> Private AfterCalibrationModels() As Object
    Private AfterCalibrationModelNames() As String
    Private AfterCalibrationStdTypes() As String
    <NonSerialized()> Private AfterCalibrationLengths() As Object
    <NonSerialized()> Private AfterCalibrationMeasurements() As Object
    Private AfterPort1Connection() As Integer
    Private AfterPort2Connection() As Integer
    <NonSerialized()> Private AfterPMMeasurementW1P As Object
    <NonSerialized()> Private AfterPMEfficiencyComplex As Object
    <NonSerialized()> Private AfterHPRMeasurementW1P As Object
    <NonSerialized()> Private AfterPMAdapterS2P As Object
    <NonSerialized()> Private AfterHPRAdapterS2P As Object
    <NonSerialized()> Private AfterPMMismatchS2P As Object
    <NonSerialized()> Private AfterHPRMismatchS2P As Object
    <NonSerialized()> Private AfterPMW1P As Object
    <NonSerialized()> Private AfterHPRW1P As Object

    ''' <summary>
    ''' Sets only the experiment and menu file names. Every other field keeps the default declared
    ''' above until callers assign it.
    ''' </summary>
    Public Sub New(ByVal ExperimentName As String, ByVal MenuFile As String)
        myExperimentName = ExperimentName
        myMenuFile = MenuFile
    End Sub

    ''' <summary>
    ''' The copy is deep for serializable fields. For object fields, its depth depends on what each
    ''' object's clone member does.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ms As MemoryStream = New MemoryStream()
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        ' Serialize leaves the stream position at the end. The Seek back to the start is needed,
        ' or Deserialize would read nothing and throw.
        bf.Serialize(ms, Me)
        ms.Seek(0, SeekOrigin.Begin)
        ' Deserialize returns Object. This assignment relies on implicit narrowing conversion, as
        ' do the late-bound clone calls below.
        Dim a As VNAUncertaintySupport = bf.Deserialize(ms)
        ' Each clone call is resolved at run time on the stored object. An object without such a
        ' member raises an exception here rather than at compile time.
        If Not IsNothing(TLCap) Then a.TLCap = TLCap.clone
        If Not IsNothing(myCurrentCalibrationEngine) Then a.myCurrentCalibrationEngine = myCurrentCalibrationEngine.clone
        If Not IsNothing(BeforePMMeasurementW1P) Then a.BeforePMMeasurementW1P = BeforePMMeasurementW1P.clone
        If Not IsNothing(BeforePMEfficiencyComplex) Then a.BeforePMEfficiencyComplex = BeforePMEfficiencyComplex.clone
        If Not IsNothing(BeforeHPRMeasurementW1P) Then a.BeforeHPRMeasurementW1P = BeforeHPRMeasurementW1P.clone
        If Not IsNothing(BeforePMAdapterS2P) Then a.BeforePMAdapterS2P = BeforePMAdapterS2P.clone
        If Not IsNothing(BeforeHPRAdapterS2P) Then a.BeforeHPRAdapterS2P = BeforeHPRAdapterS2P.clone
        If Not IsNothing(BeforePMMismatchS2P) Then a.BeforePMMismatchS2P = BeforePMMismatchS2P.clone
        If Not IsNothing(BeforeHPRMismatchS2P) Then a.BeforeHPRMismatchS2P = BeforeHPRMismatchS2P.clone
        If Not IsNothing(BeforePMW1P) Then a.BeforePMW1P = BeforePMW1P.clone
        If Not IsNothing(BeforeHPRW1P) Then a.BeforeHPRW1P = BeforeHPRW1P.clone
        If Not IsNothing(AfterPMMeasurementW1P) Then a.AfterPMMeasurementW1P = AfterPMMeasurementW1P.clone
        If Not IsNothing(AfterPMEfficiencyComplex) Then a.AfterPMEfficiencyComplex = AfterPMEfficiencyComplex.clone
        If Not IsNothing(AfterHPRMeasurementW1P) Then a.AfterHPRMeasurementW1P = AfterHPRMeasurementW1P.clone
        If Not IsNothing(AfterPMAdapterS2P) Then a.AfterPMAdapterS2P = AfterPMAdapterS2P.clone
        If Not IsNothing(AfterHPRAdapterS2P) Then a.AfterHPRAdapterS2P = AfterHPRAdapterS2P.clone
        If Not IsNothing(AfterPMMismatchS2P) Then a.AfterPMMismatchS2P = AfterPMMismatchS2P.clone
        If Not IsNothing(AfterHPRMismatchS2P) Then a.AfterHPRMismatchS2P = AfterHPRMismatchS2P.clone
        If Not IsNothing(AfterPMW1P) Then a.AfterPMW1P = AfterPMW1P.clone
        If Not IsNothing(AfterHPRW1P) Then a.AfterHPRW1P = AfterHPRW1P.clone
        ' When the source array is Nothing or empty, nothing is assigned. The copy keeps the
        ' Nothing that deserialization gave it, so an empty array in the original becomes Nothing
        ' in the clone.
        If Not IsNothing(DUTMeasurements) Then
            If DUTMeasurements.Count > 0 Then
                ' VB declares arrays by upper bound. With Count = 3, tempDUTMeasurements(2) has
                ' slots 0 to 2, one for each source entry.
                Dim tempDUTMeasurements(DUTMeasurements.Count - 1) As Object
                For dut As Integer = 0 To DUTMeasurements.Count - 1
                    ' Only non-Nothing entries are cloned. Gaps keep their index, so positions
                    ' stay aligned with DUTMeasurementNames and the other parallel arrays.
                    If Not IsNothing(DUTMeasurements(dut)) Then tempDUTMeasurements(dut) = DUTMeasurements(dut).clone
                Next
                a.DUTMeasurements = tempDUTMeasurements
            End If
        End If
        ' The same null, empty and per-entry pattern repeats for each calibration array below.
        If Not IsNothing(BeforeCalibrationModels) Then
            If BeforeCalibrationModels.Count > 0 Then
                Dim tempBeforeCalibrationModels(BeforeCalibrationModels.Count - 1) As Object
                For i As Integer = 0 To BeforeCalibrationModels.Count - 1
                    If Not IsNothing(BeforeCalibrationModels(i)) Then tempBeforeCalibrationModels(i) = BeforeCalibrationModels(i).clone
                Next
                a.BeforeCalibrationModels = tempBeforeCalibrationModels
            End If
        End If
        If Not IsNothing(BeforeCalibrationLengths) Then
            If BeforeCalibrationLengths.Count > 0 Then
                Dim tempBeforeCalibrationLengths(BeforeCalibrationLengths.Count - 1) As Object
                For i As Integer = 0 To BeforeCalibrationLengths.Count - 1
                    If Not IsNothing(BeforeCalibrationLengths(i)) Then tempBeforeCalibrationLengths(i) = BeforeCalibrationLengths(i).clone
                Next
                a.BeforeCalibrationLengths = tempBeforeCalibrationLengths
            End If
        End If
        If Not IsNothing(BeforeCalibrationMeasurements) Then
            If BeforeCalibrationMeasurements.Count > 0 Then
                Dim tempBeforeCalibrationMeasurements(BeforeCalibrationMeasurements.Count - 1) As Object
                For i As Integer = 0 To BeforeCalibrationMeasurements.Count - 1
                    If Not IsNothing(BeforeCalibrationMeasurements(i)) Then tempBeforeCalibrationMeasurements(i) = BeforeCalibrationMeasurements(i).clone
                Next
                a.BeforeCalibrationMeasurements = tempBeforeCalibrationMeasurements
            End If
        End If
        If Not IsNothing(AfterCalibrationModels) Then
            If AfterCalibrationModels.Count > 0 Then
                Dim tempAfterCalibrationModels(AfterCalibrationModels.Count - 1) As Object
                For i As Integer = 0 To AfterCalibrationModels.Count - 1
                    If Not IsNothing(AfterCalibrationModels(i)) Then tempAfterCalibrationModels(i) = AfterCalibrationModels(i).clone
                Next
                a.AfterCalibrationModels = tempAfterCalibrationModels
            End If
        End If
        If Not IsNothing(AfterCalibrationLengths) Then
            If AfterCalibrationLengths.Count > 0 Then
                Dim tempAfterCalibrationLengths(AfterCalibrationLengths.Count - 1) As Object
                For i As Integer = 0 To AfterCalibrationLengths.Count - 1
                    If Not IsNothing(AfterCalibrationLengths(i)) Then tempAfterCalibrationLengths(i) = AfterCalibrationLengths(i).clone
                Next
                a.AfterCalibrationLengths = tempAfterCalibrationLengths
            End If
        End If
        If Not IsNothing(AfterCalibrationMeasurements) Then
            If AfterCalibrationMeasurements.Count > 0 Then
                Dim tempAfterCalibrationMeasurements(AfterCalibrationMeasurements.Count - 1) As Object
                For i As Integer = 0 To AfterCalibrationMeasurements.Count - 1
                    If Not IsNothing(AfterCalibrationMeasurements(i)) Then tempAfterCalibrationMeasurements(i) = AfterCalibrationMeasurements(i).clone
                Next
                a.AfterCalibrationMeasurements = tempAfterCalibrationMeasurements
            End If
        End If
        Return a
    End Function

    ''' <summary>
    ''' The returned Parent element belongs to the new document created here, not to subelem's
    ''' document. Callers reach the document through its OwnerDocument.
    ''' </summary>
    Private Function CreateCascadeElement(ByVal subelem As XmlElement) As XmlElement
        Dim lXmlDocument As New XmlDocument()
        Dim xmlDeclaration As XmlDeclaration = lXmlDocument.CreateXmlDeclaration("1.0", Nothing, Nothing)
        lXmlDocument.AppendChild(xmlDeclaration)
        Dim lParentNode As XmlElement = lXmlDocument.CreateElement("Parent")
        lXmlDocument.AppendChild(lParentNode)
        Dim lCascadeNode As XmlElement = lXmlDocument.CreateElement("Cascade")
        lParentNode.AppendChild(lCascadeNode)
        Dim lControlsNode As XmlElement = lXmlDocument.CreateElement("Controls")
        lCascadeNode.AppendChild(lControlsNode)
        Dim lCascadeElementNode As XmlElement = lXmlDocument.CreateElement("CascadeElements")
        lControlsNode.AppendChild(lCascadeElementNode)
        Dim xmlAttribute As XmlAttribute = lXmlDocument.CreateAttribute("Count")
        ' GetAttribute gives an empty string when Count is missing, so the copied attribute is
        ' always present even if the source lacks it.
        xmlAttribute.Value = subelem.GetAttribute("Count")
        lCascadeElementNode.Attributes.Append(xmlAttribute)
        Dim subel As XmlNodeList = subelem.ChildNodes
        ' Iterating as XmlElement assumes every child is an element. A comment or text child among
        ' them would cause an invalid cast.
        For Each CascadeSubElem As XmlElement In subel
            ' ImportNode is needed because a node from another document cannot be appended
            ' directly. Passing True copies the whole subtree, including attributes.
            Dim ltempnode As XmlNode = lXmlDocument.ImportNode(CascadeSubElem, True)
            lCascadeElementNode.AppendChild(ltempnode)
        Next
        Return lParentNode
    End Function

    ''' <summary>
    ''' PickedModel is passed ByRef. It is set to Nothing when there is no child, and left unchanged
    ''' when the element name is not recognised.
    ''' </summary>
    Private Sub PickModel(ByVal SubElem As XmlElement, ByRef PickedModel As Object, ByVal DLLPath As String)
        ' Only the first child is used, and any later siblings are ignored. If that first child is
        ' a text or comment node, the conversion to XmlElement fails.
        Dim ModelElement As XmlElement = SubElem.FirstChild
        If ModelElement Is Nothing Then
            PickedModel = Nothing
            Exit Sub
        End If
        ' The model element is copied into a standalone document with a declaration. The support
        ' constructors therefore receive a document whose root is the model element itself.
        Dim tempDoc As XmlDocument = New XmlDocument
        Dim xmlDeclaration As XmlDeclaration = tempDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
        tempDoc.AppendChild(xmlDeclaration)
        Dim ModelNode As XmlNode = tempDoc.ImportNode(ModelElement, True)
        tempDoc.AppendChild(ModelNode)
        ' The choice depends only on the element name. For example, a first child named Cascade
        ' produces a CascadeSupport, and both Measurement and CorrectedMeasurement produce a
        ' MeasurementSupport.
        Select Case ModelElement.Name
            Case "Model"
                PickedModel = New ModelSupport(tempDoc, DLLPath, -1)
            Case "Parameter"
                PickedModel = New MechanismSuppport(tempDoc)
            Case "Cascade"
                PickedModel = New CascadeSupport(tempDoc, DLLPath, -1)
            Case "Measurement", "CorrectedMeasurement"
                PickedModel = New MeasurementSupport(tempDoc, DLLPath)
            Case "FileMeasurement"
                ' Unlike the other branches, this constructor gets Nothing in place of DLLPath.
                PickedModel = New FileMeasurementSupport(tempDoc, Nothing)
            Case Else
                ' Only a message is shown. PickedModel keeps whatever value the caller passed in,
                ' so callers cannot detect this case from a Nothing result.
                MsgBox("Error: Did not recognize model type " & ModelElement.Name, MsgBoxStyle.Exclamation, "VNA Uncertainty Support")
        End Select
    End Sub

End Class
