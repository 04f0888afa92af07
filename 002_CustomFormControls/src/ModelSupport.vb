' Builds two-port scattering-parameter responses for a measurement model by chaining sequence
' elements. Each element's two-argument getSParams builds a matrix holding only the frequency
' column and hands it to its three-argument overload. That overload reads an array of mechanism
' values and either cascades its own response with the incoming parameters or perturbs them
' directly. ModelSupport reads a model description from XML and builds one support object per
' mechanism. On each evaluation it collects their values in index order, passes them to a
' late-bound model object, and can report the result as a difference from a baseline captured on
' an initialize pass. Noise_White, Antenna_Separation and ModelSupport copy themselves by a binary
' serialization round-trip.
Imports Complex_Number_Class
Imports System.Xml
Imports System.Drawing
Imports Agilent.SA.Vsa
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Module ModelModule
#Region " Sequence Operators (1 to 99)"
    ''' <summary>
    ''' Sequence element 1: A simple operator that adds white noise from the samplers of the VNA to the scattering parameters. The noise level is set relative to the incident signal on the scattering-paramter matrix. The seed is a parameter that has a non-zero standard deviation. The Gaussians are truncated at the supplied Gaussian Limit. The white noise is only propagated through the Monte-Carlo analysis. The sensitivity analysis ignores the white noise.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Noise_White
        Implements ICloneable
        ''' <summary>
        ''' Draws four values from the shared generator, each truncated at GaussianLimit. The caller
        ''' uses them in order as the real and imaginary parts of an additive term, then of a term
        ''' in the denominator.
        ''' </summary>
        Private Function GetRandoms(ByRef RandomValue As RandomNumbers.RndSet, ByVal GaussianLimit As Double) As Double()
            Dim X(3) As Double
            For Index As Integer = 0 To 3
                X(Index) = RandomValue(0, GaussianLimit, GaussianLimit)
            Next
            Return X
        End Function

#Region " ICloneable "
        ''' <summary>
        ''' Makes a deep copy by serializing to memory and reading it back. Every field must be
        ''' serializable for this to work.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As MemoryStream = New MemoryStream
            Dim formatter As BinaryFormatter = New BinaryFormatter
            formatter.Serialize(stream, Me)
            ' The stream must be rewound to the start before deserializing, or nothing would be
            ' read.
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
#End Region

