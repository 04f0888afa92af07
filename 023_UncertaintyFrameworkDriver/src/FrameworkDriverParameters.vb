Imports System.Xml
Imports CustomFormControls
Imports Complex_Number_Class

''' <summary>
''' Residual parameters of a post processor that estimates its uncertainty from the residuals of a
''' fit, and the documentation of the input measurements.
''' </summary>
Partial Public Class FrameworkDriver
    ''' <summary>
    ''' Creates one mechanism per residual parameter, named ExperimentName_Residual1,
    ''' ExperimentName_Residual2, ... Each is a Gaussian error of nominal value 0 and standard
    ''' deviation 1 with NDegreesOfFreedom degrees of freedom, truncated at +/- GaussianLimit. The
    ''' names are added to both mechanism lists, so the Monte-Carlo list draws them and the
    ''' sensitivity list steps each by one standard deviation.
    ''' </summary>
    Private Function CreateParameters(ByVal ExperimentName As String, ByVal NResidualParameters As Integer, ByVal GaussianLimit As Double, ByVal NDegreesOfFreedom As Double, ByRef MechanismList1 As MechanismList, ByRef MechanismList2 As MechanismList) As MechanismSuppport()
        Dim Parameters(NResidualParameters - 1) As MechanismSuppport
        Dim dofText As String = "Infinite"
        If NDegreesOfFreedom > 0 Then dofText = NDegreesOfFreedom.ToString(Globalization.CultureInfo.InvariantCulture)
        Dim LimitText As String = GaussianLimit.ToString(Globalization.CultureInfo.InvariantCulture)
        For i = 0 To NResidualParameters - 1
            Dim myName As String = ExperimentName & "_Residual" & (i + 1).ToString
            Dim Doc As New XmlDocument
            Doc.LoadXml("<Parameter><Controls>" &
                        "<MechanismValue ControlText=""0"" />" &
                        "<Units SelectedIndex=""0"" />" &
                        "<MechanismName ControlText="""" />" &
                        "<MakeMeRandom Checked=""False"" />" &
                        "<AllowCalAlgToVary Checked=""False"" />" &
                        "<DescriptiveName ControlText="""" />" &
                        "<DistributionType SelectedIndex=""3"" />" &
                        "<DistributionLimits ControlText=""1"" />" &
                        "<dof ControlText="""" />" &
                        "</Controls><MenuStripTextBoxes>" &
                        "<UpperGaussianLimit Text="""" />" &
                        "<LowerGaussianLimit Text="""" />" &
                        "</MenuStripTextBoxes><MenuStripItems>" &
                        "<OverrideUniqueName Checked=""False"" />" &
                        "</MenuStripItems></Parameter>")
            Dim Root As XmlElement = Doc.DocumentElement
            CType(Root.SelectSingleNode("Controls/MechanismName"), XmlElement).SetAttribute("ControlText", myName)
            CType(Root.SelectSingleNode("Controls/DescriptiveName"), XmlElement).SetAttribute("ControlText", "Residual " & (i + 1).ToString & " of experiment " & ExperimentName)
            CType(Root.SelectSingleNode("Controls/dof"), XmlElement).SetAttribute("ControlText", dofText)
            CType(Root.SelectSingleNode("MenuStripTextBoxes/UpperGaussianLimit"), XmlElement).SetAttribute("Text", LimitText)
            CType(Root.SelectSingleNode("MenuStripTextBoxes/LowerGaussianLimit"), XmlElement).SetAttribute("Text", LimitText)
            Parameters(i) = New MechanismSuppport(Doc)
            MechanismList1.AddName(myName, False, 0, 0.0#, 1.0#, NDegreesOfFreedom)
            MechanismList2.AddName(myName, False, 0, 0.0#, 1.0#, NDegreesOfFreedom)
        Next
        ' The lists cached their values after reading the menu's mechanisms; the cache has to
        ' cover the names added here as well.
        MechanismList1.StoreValuesToCash()
        MechanismList2.StoreValuesToCash()
        Return Parameters
    End Function

    ''' <summary>
    ''' Fills ParameterValues with the value each residual parameter takes for the current state of
    ''' the mechanism list: 0 for the nominal run, a random draw in a Monte-Carlo run and one
    ''' standard deviation for the mechanism a sensitivity run perturbs.
    ''' </summary>
    Private Sub GetParameters(ByRef ParameterValues() As Double, ByVal MechanismList1 As MechanismList, ByVal Parameters() As MechanismSuppport)
        ReDim ParameterValues(Parameters.Length - 1)
        For i = 0 To Parameters.Length - 1
            ParameterValues(i) = Parameters(i).MechanismValue(MechanismList1)
        Next
    End Sub

    ''' <summary>
    ''' Returns the documentation text stored in the (corrected) measurement embedded at XPath, or ""
    ''' when the measurement holds none.
    ''' </summary>
    Private Function GetMeasurementDocumentation(ByVal RootElem As XmlElement, ByVal XPath As String) As String
        Dim DocElem As XmlElement = RootElem.SelectSingleNode(XPath & "/Controls/MeasurementDocumentation")
        If IsNothing(DocElem) Then Return ""
        Dim myText As String = DocElem.GetAttribute("ControlText")
        If myText = "" Then Return ""
        Return myText & vbCrLf
    End Function
End Class

Partial Public Class FrameworkDriver
    Private myErrorReport As String = ""
    ''' <summary>
    ''' The errors the mechanism lists reported in the last post-processor run ("" when none), for
    ''' the program's error list.
    ''' </summary>
    Public ReadOnly Property ErrorReport() As String
        Get
            Return myErrorReport
        End Get
    End Property
End Class
