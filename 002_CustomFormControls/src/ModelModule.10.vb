Imports Complex_Number_Class
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module ModelModule

#Region "Generic models"

    ''' <summary>
    ''' Ideal short on both ports: S11 = S22 = -1 and no transmission.
    ''' </summary>
    <Serializable()> Public Class Generic_Short
        Implements System.ICloneable
        ''' <summary>
        ''' Left Nothing because the short reads nothing from MechValues, so there is no parameter
        ''' name to hand out through getNameList.
        ''' </summary>
        Private myNameList() As String = Nothing
        ''' <summary>
        ''' Deep copy made by serializing the whole object into memory with BinaryFormatter and
        ''' reading it straight back. It works only because the class carries the Serializable
        ''' attribute and its one field, a String array, serializes too. The copy ends up with its
        ''' own name array.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            ' The rewind is required: after Serialize the position sits at the end of the stream,
            ' and Deserialize reads from the current position.
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' False because ReflectOnBothPorts sets both transmission terms to zero for this model.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        ''' <summary>
        ''' The first slot holds the text shown for the model; the second slot is left Nothing.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Ideal short (reflection coefficient -1) placed on both ports. No transmission.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Short"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Used when this model starts a chain. It builds one row per frequency in MechanismList1
        ''' with 9 columns: column 1 for the frequency plus eight numbers for the 2x2 complex
        ''' S-matrix, as in the .s2p layout. It puts the frequencies in column 1, initializes the
        ''' matrix as S-parameters and passes it on as the set to cascade onto.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            ' The extra RealMatrix argument selects the three-argument overload, so this is a
            ' forward to the other method, not recursion.
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read, so the model also works with no mechanisms.
            getSParams = ReflectOnBothPorts(toComplex(-1.0, 0.0), MechanismList1, SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Ideal open on both ports: S11 = S22 = +1 and no transmission.
    ''' </summary>
    <Serializable()> Public Class Generic_Open
        Implements System.ICloneable
        ''' <summary>
        ''' Nothing for the same reason as in the short: the open takes no parameters.
        ''' </summary>
        Private myNameList() As String = Nothing
        ''' <summary>
        ''' Same serialize-and-read-back deep copy as the short; it depends on the Serializable
        ''' attribute on this class.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' False since the open, like the short, has zero S21 and S12.
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Ideal open (reflection coefficient +1) placed on both ports. No transmission.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Open"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Same chain-start pattern as the short: a fresh frequency-by-9 matrix, initialized as
        ''' S-parameters, then passed to the cascading overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Gamma +1 on both ports, the same at every frequency; MechValues is not read here
            ' either.
            getSParams = ReflectOnBothPorts(toComplex(1.0, 0.0), MechanismList1, SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Ideal load on both ports: S11 = S22 = 0 and no transmission.
    ''' </summary>
    <Serializable()> Public Class Generic_Load
        Implements System.ICloneable
        ''' <summary>
        ''' Nothing: a matched load has no user parameters.
        ''' </summary>
        Private myNameList() As String = Nothing
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' False: ReflectOnBothPorts zeroes the transmission terms.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Ideal matched load (reflection coefficient 0) placed on both ports. No transmission.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Load"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Same chain-start construction as the other generic models.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' With Gamma 0 both reflections and both transmissions are zero, so every entry of
            ' this model's own S-matrix is zero before the cascade.
            getSParams = ReflectOnBothPorts(toComplex(0.0, 0.0), MechanismList1, SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' One-port reflection Gamma on both ports, no transmission, cascaded onto SParamsIn.
    ''' </summary>
    Private Function ReflectOnBothPorts(ByVal Gamma As Complex, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
        ' Rows come from the frequency list of MechanismList1, the same list the two-argument
        ' overloads use to build SParamsIn.
        Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        SParams.Vector(1) = MechanismList1.FrequencyList
        ' A single 2x2 matrix is filled for every row with the same Gamma and zero transmission.
        ' Frequency never enters, so all rows carry the same reflection.
        Dim Sc As New ComplexMatrix(2, 2)
        For i As Integer = 1 To SParams.NRows
            Sc.Element(1, 1) = Gamma
            Sc.Element(2, 2) = Gamma
            ' Zero transmission both ways decouples the ports: each port sees only Gamma, whatever
            ' lies beyond the other port.
            Sc.Element(2, 1) = toComplex(0.0, 0.0)
            Sc.Element(1, 2) = Sc.Element(2, 1)
            SParams.SMatrix(i) = Sc
        Next
        ' The fixed reflection is cascaded onto SParamsIn, and the cascade result is what is
        ' returned, not SParams on its own.
        Return SParams.CascadeSParameters(SParamsIn)
    End Function

    ''' <summary>
    ''' Lossless TEM air line of characteristic impedance Z0 and length L in a 50 ohm system.
    ''' </summary>
    <Serializable()> Public Class Generic_AirLine
        Implements System.ICloneable
        ''' <summary>
        ''' Filled in the constructor; index k names MechValues(k) as read in getSParams.
        ''' </summary>
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        ''' <summary>
        ''' The name order must match the reads in getSParams: index 0 is Z0 in ohms and index 1 is
        ''' the length in metres.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ReDim myNameList(1)
            myNameList(0) = "Characteristic impedance (ohms)"
            myNameList(1) = "Length (m)"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' True: the line passes signal from port to port through exp(-gamma*L).
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Lossless TEM air line in a 50 ohm system. The wave travels at the speed of light in vacuum. The impedance steps from 50 ohms into the line and back out are included.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Lossless TEM airline"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Chain-start overload: a fresh initialized frequency-by-9 matrix is handed to the
        ''' cascading overload below.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        ''' <summary>
        ''' Builds, at each frequency, the S-matrix of a 50 ohm to Z0 step, a matched length L of
        ''' line and a Z0 to 50 ohm step. The whole line is then cascaded onto SParamsIn.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' MechValues must hold at least two entries; index 0 is read as ohms and index 1 as
            ' metres.
            Dim Z0 As Double = MechValues(0)
            Dim L As Double = MechValues(1)
            For i As Integer = 1 To SParams.NRows
                ' Frequency in GHz, length in metres: beta = 2*pi*f/c0.
                Dim beta As Double = 2.0 * Math.PI * SParams.Element(i, 1) * 1.0E+9 / 299792458.0
                ' Z0 is normalized to the 50 ohm reference. The propagation constant is purely
                ' imaginary (0 + j*beta), so the section has no attenuation, which keeps the line
                ' lossless.
                SParams.SMatrix(i) = LineInReference(toComplex(Z0 / 50.0, 0.0), toComplex(0.0, beta), L)
            Next
            ' The per-frequency line matrices are cascaded onto the incoming set and the result
            ' returned.
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' S-parameters of a line of normalized impedance z and propagation constant gamma, length L,
    ''' between two ports of the reference impedance: step in, matched section, step out.
    ''' </summary>
    Private Function LineInReference(ByVal z As Complex, ByVal gamma As Complex, ByVal L As Double) As ComplexMatrix
        ' z is the line impedance divided by the reference impedance, and StepIn is the two-port
        ' for entering the line from the reference.
        Dim StepIn As ComplexMatrix = SParams_Impedance(z)
        ' StepOut starts as a copy of StepIn, then exchanges the two reflection terms. This turns
        ' the step around to leave the line; the transmission terms are copied unchanged.
        Dim StepOut As New ComplexMatrix(2, 2)
        StepOut.Fill(StepIn)
        StepOut.Element(1, 1) = StepIn.Element(2, 2)
        StepOut.Element(2, 2) = StepIn.Element(1, 1)
        ' The section is matched to the line itself: it has no reflection and transmits
        ' exp(-gamma*L) both ways. With gamma = j*beta that factor has magnitude 1 and only shifts
        ' phase.
        Dim Section As New ComplexMatrix(2, 2)
        Section.Element(1, 1) = toComplex(0.0, 0.0)
        Section.Element(2, 2) = Section.Element(1, 1)
        Section.Element(2, 1) = modComplexFunctions.Exp(-gamma * L)
        Section.Element(1, 2) = Section.Element(2, 1)
        ' The cascade order is step in, then section, then step out, from port 1 to port 2.
        ' Reflections from the two steps combine through the section's phase, so the total
        ' reflection varies with frequency whenever the steps reflect.
        Return CascadeSParams(CascadeSParams(StepIn, Section), StepOut)
    End Function

    ''' <summary>
    ''' Two-port of a series normalized impedance z: S11 = S22 = z/(2+z), S21 = S12 = 2/(2+z).
    ''' </summary>
    Private Function SParams_SeriesZ(ByVal z As Complex) As ComplexMatrix
        ' Example: z = 1 (50 ohms in series) gives S11 = 1/3 and S21 = 2/3. z = 0 gives S11 = 0
        ' and S21 = 1, a plain thru, with no special case needed.
        Dim Sc As New ComplexMatrix(2, 2)
        Sc.Element(1, 1) = z / (toComplex(2.0, 0.0) + z)
        Sc.Element(2, 2) = Sc.Element(1, 1)
        Sc.Element(2, 1) = toComplex(2.0, 0.0) / (toComplex(2.0, 0.0) + z)
        Sc.Element(1, 2) = Sc.Element(2, 1)
        Return Sc
    End Function

    ''' <summary>
    ''' Two-port of a shunt normalized admittance y: S11 = S22 = -y/(2+y), S21 = S12 = 2/(2+y).
    ''' </summary>
    Private Function SParams_ShuntY(ByVal y As Complex) As ComplexMatrix
        ' Example: y = 1 (50 ohms to ground) gives S11 = -1/3 and S21 = 2/3. y = 0 gives a plain
        ' thru; callers guard the step from impedance to admittance before calling.
        Dim Sc As New ComplexMatrix(2, 2)
        Sc.Element(1, 1) = -y / (toComplex(2.0, 0.0) + y)
        Sc.Element(2, 2) = Sc.Element(1, 1)
        Sc.Element(2, 1) = toComplex(2.0, 0.0) / (toComplex(2.0, 0.0) + y)
        Sc.Element(1, 2) = Sc.Element(2, 1)
        Return Sc
    End Function

    ''' <summary>
    ''' Series resistance and inductance between the ports, normalized to the 50 ohm reference at
    ''' each frequency.
    ''' </summary>
    <Serializable()> Public Class Generic_SeriesL
        Implements System.ICloneable
        Private myNameList() As String
        ''' <summary>
        ''' Serialize-and-read-back deep copy like the other Serializable models; the name array is
        ''' copied with it.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ' Index 0 is the resistance in ohms and index 1 the inductance in henries.
            ReDim myNameList(1)
            myNameList(0) = "Resistance"
            myNameList(1) = "Inductance"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' True: a series impedance always passes some signal for finite R and L.
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Series resistance and inductance in a 50 ohm system.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Series R and L"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Chain-start overload: an initialized frequency-by-9 matrix is handed to the cascading
        ''' overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' MechValues(0) is taken as ohms and MechValues(1) as henries, matching the
            ' constructor's name order.
            Dim rs As Double = MechValues(0)
            Dim ls As Double = MechValues(1)
            For j As Integer = 1 To SParams.NRows
                ' Normalized to 50 ohm: z = (R + j*omega*L)/50, frequency in GHz.
                Dim wl As Double = 2 * Math.PI * SParams.Element(j, 1) * 1.0E+09 * ls / 50
                ' The real part is R/50 and the imaginary part omega*L/50. With R and L both zero,
                ' z = 0 and SParams_SeriesZ returns a thru directly, so no guard is needed here.
                SParams.SMatrix(j) = SParams_SeriesZ(toComplex(rs / 50, wl))
            Next
            ' The series element is cascaded onto the incoming set.
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Series capacitor with a loss conductance across it. It is computed as an admittance and then
    ''' turned into the series impedance that SParams_SeriesZ expects.
    ''' </summary>
    <Serializable()> Public Class Generic_SeriesC
        Implements System.ICloneable
        Private myNameList() As String
        ''' <summary>
        ''' Same BinaryFormatter deep copy as the other Serializable models.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ' Index 0 is the conductance in siemens across the capacitor and index 1 the
            ' capacitance in farads.
            ReDim myNameList(1)
            myNameList(0) = "Conductance"
            myNameList(1) = "Capacitance"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Series capacitor in a 50 ohm system. The capacitor has a conductance in shunt with it to provide for loss.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Returns the two names set in the constructor: conductance, then capacitance.
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Series capacitor with loss"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Chain-start overload, as in the other models: fresh initialized matrix, then the
        ''' cascading overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' MechValues(0) is read as siemens and MechValues(1) as farads, in the order named in
            ' the constructor.
            Dim gs As Double = MechValues(0)
            Dim cs As Double = MechValues(1)
            Dim Sc As New ComplexMatrix(2, 2)
            For j As Integer = 1 To SParams.NRows
                ' Admittance of the capacitor normalized to 50 ohm: y = 50*(G + j*omega*C).
                Dim wc As Double = 2 * Math.PI * SParams.Element(j, 1) * 1.0E+09 * cs * 50
                Dim yc As Double = gs * 50
                ' Guards the reciprocal taken below. When G and C are both zero, or at zero
                ' frequency with G zero, the admittance is exactly zero and 1/y would divide by
                ' zero.
                If Math.Abs(yc) + Math.Abs(wc) = 0 Then
                    ' No admittance at all: the series element is an open, full reflection.
                    Sc.Element(1, 1) = toComplex(1.0, 0.0)
                    Sc.Element(2, 2) = Sc.Element(1, 1)
                    ' Zero transmission both ways, matching a series open.
                    Sc.Element(2, 1) = toComplex(0.0, 0.0)
                    Sc.Element(1, 2) = Sc.Element(2, 1)
                    SParams.SMatrix(j) = Sc
                Else
                    ' 1/(yc + j*wc) turns the normalized admittance of G in parallel with C into
                    ' the normalized series impedance that SParams_SeriesZ expects.
                    SParams.SMatrix(j) = SParams_SeriesZ(toComplex(1.0, 0.0) / toComplex(yc, wc))
                End If
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Shunt inductor with series loss resistance to ground. The branch is computed as an impedance
    ''' and then inverted into the admittance that SParams_ShuntY expects.
    ''' </summary>
    <Serializable()> Public Class Generic_ShuntL
        Implements System.ICloneable
        Private myNameList() As String
        ''' <summary>
        ''' Same BinaryFormatter deep copy as the other Serializable models.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ' Index 0 is the resistance in ohms in series with the inductor and index 1 the
            ' inductance in henries.
            ReDim myNameList(1)
            myNameList(0) = "Resistance"
            myNameList(1) = "Inductance"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Shunt inductor in a 50 ohm system. The inductor has a resistance in series with it to provide for loss.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Shunt inductor with loss"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Chain-start overload: an initialized frequency-by-9 matrix is handed to the cascading
        ''' overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' MechValues(0) is read as ohms and MechValues(1) as henries.
            Dim rs As Double = MechValues(0)
            Dim ls As Double = MechValues(1)
            Dim Sc As New ComplexMatrix(2, 2)
            For j As Integer = 1 To SParams.NRows
                ' Impedance of the branch normalized to 50 ohm: z = (R + j*omega*L)/50.
                Dim wl As Double = 2 * Math.PI * SParams.Element(j, 1) * 1.0E+09 * ls / 50
                Dim zl As Double = rs / 50
                ' Guards the reciprocal below. With R and L both zero, or at zero frequency with R
                ' zero, the branch impedance is exactly zero.
                If Math.Abs(zl) + Math.Abs(wl) = 0 Then
                    ' A branch of zero impedance shorts the line.
                    Sc.Element(1, 1) = toComplex(-1.0, 0.0)
                    Sc.Element(2, 2) = Sc.Element(1, 1)
                    ' A dead short to ground passes nothing, so both transmission terms are zero.
                    Sc.Element(2, 1) = toComplex(0.0, 0.0)
                    Sc.Element(1, 2) = Sc.Element(2, 1)
                    SParams.SMatrix(j) = Sc
                Else
                    ' 1/(zl + j*wl) gives the branch's normalized admittance, which SParams_ShuntY
                    ' places across the line.
                    SParams.SMatrix(j) = SParams_ShuntY(toComplex(1.0, 0.0) / toComplex(zl, wl))
                End If
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Impedance step from the 50 ohm reference to a real impedance Z (SParams_Impedance of Z/50).
    ''' </summary>
    <Serializable()> Public Class Generic_ImpedanceTransform
        Implements System.ICloneable
        ''' <summary>
        ''' Holds the single parameter name, the port 2 impedance, read as MechValues(0).
        ''' </summary>
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Same serialize-and-read-back deep copy as the other models.
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ReDim myNameList(0)
            myNameList(0) = "Port 2 reference impedance (ohms)"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' True: an impedance step always transmits for a finite positive Z.
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Ideal impedance transformer: changes the reference impedance from 50 ohms at port 1 to the given impedance at port 2.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Impedance transformer"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Chain-start overload: an initialized frequency-by-9 matrix is handed to the cascading
        ''' overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' MechValues needs only one entry, read as ohms.
            Dim Z As Double = MechValues(0)
            For j As Integer = 1 To SParams.NRows
                ' The step does not depend on frequency, so every row gets the same matrix. Z = 50
                ' gives a normalized value of 1.
                SParams.SMatrix(j) = SParams_Impedance(toComplex(Z / 50.0, 0.0))
            Next
            ' The step is cascaded onto the incoming set, so it changes the reference seen at port
            ' 2 of the chain.
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    Partial Public Class Generic_SeriesLC
        ''' <summary>
        ''' MechValues: G and C of the capacitor, then R and L of the inductor. The tank (capacitor
        ''' branch in parallel with the inductor branch) sits in series between the ports.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Rows are taken from the frequency list, and each row gets the series two-port of a
            ' parallel tank built from the four values.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' Four values are read in the order the summary gives: G, C, R, L.
            Dim gs As Double = MechValues(0)
            Dim cs As Double = MechValues(1)
            Dim rs As Double = MechValues(2)
            Dim ls As Double = MechValues(3)
            Dim Sc As New ComplexMatrix(2, 2)
            For j As Integer = 1 To SParams.NRows
                ' Column 1 holds the frequency, scaled from GHz to Hz below.
                Dim frequencyj As Double = SParams.Element(j, 1)
                ' Capacitor branch as an admittance (x50), inductor branch as an impedance (/50).
                Dim wc As Double = 2 * Math.PI * frequencyj * 1.0E+09 * cs * 50
                Dim yc As Double = gs * 50
                Dim wl As Double = 2 * Math.PI * frequencyj * 1.0E+09 * ls / 50
                Dim zl As Double = rs / 50
                ' The inductor branch is checked first. If its impedance is exactly zero, it
                ' shorts the whole tank whatever the capacitor branch holds, and the thru is
                ' chosen before any division.
                If Math.Abs(zl) + Math.Abs(wl) = 0 Then
                    ' The inductor branch shorts the tank: a plain thru.
                    Sc.Element(1, 1) = toComplex(0.0, 0.0)
                    Sc.Element(2, 2) = Sc.Element(1, 1)
                    Sc.Element(2, 1) = toComplex(1.0, 0.0)
                    Sc.Element(1, 2) = Sc.Element(2, 1)
                    SParams.SMatrix(j) = Sc
                Else
                    ' The tank admittance is the capacitor admittance plus the reciprocal of the
                    ' inductor impedance. With G = R = 0 it is j(wc - 1/wl), which vanishes where
                    ' (2*pi*f)^2*L*C = 1. For example, with L = 1 nH and C = 1 pF that point is
                    ' near 5.03 GHz.
                    Dim y As Complex = toComplex(yc, wc) + toComplex(1.0, 0.0) / toComplex(zl, wl)
                    ' Only an exactly zero admittance takes the open branch. Nearby frequencies go
                    ' through 1/y, giving a large series impedance and strong reflection.
                    If modComplexFunctions.Abs(y) = 0 Then
                        ' Zero tank admittance is an open in series: full reflection.
                        Sc.Element(1, 1) = toComplex(1.0, 0.0)
                        Sc.Element(2, 2) = Sc.Element(1, 1)
                        Sc.Element(2, 1) = toComplex(0.0, 0.0)
                        Sc.Element(1, 2) = Sc.Element(2, 1)
                        SParams.SMatrix(j) = Sc
                    Else
                        ' The reciprocal of the tank admittance is the normalized series impedance
                        ' passed to SParams_SeriesZ.
                        SParams.SMatrix(j) = SParams_SeriesZ(toComplex(1.0, 0.0) / y)
                    End If
                End If
            Next
            ' The tank is cascaded onto the incoming set.
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    <Serializable()> Partial Public Class Generic_Attenuator
        Implements System.ICloneable
        ''' <summary>
        ''' Filled in the constructor in the order getSParams reads MechValues.
        ''' </summary>
        Private myNameList() As String
        ''' <summary>
        ''' Unlike the other models, this copy is memberwise, not serialized. The name array is then
        ''' cloned so each copy owns its array; the strings inside it are immutable anyway.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The copy starts with every field shared with the original; only the array reference
            ' is replaced below.
            Dim Copy As Generic_Attenuator = DirectCast(Me.MemberwiseClone(), Generic_Attenuator)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function
        Public Sub New()
            ' The order is the order getSParams reads MechValues: attenuation, then delay.
            ReDim myNameList(1)
            myNameList(0) = "Attenuation (dB)"
            myNameList(1) = "Delay (ns)"
        End Sub
        ''' <summary>
        ''' True: a matched attenuator passes attenuated signal from port to port.
        ''' </summary>
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Matched attenuator with a delay. No impedance transformation.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Attenuator"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            ' 2*2*2+1 is the same 9 columns used by the other models: two ports by two ports, two
            ' numbers each, plus the frequency column.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            ' Forwards to the three-argument overload with a freshly initialized set to cascade
            ' onto.
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function
    End Class

#End Region

#Region "Misc"

    Partial Public Class Dummy
        ''' <summary>
        ''' The dummy is an ideal thru, so it transmits.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' True because the dummy behaves as an ideal thru that passes signal from port to
                ' port.
                Return True
            End Get
        End Property
    End Class

#End Region

End Module