#Region " IBase Interface "

        ''' <summary>
        ''' Holds the labels of the three mechanism values. Their order matches the indices that
        ''' getSParams reads from MechValues.
        ''' </summary>
        Private myNameList(2) As String
        Public Sub New()
            myNameList(0) = "Noise level relative to a wave (dB)"
            myNameList(1) = "Random seed generator"
            myNameList(2) = "Gaussian limit (typically 3.0)"
        End Sub
        ''' <summary>
        ''' Reports the element as transmissive. ModelSupport uses this in differential mode to add
        ''' 1 to the transmission terms.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"A simple operator that adds white noise from the samplers of the VNA to the scattering parameters. The noise level is set relative to the incident signal on the scattering-paramter matrix. The seed is a parameter that has a non-zero standard deviation. The Gaussians are truncated at the supplied Gaussian Limit. The white noise is only propagated through the Monte-Carlo analysis. The sensitivity analysis ignores the white noise.", Nothing, "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "White sampler noise"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property

        ''' <summary>
        ''' Builds a matrix with only the frequency column filled and prepared by
        ''' InitializeAsSParams, then delegates to the three-argument overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            ' Nine columns hold one frequency column plus real and imaginary parts for the four
            ' two-port terms.
            Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams1.Vector(1) = MechanismList1.FrequencyList

            SParams1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams1.Vector(1) = MechanismList1.FrequencyList
            Dim SM As New ComplexMatrix(2, 2)

            Dim NoiseLevelRelativeToIncidentWavedB As Double = MechValues(0)
            ' Converts dB to a linear amplitude and splits it equally over the real and imaginary
            ' parts. Abs makes +40 and -40 dB the same: 10^(-2)/sqrt(2) is about 0.00707.
            Dim NoiseLevelPerCompnentRelativeToIncidentWave As Double = 10 ^ (-Math.Abs(NoiseLevelRelativeToIncidentWavedB) / 20) / Math.Sqrt(2)
            ' The seed is passed to RndSet as the text of the mechanism value.
            Dim Seed As String = MechValues(1).ToString
            Dim SeedGeneratorIndex As Integer = 4 '4 is the default RndSet used for this purpose in my RandomGaussian code.

            ' A new generator is built from the seed on every call.
            Dim RandomValue As New RandomNumbers.RndSet(Seed, SeedGeneratorIndex, 0)
            Dim GaussianLimit = MechValues(2)
            For Index As Integer = 1 To SParams1.NRows
                SM = SParamsIn.SMatrix(Index)
                ' Noise is applied only on Monte-Carlo passes that are not initialize passes. In
                ' every other case the incoming matrix is copied through unchanged.
                If MechanismList1.InitializeFlag = False And MechanismList1.IsMonteCarloSimulation = True Then
                    Dim X() As Double = GetRandoms(RandomValue, GaussianLimit)
                    ' Each term becomes (S + a + jb) / (1 + c + jd), using the four draws. This
                    ' perturbs S both additively and by a gain error near 1.
                    SM(1, 1) = (SM(1, 1) + toComplex(NoiseLevelPerCompnentRelativeToIncidentWave * X(0), NoiseLevelPerCompnentRelativeToIncidentWave * X(1))) / toComplex(1 + NoiseLevelPerCompnentRelativeToIncidentWave * X(2), NoiseLevelPerCompnentRelativeToIncidentWave * X(3))
                    ' Draws are taken in the order S11, S21, S12, S22. Reordering these lines
                    ' changes which random values land on which term for a given seed.
                    X = GetRandoms(RandomValue, GaussianLimit)
                    SM(2, 1) = (SM(2, 1) + toComplex(NoiseLevelPerCompnentRelativeToIncidentWave * X(0), NoiseLevelPerCompnentRelativeToIncidentWave * X(1))) / toComplex(1 + NoiseLevelPerCompnentRelativeToIncidentWave * X(2), NoiseLevelPerCompnentRelativeToIncidentWave * X(3))
                    X = GetRandoms(RandomValue, GaussianLimit)
                    SM(1, 2) = (SM(1, 2) + toComplex(NoiseLevelPerCompnentRelativeToIncidentWave * X(0), NoiseLevelPerCompnentRelativeToIncidentWave * X(1))) / toComplex(1 + NoiseLevelPerCompnentRelativeToIncidentWave * X(2), NoiseLevelPerCompnentRelativeToIncidentWave * X(3))
                    X = GetRandoms(RandomValue, GaussianLimit)
                    SM(2, 2) = (SM(2, 2) + toComplex(NoiseLevelPerCompnentRelativeToIncidentWave * X(0), NoiseLevelPerCompnentRelativeToIncidentWave * X(1))) / toComplex(1 + NoiseLevelPerCompnentRelativeToIncidentWave * X(2), NoiseLevelPerCompnentRelativeToIncidentWave * X(3))
                End If
                SParams1.SMatrix(Index) = SM
            Next
            Return SParams1
        End Function

#End Region

    End Class
    ''' <summary>
    ''' Sequence element 2: TwoPort model for the free-space propagation of an EM wave with a propagation distance r.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Antenna_Separation
        Implements ICloneable
#Region " ICloneable "
        ''' <summary>
        ''' Same serialization round-trip deep copy as in Noise_White.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As MemoryStream = New MemoryStream
            Dim formatter As BinaryFormatter = New BinaryFormatter
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
#End Region

