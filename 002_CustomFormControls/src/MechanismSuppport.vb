' Reads one uncertainty mechanism from a document rooted at a Parameter element and turns it into
' a number. The constructor parses the nominal value, unit, limit, dof, distribution and Gaussian
' cutoffs, converting value and limit by the same unit factor, and builds display strings.
' Depending on the flags of the MechanismList passed in, MechanismValue returns the converted
' nominal value, a fixed shift by the scaled limit, or a Monte Carlo draw. The random generator is
' kept between calls and rebuilt on initializing passes.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Xml
Imports System
Imports System.Math
Imports Complex_Number_Class
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.IO

<Serializable()> Public Class MechanismSuppport
    Implements ICloneable

    ''' <summary>
    ''' Built in MechanismValue, and stays Nothing until a call finds this mechanism in a list.
    ''' </summary>
    Dim myRandom As RandomNumbers.RndSet
    Dim myBaseValues As String = ""
    Dim myBaseValue As String = ""
    Dim myDistributionLimit As Double = 0.0
    Dim mydof As Double = 0.0
    Dim myUnits As String = ""
    Dim myDistributionType As String = ""
    Dim myValue As Double = 0.0
    Dim myValueConverted As Double = 0.0
    ''' <summary>
    ''' Multiplies every shift of the limit; it starts at 1.
    ''' </summary>
    Dim SensitivityAnalysisScaleFactor As Double = 1

    Dim DistributionTypeSelectedIndex As Integer = 0
    Dim MechanismRandom As Boolean
    Dim myMechanismName As String = ""
    Dim UpperGaussianLimitS As String = ""
    Dim LowerGaussianLimitS As String = ""
    Dim UpperGaussianLimit As Double = 0
    Dim LowerGaussianLimit As Double = 0
    Dim UnitConversion As Double = 1.0
    Dim dofstring As String = "infinite"

    ''' <summary>
    ''' Slots 0 to 16; the constructor fills slots 2 through 16. Slot 2 holds the value with its
    ''' unit, 3 the +/- limit text and 4 the short distribution name. Slots 5 and 6 hold yes/no
    ''' flags, 7 the descriptive name, 8 the raw value, 9 and 10 the unit and factor, and 11 the raw
    ''' limit. Slot 12 holds the name, 13 and 14 the cutoff texts, 15 the override flag and 16 the
    ''' dof text.
    ''' </summary>
    Dim myListOfValues(16) As String

    Public Sub New(ByVal Doc As XmlDocument)
        Dim theDocumentElement As XmlElement
        theDocumentElement = Doc.DocumentElement
        Dim root As XmlNode
        root = Doc.DocumentElement

        Dim ControlType As XmlElement
        Dim value As String
        ' Paths are absolute, so the document element must be Parameter. The dof element is the
        ' only one read here that may be missing.
        ControlType = root.SelectSingleNode("/Parameter/Controls/MechanismValue")
        value = ControlType.GetAttribute("ControlText")
        myValue = ValInternational(value)
        myBaseValue = value
        myListOfValues(2) = value
        myListOfValues(8) = value

        ControlType = root.SelectSingleNode("/Parameter/MenuStripTextBoxes/UpperGaussianLimit")
        UpperGaussianLimitS = ControlType.GetAttribute("Text")
        myListOfValues(13) = UpperGaussianLimitS
        ' The cutoff text is kept as typed. The numeric cutoff stays 0 when the text does not
        ' parse, and a cutoff of 0 is later ignored.
        If IsNumericInternational(UpperGaussianLimitS) Then
            UpperGaussianLimit = ValInternational(UpperGaussianLimitS)
        End If
        ControlType = root.SelectSingleNode("/Parameter/MenuStripTextBoxes/LowerGaussianLimit")
        LowerGaussianLimitS = ControlType.GetAttribute("Text")
        myListOfValues(14) = LowerGaussianLimitS
        If IsNumericInternational(LowerGaussianLimitS) Then
            LowerGaussianLimit = ValInternational(LowerGaussianLimitS)
        End If
        ControlType = root.SelectSingleNode("/Parameter/MenuStripItems/OverrideUniqueName")
        myListOfValues(15) = ControlType.GetAttribute("Checked")

        ControlType = root.SelectSingleNode("/Parameter/Controls/Units")
        value = ControlType.GetAttribute("SelectedIndex")
        Dim UnitsIndex As Integer = CInt(Val(value))
        ' Indices 1 to 14 set a factor and a unit label that starts with a space. Index 0 or any
        ' other index keeps factor 1.0 and an empty label. For example, value 5 with index 2 gives
        ' 5 × 0.001 = 0.005.
        Select Case UnitsIndex
            Case 1
                UnitConversion = 1.0 / 100
                myUnits = " cm"
            Case 2
                UnitConversion = 1.0 / 1000
                myUnits = " mm"
            Case 3
                UnitConversion = 1.0 / 1000000
                myUnits = " um"
            Case 4
                UnitConversion = 1.0
                myUnits = " GHz"
            Case 5
                UnitConversion = 1.0 / 1000000000000.0#
                myUnits = " pF"
            Case 6
                UnitConversion = 1.0 / 1000000000.0#
                myUnits = " nH"
            Case 7
                UnitConversion = 1.0
                myUnits = " ohms"
            Case 8
                UnitConversion = 1.0
                myUnits = " mho"
            Case 9
                UnitConversion = 1.0 / 10000000000.0#
                myUnits = " pF/cm"
            Case 10
                UnitConversion = 1.0
                myUnits = " ns"
            Case 11
                UnitConversion = 1.0 / 1000.0#
                myUnits = " ps"
            Case 12
                UnitConversion = 1.0 / 1000.0#
                myUnits = " mV"
            Case 13
                UnitConversion = 1.0 / 1000.0#
                myUnits = " mA"
            Case 14
                UnitConversion = 1.0
                myUnits = " mW"
        End Select
        myValueConverted = myValue * UnitConversion
        ' The label already starts with a space, so slot 2 reads "5  mm" with two spaces.
        myListOfValues(2) = myListOfValues(2) + " " + myUnits
        myListOfValues(9) = myUnits
        myListOfValues(10) = UnitConversion.ToString

        ControlType = root.SelectSingleNode("/Parameter/Controls/MechanismName")
        value = ControlType.GetAttribute("ControlText")
        myMechanismName = value
        myListOfValues(12) = myMechanismName
        ControlType = root.SelectSingleNode("/Parameter/Controls/MakeMeRandom")
        value = ControlType.GetAttribute("Checked")
        MechanismRandom = (value = "True")
        myListOfValues(5) = "no"
        If MechanismRandom Then
            myListOfValues(5) = "yes"
        End If
        ControlType = root.SelectSingleNode("/Parameter/Controls/AllowCalAlgToVary")
        value = ControlType.GetAttribute("Checked")
        myListOfValues(6) = "no"
        If value = "True" Then
            myListOfValues(6) = "yes"
        End If
        ControlType = root.SelectSingleNode("/Parameter/Controls/DescriptiveName")
        value = ControlType.GetAttribute("ControlText")
        myListOfValues(7) = value

        ControlType = root.SelectSingleNode("/Parameter/Controls/DistributionType")
        value = ControlType.GetAttribute("SelectedIndex")
        DistributionTypeSelectedIndex = CInt(Val(value))
        ControlType = root.SelectSingleNode("/Parameter/Controls/DistributionLimits")
        value = ControlType.GetAttribute("ControlText")
        ' The limit is scaled by the value's factor, so 0.1 with index 2 is stored as 0.0001.
        ' Slots 3 and 11 keep the typed text.
        myDistributionLimit = UnitConversion * ValInternational(value)
        myBaseValue += " " + myUnits
        myBaseValues = myBaseValue + "  [+/- " + value + " " + myUnits

        myListOfValues(3) = "+/- " + value + " " + myUnits
        myListOfValues(11) = value

        ControlType = root.SelectSingleNode("/Parameter/Controls/dof")
        ' Slot 16 stays Infinite unless the dof text parses to a positive number. The numeric dof
        ' still takes any parsed value, so a negative entry is stored while shown as Infinite.
        mydof = 0.0
        myListOfValues(16) = "Infinite"
        If Not IsNothing(ControlType) Then
            value = ControlType.GetAttribute("ControlText")
            If IsNumericInternational(value) Then
                mydof = ValInternational(value)
                If mydof > 0.0 Then
                    myListOfValues(16) = value
                End If
            End If
        End If

        Select Case DistributionTypeSelectedIndex
            Case 0
                myDistributionType = "rectangular distribution"
                myListOfValues(4) = "rectangular"
            Case 1
                myDistributionType = "arc-sine distribution"
                myListOfValues(4) = "arc-sine"
            Case 2
                myDistributionType = "binary distribution"
                myListOfValues(4) = "binary"
            Case 3
                myDistributionType = "Gaussian distribution"
                myListOfValues(4) = "Gaussian"
            Case 4
                myDistributionType = "radius of 2-D uniform distribution"
                myListOfValues(4) = "uniform-radius"
            Case 5
                myDistributionType = "radius of 2-D Gaussian distribution"
                myListOfValues(4) = "Gaussian-radius"
        End Select
        ' Example: "5  mm  [+/- 0.1  mm random error with rectangular distribution]".
        If MechanismRandom Then
            myBaseValues = myBaseValues + " random error with " + myDistributionType + "]"
        Else
            myBaseValues = myBaseValues + " error with " + myDistributionType + "]"

        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Copies the whole object through a binary round trip. No field is marked non-serialized,
        ' so nothing is rebuilt afterward.
        Dim stream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        formatter.Serialize(stream, Me)
        stream.Seek(0, SeekOrigin.Begin)
        Return formatter.Deserialize(stream)
    End Function

    Public ReadOnly Property getConditionSupport() As ConditionSupport
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property BaseValues() As String
        Get
            Return myBaseValues
        End Get
    End Property

    Public ReadOnly Property BaseValue() As String
        Get
            Return myBaseValue
        End Get
    End Property
    ''' <summary>
    ''' Returns a new array on each call, so callers cannot change the stored slots.
    ''' </summary>
    Public ReadOnly Property ListOfValues() As String()
        Get
            Dim TemporaryList(16) As String
            Dim i As Integer
            For i = 0 To 16
                TemporaryList(i) = myListOfValues(i)
            Next
            Return TemporaryList
        End Get
    End Property

    ''' <summary>
    ''' One row per frequency: column 1 holds the frequency list and column 2 the MechanismValue
    ''' result on every row. Column 3 is not set here.
    ''' </summary>
    Public Function myBase1Result(ByVal MechanismList1 As Complex_Number_Class.MechanismList) As RealMatrix
        Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, "")
        SParams.Vector(1) = MechanismList1.FrequencyList
        Dim Mvalue As Double = MechanismValue(MechanismList1)
        For f = 1 To SParams.NRows
            SParams(f, 2) = Mvalue
        Next
        Return SParams
    End Function

    Public ReadOnly Property DistributionLimit() As Double
        Get
            Return myDistributionLimit
        End Get
    End Property

    Public ReadOnly Property dof() As Double
        Get
            Return mydof
        End Get
    End Property

    Public Function getSParams(Optional ByVal MechanismList1 As MechanismList = Nothing) As RealMatrix
    End Function

    Public Function MechanismValue(Optional ByVal MechanismList1 As MechanismList = Nothing) As Double
        Dim Bound As Double = 0.0
        Dim PerturbedValue As Double = 0.0

        ' Fixed shift used in perturbed runs that are not Monte Carlo. The limit is divided by √3
        ' for rectangular and by √2 for arc-sine, and used as is for binary, Gaussian and
        ' uniform-radius. For Gaussian-radius it is multiplied by the square root of a fixed
        ' constant. Example: a rectangular limit of 0.0001 gives about 5.77E-5, so 0.005 becomes
        ' about 0.0050577.
        Select Case DistributionTypeSelectedIndex
            Case 0
                Bound = myDistributionLimit / Math.Sqrt(3.0)
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
            Case 1
                Bound = myDistributionLimit / Math.Sqrt(2.0)
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
            Case 2
                Bound = myDistributionLimit
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
            Case 3
                Bound = myDistributionLimit
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
            Case 4
                Bound = myDistributionLimit
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
            Case 5
                Bound = myDistributionLimit * Math.Sqrt(0.42920367320510344)
                PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound

        End Select
        ' Without a list, the shift computed above is discarded.
        If MechanismList1 Is Nothing Then
            Return myValueConverted
        End If
        Dim TrialName As String
        TrialName = myMechanismName
        ' Same naming rule that ExternalReadInMechanismsFromXML uses when it adds random
        ' mechanisms.
        If MechanismRandom Then TrialName += MechanismList1.ExperimentName
        Dim i As Integer = -1
        i = MechanismList1.Index(TrialName)
        If i >= 0 Then
            ' The generator is built during initialization (or on first use). Uniform-radius reuses code 1 (the
            ' rectangular code) and Gaussian-radius reuses code 4 (the Gaussian code), so each
            ' radius below is built from two such draws.
            If MechanismList1.InitializeFlag OrElse myRandom Is Nothing Then
                Dim DistributionType As Integer
                DistributionType = DistributionTypeSelectedIndex + 1
                If DistributionTypeSelectedIndex = 4 Then
                    DistributionType = 1
                End If
                If DistributionTypeSelectedIndex = 5 Then
                    DistributionType = 4
                End If
                Dim MechanismDOF As Double
                ' The generator's degrees of freedom come from the list entry, not from this
                ' object's dof field.
                MechanismDOF = MechanismList1.dof(i)
                myRandom = New RandomNumbers.RndSet(TrialName, DistributionType, MechanismDOF)
            End If
            If Not MechanismList1.InitializeFlag Then
                ' Reseeded on every call from the name plus Pointer. A support that saw no
                ' initializing call gets its generator made just above.
                myRandom.ResetSeed(TrialName + MechanismList1.Pointer.ToString)
            End If
        End If
        ' An initializing pass, or a name the list lacks, returns the nominal value.
        If i >= 0 And Not MechanismList1.InitializeFlag Then
            If MechanismList1.IsPerturbed(i) = True Then

                Dim r As Double = 0.0
                If MechanismList1.IsMonteCarloSimulation Then
                    Dim GaussianRadius As Double
                    ' Each Continue Do rejects the sample and draws again; Exit Do accepts it.
                    Do
                        r = myRandom.Out(0)
                        Select Case DistributionTypeSelectedIndex
                            Case 3
                                ' Gaussian draws outside the cutoffs are redrawn: with an upper
                                ' cutoff of 2, a draw of 2.3 is rejected. A cutoff of 0, or text
                                ' that does not parse, sets no limit on that side.
                                If IsNumericInternational(UpperGaussianLimitS) Then
                                    If UpperGaussianLimit > 0 Then
                                        If r > UpperGaussianLimit Then
                                            Continue Do
                                        End If
                                    End If
                                End If
                                If IsNumericInternational(LowerGaussianLimitS) Then
                                    If LowerGaussianLimit > 0 Then
                                        If r < -LowerGaussianLimit Then
                                            Continue Do
                                        End If
                                    End If
                                End If
                            Case 4

                                ' Two draws form a point, and points outside the unit circle are
                                ' rejected, so the accepted radius lies between 0 and 1.
                                Dim y As Double
                                y = myRandom.Out(0)
                                GaussianRadius = Math.Sqrt(r * r + y * y)
                                If GaussianRadius > 1.0 Then
                                    Continue Do
                                End If
                                r = GaussianRadius
                            Case 5
                                Dim y As Double
                                y = myRandom.Out(0)
                                GaussianRadius = Math.Sqrt(r * r + y * y)
                                ' Only the upper cutoff applies here, and it is inactive while it
                                ' is 0.
                                If UpperGaussianLimit > 0 Then
                                    If GaussianRadius > UpperGaussianLimit Then
                                        Continue Do
                                    End If
                                End If
                                r = GaussianRadius
                            Case Else
                        End Select
                        Exit Do
                    Loop
                    ' The draw replaces the fixed shift. Rectangular, arc-sine and binary use the
                    ' first draw unchanged.
                    Bound = myDistributionLimit * r
                    PerturbedValue = myValueConverted + SensitivityAnalysisScaleFactor * Bound
                End If
            Else
                PerturbedValue = myValueConverted
            End If
            ' A forced value overrides every result above, including a random draw.
            If MechanismList1.ForceNewValue(i) = True Then
                PerturbedValue = MechanismList1.NewValue(i)
            End If

            Return PerturbedValue
        Else
            Return myValueConverted
        End If
    End Function
End Class
