' Fills a MechanismList from an XML tree in two phases. First it adds one entry for each Parameter
' element outside PerturbedSParams, then entries for each CorrectedMeasurement and Measurement
' element found below the root. A Parameter marked random gets the list's ExperimentName appended
' to its name, the same lookup name that MechanismSuppport builds. StoreValuesToCash runs after
' all parameters and before any measurement entry.
Imports System.Windows.Forms
Imports System.Xml
Imports System
Imports Microsoft.VisualBasic
Imports Complex_Number_Class
Public Module MechanismListModule
    Public Sub ExternalReadInMechanismsFromXML(ByVal RootElement As XmlElement, ByRef MechanismList1 As Complex_Number_Class.MechanismList)
        Dim List As XmlNodeList
        ' The path is relative, so only descendants of RootElement are read. Parameters nested in
        ' PerturbedSParams are skipped here.
        List = RootElement.SelectNodes(".//Parameter[not(ancestor::PerturbedSParams)]")
        Dim PM As XmlElement
        Dim Control As XmlElement
        Dim value As String
        For Each PM In List
            Dim Doc As XmlDocument
            Control = PM.SelectSingleNode("Controls/MechanismName")
            value = Control.GetAttribute("ControlText")
            Dim name As String = value
            Control = PM.SelectSingleNode("Controls/MakeMeRandom")
            value = Control.GetAttribute("Checked")
            If value = "True" Then
                name = name + MechanismList1.ExperimentName
            End If
            Control = PM.SelectSingleNode("Controls/AllowCalAlgToVary")
            value = Control.GetAttribute("Checked")
            Dim AllowCalButton As Boolean
            AllowCalButton = (value = "True")
            Dim ParamElement As XmlElement
            Dim DistributionLimit As Double
            ParamElement = PM.SelectSingleNode("Controls/DistributionLimits")
            DistributionLimit = 1.0
            If Not IsNothing(ParamElement) Then
                value = ParamElement.GetAttribute("ControlText")
                If IsNumeric(value) Then DistributionLimit = Val(value)
            End If
            ParamElement = PM.SelectSingleNode("Controls/dof")
            Dim dof As Double = 0.0
            If Not IsNothing(ParamElement) Then
                value = ParamElement.GetAttribute("ControlText")
                If IsNumeric(value) Then dof = Val(value)
            End If
            ' The Parameter is copied as the root of its own document so that MechanismSuppport's
            ' absolute /Parameter paths resolve. MechanismValue called without a list returns the
            ' unit-converted nominal value, and the limit it gives is unit-converted too.
            If AllowCalButton Then
                Doc = New XmlDocument()
                Dim xmlDeclaration As XmlDeclaration = Doc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                Doc.AppendChild(xmlDeclaration)
                Dim nodeImported As XmlNode = Doc.ImportNode(PM, True)
                Doc.AppendChild(nodeImported)
                Dim ValueCalculator As New MechanismSuppport(Doc)
                Dim value1 As Double = ValueCalculator.MechanismValue()
                Dim DistributionLimit1 As Double = ValueCalculator.DistributionLimit
                Dim dof1 As Double = ValueCalculator.dof
                MechanismList1.AddName(name, AllowCalButton, 0, value1, DistributionLimit1, dof1)
            Else
                ' Otherwise the value is 0.0, and the limit and dof come straight from the control
                ' text with no unit conversion. They default to 1.0 and 0.0 when the text is
                ' missing or not numeric.
                MechanismList1.AddName(name, AllowCalButton, 0, 0.0, DistributionLimit, dof)
            End If
        Next
        MechanismList1.StoreValuesToCash()
        List = RootElement.GetElementsByTagName("CorrectedMeasurement")
        Dim s1 As XmlElement
        For Each s1 In List
            AddMeas(s1, MechanismList1)
        Next
        List = RootElement.GetElementsByTagName("Measurement")
        Dim s As XmlElement
        For Each s In List
            AddMeas(s, MechanismList1)
        Next

    End Sub

    ''' <summary>
    ''' In Monte Carlo mode, adds one entry under the measurement name whose third argument is the
    ''' MonteCarloPerturbedSParams count. MeasurementSupport.getSParams wraps its sub-index against
    ''' that count. Otherwise, adds one entry per PerturbedSParams item and does not add the
    ''' measurement name itself.
    ''' </summary>
    Private Sub AddMeas(ByVal ControlType As XmlElement, ByRef MechanismList1 As Complex_Number_Class.MechanismList)
        Dim ValuesControl As XmlElement
        Dim Control As XmlElement
        Dim value As String
        Dim i, count As Integer
        Control = ControlType.SelectSingleNode("Controls/MeasurementName")
        value = Control.GetAttribute("ControlText")
        Dim name As String
        name = value
        If MechanismList1.IsMonteCarloSimulation Then
            ValuesControl = ControlType.SelectSingleNode("Controls/MonteCarloPerturbedSParams")
            value = ValuesControl.GetAttribute("Count")
            count = CInt(Val(value))
            MechanismList1.AddName(name, False, count, 0, 1.0E-24, 0)
        Else
            ValuesControl = ControlType.SelectSingleNode("Controls/PerturbedSParams")
            Dim ControlElement As XmlElement
            Dim Count1 As Integer
            value = ValuesControl.GetAttribute("Count")
            Count1 = CInt(Val(value))
            For i = 0 To Count1 - 1
                ' MeasurementSupport.getSParams later matches these sub-item names to pick a
                ' perturbed data set. The limits come from the Parameter nested in the sub-item,
                ' with the defaults used above.
                ControlElement = ValuesControl.SelectSingleNode("Item[@Index='" + i.ToString + "']/SubItem[@Index='2']")
                name = ControlElement.GetAttribute("Text")
                Dim ParamElement As XmlElement
                Dim DistributionLimit As Double
                ParamElement = ControlElement.SelectSingleNode("Parameter/Controls/DistributionLimits")
                DistributionLimit = 1.0
                If Not IsNothing(ParamElement) Then
                    value = ParamElement.GetAttribute("ControlText")
                    If IsNumeric(value) Then DistributionLimit = Val(value)
                End If
                ParamElement = ControlElement.SelectSingleNode("Parameter/Controls/dof")
                Dim dof As Double = 0.0
                If Not IsNothing(ParamElement) Then
                    value = ParamElement.GetAttribute("ControlText")
                    If IsNumeric(value) Then dof = Val(value)
                End If
                MechanismList1.AddName(name, False, 0, 0, DistributionLimit, dof)
            Next
        End If
    End Sub


End Module