#Region " IBase Interface "

        Private myNameList(0) As String
        Public Sub New()
            myNameList(0) = "Distance r between antennas"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Scattering-parameter matrix corresponding to free-space separation between antennas of a distaance r.", Nothing, "Authored by Alex Morgan and Sam Carter."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Free-space antenna separation"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        ''' <summary>
        ''' Seeds a frequency-only matrix prepared by InitializeAsSParams and passes it as the input
        ''' to cascade with.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams1.Vector(1) = MechanismList1.FrequencyList

            SParams1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams1.Vector(1) = MechanismList1.FrequencyList

            ' The separation r sits in the denominator of the transmission term, so it must be
            ' non-zero.
            Dim rr As Double = MechValues(0)
            Dim SM As New ComplexMatrix(2, 2)

            For Index As Integer = 1 To SParams1.NRows
                Dim f_GHz As Double = SParams1(Index, 1)
                ' For f_GHz = 1, beta = 2π / 0.2997925, which is about 20.96.
                Dim beta = 2 * Math.PI * f_GHz / 0.2997925
                ' S21 has phase -beta·r and amplitude 1/(2·beta·r). At 1 GHz and r = 1 that is
                ' about 1/41.9, or 0.0239. S11 and S22 are never assigned, so they keep whatever
                ' the new ComplexMatrix holds.
                SM(2, 1) = Exp(toComplex(0, -beta * rr)) / (2 * beta * rr)
                ' The path is reciprocal, so S12 equals S21.
                SM(1, 2) = SM(2, 1)
                SParams1.SMatrix(Index) = SM
            Next
            ' The free-space response is joined to the incoming parameters by CascadeSParameters,
            ' so this element chains after earlier ones.
            SParams1 = SParams1.CascadeSParameters(SParamsIn)
            Return SParams1
        End Function

#End Region

    End Class
    '''<summary>
    '''Sequence operator 12: Coupling model of the form Y shunt parallel Y shunt in series with Y shunt.
    '''</summary>
    Partial Public Class Coupling_Y_Parameter
        ''' <summary>
        ''' Reads three capacitance and conductance pairs from MechValues in the order C1, G1, C2,
        ''' G2, C3, G3. It builds a symmetric four-port matrix at each frequency, then cascades it
        ''' with the incoming two-port parameters.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim C1_pF As Double = MechValues(0)
            Dim G1 As Double = MechValues(1)
            Dim C2_pF As Double = MechValues(2)
            Dim G2 As Double = MechValues(3)
            Dim C3_pF As Double = MechValues(4)
            Dim G3 As Double = MechValues(5)
            ' Thirty-three columns hold frequency plus real and imaginary parts for all sixteen
            ' four-port terms.
            Dim SParams4 As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            SParams4.Vector(1) = MechanismList1.FrequencyList
            Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams1.Vector(1) = MechanismList1.FrequencyList
            SParams1.InitializeAsSParams()
            Dim SM As New ComplexMatrix(4, 4)
            Dim Y11 As Complex
            Dim Y22 As Complex
            Dim Determinant As Complex
            For Index As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Frequency is converted from GHz to Hz (times 1e9) and capacitance from pF to F
                ' (times 1e-12). Both parts are normalised to 50 ohm, so 1 pF at 1 GHz gives an
                ' imaginary part of about 0.314.
                Dim Y1 As New Complex(G1 * 50, 2 * Math.PI * MechanismList1.FrequencyList(Index, 1) * 1.0E+9 * C1_pF * 1.0E-12 * 50)
                Dim Y2 As New Complex(G2 * 50, 2 * Math.PI * MechanismList1.FrequencyList(Index, 1) * 1.0E+9 * C2_pF * 1.0E-12 * 50)
                Dim Y3 As New Complex(G3 * 50, 2 * Math.PI * MechanismList1.FrequencyList(Index, 1) * 1.0E+9 * C3_pF * 1.0E-12 * 50)
                ' The diagonal admittances each carry a constant 2 plus their own shunt and the
                ' shared Y3. The determinant of this two-by-two system is the common denominator
                ' for every entry.
                Y11 = toComplex(2, 0) + Y1 + Y3
                Y22 = toComplex(2, 0) + Y2 + Y3
                Determinant = Y11 * Y22 - Y3 * Y3
                ' Check with all admittances zero: Y11 = Y22 = 2 and the determinant is 4. That
                ' gives S11 = 0, S13 = 1 and S21 = 0, so port 1 passes fully to port 3 with no
                ' coupling.
                SM(1, 1) = 2 * Y22 / Determinant - 1
                SM(3, 3) = SM(1, 1)
                SM(2, 1) = 2 * Y3 / Determinant
                SM(1, 2) = SM(2, 1)
                ' The coupling term 2·Y3/D is copied to every port pair that crosses between the
                ' two sides, keeping the matrix symmetric.
                SM(4, 1) = SM(2, 1)
                SM(1, 4) = SM(2, 1)
                SM(3, 2) = SM(2, 1)
                SM(2, 3) = SM(2, 1)
                SM(4, 3) = SM(2, 1)
                SM(3, 4) = SM(2, 1)
                ' S13 differs from S11 only by the missing -1, so S11 = S13 - 1.
                SM(1, 3) = 2 * Y22 / Determinant
                SM(3, 1) = SM(1, 3)
                SM(2, 2) = 2 * Y11 / Determinant - 1
                SM(4, 4) = SM(2, 2)
                SM(2, 4) = 2 * Y11 / Determinant
                SM(4, 2) = SM(2, 4)
                SParams4.SMatrix(Index) = SM
            Next
            ' CascadeSParameters reduces the four-port against the incoming two-port to give the
            ' returned result.
            SParams1 = SParams4.CascadeSParameters(SParamsIn)
            Return SParams1
        End Function
    End Class

#End Region
End Module

''' <summary>
''' Wraps one model together with the mechanisms that feed it, as read from an XML description. It
''' evaluates them together and can subtract a baseline captured on an initialize pass.
''' </summary>
<Serializable()> _
Public Class ModelSupport
    Implements ICloneable
#Region " ICloneable "
    ''' <summary>
    ''' The model and mechanism fields are marked NonSerialized, so they come back as Nothing after
    ''' the round-trip. They are then copied by their own late-bound clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim stream As MemoryStream = New MemoryStream
        Dim formatter As BinaryFormatter = New BinaryFormatter
        formatter.Serialize(stream, Me)
        stream.Seek(0, SeekOrigin.Begin)
        Dim myClone As ModelSupport = DirectCast(formatter.Deserialize(stream), ModelSupport)
        If Not IsNothing(Me.myModel1) Then
            myClone.myModel1 = Me.myModel1.clone()
        End If

        ' Entries that are Nothing stay Nothing in the copied array, so index positions are
        ' preserved.
        If Not IsNothing(Me.myMechanisms) AndAlso Me.myMechanisms.Count > 0 Then
            Dim MList(Me.myMechanisms.Count - 1) As Object
            For Index As Integer = 0 To Me.myMechanisms.Count - 1
                If Not IsNothing(Me.myMechanisms(Index)) Then
                    MList(Index) = Me.myMechanisms(Index).clone
                End If
            Next
            myClone.myMechanisms = MList
        End If
        Return myClone
    End Function
#End Region

    ''' <summary>
    ''' Number of mechanism values expected by the model. It sets the size of both myMechanisms and
    ''' the value array built in getSParams.
    ''' </summary>
    Private MechanismCount As Integer = 0
    Private MechanismName As String = Nothing
    <NonSerialized()> Private myModel1 As Object = Nothing
    <NonSerialized()> Private myMechanisms() As Object
    ''' <summary>
    ''' Baseline result captured on an initialize pass and subtracted in differential mode.
    ''' </summary>
    Private myInitialValue As RealMatrix
    Private myDifferentialChecked As Boolean = False
    ''' <summary>
    ''' Builds the model through myModel, then reads the differential flag and the mechanism list
    ''' from the XML. Each mechanism is stored at the position given by its Index attribute.
    ''' </summary>
    Public Sub New(ByVal Doc As Xml.XmlDocument, ByVal DLLPath As String, Optional ByVal MultipleModelInputIndex As Integer = -1)
        myModel1 = modelModule.myModel(Doc, DLLPath)
        Dim Root As XmlElement = Doc.DocumentElement
        Dim Element As XmlElement
        Element = CType(Root.SelectSingleNode("/Model/Controls/ModelName"), Xml.XmlElement)
        Dim Attr As String = Element.GetAttribute("ControlText")
        ' The DifferentialModel element is optional. When it is missing, differential mode stays
        ' off, and only the exact text "True" turns it on.
        Element = CType(Root.SelectSingleNode("/Model/Controls/DifferentialModel"), Xml.XmlElement)
        If Not Element Is Nothing Then
            Attr = Element.GetAttribute("Checked")
            myDifferentialChecked = (Attr = "True")
        End If
        Element = CType(Root.SelectSingleNode("/Model/Controls/ModelMechanisms"), Xml.XmlElement)
        Attr = Element.GetAttribute("Count")
        ' Val turns non-numeric text into 0, which leaves the model with no mechanisms.
        MechanismCount = CInt(Val(Attr))
        If MechanismCount > 0 Then
            ReDim myMechanisms(MechanismCount - 1)
            For Each myElement As Xml.XmlElement In Element.ChildNodes
                ' This Index is zero-based. A value at or beyond Count is outside the array sized
                ' just above.
                Dim Index As Integer = CInt(Val(myElement.Attributes("Index").Value))
                For Each Child As XmlElement In myElement.ChildNodes
                    ' Only the child whose Index is 1 describes the mechanism. Its first child
                    ' element names the kind and carries the settings.
                    If CInt(Child.Attributes("Index").Value) = 1 Then
                        Dim MechanismName As XmlElement = CType(Child.FirstChild, Xml.XmlElement)
                        ' The mechanism element is imported into a new standalone document with an
                        ' XML declaration, so each support constructor receives a complete
                        ' document.
                        Dim ModifiedDoc As New XmlDocument
                        Dim dec As XmlDeclaration = ModifiedDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                        ModifiedDoc.AppendChild(dec)
                        Dim Node As XmlNode = ModifiedDoc.ImportNode(MechanismName, True)
                        ModifiedDoc.AppendChild(Node)
                        Select Case MechanismName.Name
                            Case "Parameter"
                                myMechanisms(Index) = New MechanismSuppport(ModifiedDoc)
                            Case "SumofParameters"
                                myMechanisms(Index) = New SumOfParametersSupport(ModifiedDoc)
                            Case "FileMeasurement"
                                myMechanisms(Index) = New FileMeasurementSupport(ModifiedDoc, Nothing)
                            Case "Measurement", "CorrectedMeasurement"
                                myMechanisms(Index) = New MeasurementSupport(ModifiedDoc, DLLPath)
                            ' Any unrecognised mechanism kind stops construction with an
                            ' exception.
                            Case Else
                                Throw New ApplicationException("ModelSupport: Mechanism not identified.")
                        End Select 'of type of mechanism connected.
                    End If 'of the index being correct
                Next
            Next
        End If

    End Sub 'for new.

    Public ReadOnly Property getConditionSupport() As ConditionSupport
        Get
            ' Always returns Nothing.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property getResultExtension() As String
        Get
            Return ".s2p"
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the one-argument getSParams.
    ''' </summary>
    Public Function myBase1Result(ByVal MechanismList1 As MechanismList) As RealMatrix
        Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        Return getSParams(MechanismList1)
    End Function


    '''' <summary>
    '''' Used to evaluate the S Parameters with a base1 mechanism list.  There is no uncertainty in the mechansims in getSParams(). 
    '''' </summary>
    '''' <param name="MechanismList1">Base 1 mechanism list</param>
    '''' <returns>RealMatrix containing the s parameters.</returns>
    '''' <remarks>The uncertainty (if this operation is included in the operatios) is ignored.  This computation if very similar to Base1Result, except that getSParams() takes into account of all relationships and linking among the mechanisms.</remarks>

    Public Function getSParams(ByVal MechanismList1 As MechanismList) As RealMatrix
        ' Starts from a frequency-only matrix prepared by InitializeAsSParams, so the model has no
        ' earlier element to cascade onto.
        Dim SParams1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        SParams1.Vector(1) = MechanismList1.FrequencyList
        SParams1.InitializeAsSParams()
        Return getSParams(MechanismList1, SParams1)
    End Function

    ''' <summary>
    ''' Used to evaluate the S Parameters with a base1 mechanism list followed by cascading.  There is no uncertainty in the mechansims in getSParams().  The addition of the SParamsIn.CascadeSParameters() point and first point in the ouput is different than in Base1Result.
    ''' </summary>
    ''' <param name="MechanismList1">Base 1 mechanism list.</param>
    ''' <param name="SParamsIn">A RealMatrix that contains the space-paramters to cascade.</param>
    ''' <returns>A RealMatrix containing the s parameters.</returns>
    ''' <remarks>The output includes the s parmaters cascaded.</remarks>
    Public Function getSParams(ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
        Dim FreqList As RealMatrix = MechanismList1.FrequencyList
        Dim SParams1 As New RealMatrix(FreqList.NRows, 9, ".s2p")
        ' The input is copied into a fresh matrix before it is handed to the model.
        SParams1.Fill(SParamsIn)
        If MechanismCount > 0 Then
            Dim Mechanisms(MechanismCount - 1) As Double 'Creates the list of mechanism values.
            ' Each mechanism reports its value for this mechanism list. The values are stored in
            ' index order, which is the order the model reads from MechValues.
            For Index = 0 To MechanismCount - 1
                Mechanisms(Index) = myMechanisms(Index).MechanismValue(MechanismList1) 'This is controlled by measured vs calculated.
            Next
            SParams1 = myModel1.getSParams(Mechanisms, MechanismList1, SParams1)
        Else
            ' A model with no mechanisms receives Nothing for its values.
            SParams1 = myModel1.getSParams(Nothing, MechanismList1, SParams1)
        End If
        ' Differential output applies only to ".model" elements when the XML flag was set.
        If (myModel1.getExtension = ".model") And myDifferentialChecked Then

            ' The initialize pass stores the current result as the baseline. That same call then
            ' returns a difference of zero, apart from the transmission offset below.
            If MechanismList1.InitializeFlag Then
                myInitialValue = New RealMatrix(FreqList.NRows, 9, ".s2p")
                myInitialValue.Fill(SParams1)
            End If
            Dim DifferenceFromInitial As RealMatrix = SParams1 - myInitialValue
            ' Subtracting would zero the frequency column, so it is restored from the baseline.
            DifferenceFromInitial.Vector(1) = myInitialValue.Vector(1)
            ' In the nine-column two-port layout, columns 4 and 6 are the real parts of S21 and
            ' S12. Adding 1 makes an unchanged transmission read as 1 rather than 0; for example,
            ' a baseline S21 of 0.5 with a current value of 0.5 gives 0 + 1 = 1.
            If CBool(myModel1.Transmissive) Then
                For Index As Integer = 1 To DifferenceFromInitial.NRows
                    DifferenceFromInitial(Index, 4) = DifferenceFromInitial(Index, 4) + 1
                    DifferenceFromInitial(Index, 6) = DifferenceFromInitial(Index, 6) + 1
                Next
            End If
            SParams1 = DifferenceFromInitial
        End If
        ' The result is always labelled as two-port data, whatever the model returned.
        SParams1.DataType = ".s2p"
        Return SParams1
    End Function

End Class
