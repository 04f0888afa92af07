Imports Complex_Number_Class
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module ModelModule

#Region "Rectangular waveguide models"

    <Serializable()> Partial Public Class RWG_RoundedOffset
        Implements System.ICloneable
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        ''' <summary>
        ''' Name indexes match the MechValues indexes read in getSParams: a, b, r, length, sigma.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ReDim myNameList(4)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Corner radius r"
            myNameList(3) = "Length L"
            myNameList(4) = "Metal resistivity relative to Cu"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Rectangular waveguide offset length with rounded corners and no impedance transformers. The guide wavelength is that of the rounded-corner guide; the conductor loss is that of the square-corner guide."
                myDescription(1) = vbNullString
                myDescription(2) = "Metal resistivity is calculated relative to annealed Cu with a conductivity of 5.8e7 mhos/m."
                getDescription = myDescription
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Junction between a square-corner guide and a guide of the same size with rounded corners.
    ''' </summary>
    <Serializable()> Public Class RWG_RoundCorner
        Implements System.ICloneable
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ReDim myNameList(2)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Corner radius r"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Interface between a rectangular waveguide with square corners (port 1) and one with rounded corners of radius r (port 2)."
                myDescription(1) = vbNullString
                myDescription(2) = "The round-corner partial reflection and bulk susceptance follow the Waveguide Handbook formulas used by the other rounded-corner model."
                getDescription = myDescription
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Interface with Rounded Corners"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim r As Double = MechValues(2)
            Dim Z_Z0_effective As Double
            Dim B_Y0_effective As Double
            Dim LambdaG_effective As Double
            For i As Integer = 1 To SParams.NRows
                RoundCorners(Z_Z0_effective, B_Y0_effective, LambdaG_effective, r, a, b, SParams.Element(i, 1))
                ' Shunt susceptance at the junction, then the impedance step, as for the width change.
                SParams.SMatrix(i) = CascadeSParams(SParams_B_Y0(B_Y0_effective), SParams_Impedance(Z_Z0_effective))
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Ideal rectangular-waveguide match on both ports.
    ''' </summary>
    <Serializable()> Public Class RWG_Match
        Implements System.ICloneable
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
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Ideal rectangular-waveguide match (no reflection) on both ports. No transmission.", Nothing}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Match"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            getSParams = ReflectOnBothPorts(toComplex(0.0, 0.0), MechanismList1, SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Normalized shunt susceptance B/Y0 of a small burr at the aperture, taken as a hemispherical
    ''' conducting boss of radius rBurr on the broad wall, xBurr from the side wall. Only its
    ''' electric dipole (polarizability 2*pi*r^3, half that of the sphere it forms with its image)
    ''' is counted: B/Y0 = k0^2 * lambdaG * alpha * sin^2(pi*x/a) / (pi*a*b). Lengths in metres.
    ''' </summary>
    Private Function BurrSusceptance(ByVal rBurr As Double, ByVal xBurr As Double, ByVal a As Double, ByVal b As Double, ByVal FGHz As Double) As Double
        Dim k0 As Double = 2 * Math.PI / Lambda0_Meters(FGHz)
        Dim alpha As Double = 2 * Math.PI * rBurr ^ 3
        Return k0 * k0 * LambdaG_Meters(a, FGHz) * alpha * Math.Sin(Math.PI * xBurr / a) ^ 2 / (Math.PI * a * b)
    End Function

    ''' <summary>
    ''' Two-port with the one-port reflections Gamma1 (port 1) and Gamma2 (port 2) and no
    ''' transmission, each seen through a shunt susceptance (burr) at its port.
    ''' </summary>
    Private Function BurrsOnReflections(ByVal B1_Y0 As Double, ByVal Gamma1 As Complex, ByVal B2_Y0 As Double, ByVal Gamma2 As Complex) As ComplexMatrix
        Dim Sterm As New ComplexMatrix(2, 2)
        Sterm.Element(1, 1) = Gamma1
        Sterm.Element(2, 2) = Gamma2
        Sterm.Element(2, 1) = toComplex(0.0, 0.0)
        Sterm.Element(1, 2) = Sterm.Element(2, 1)
        Return CascadeSParams(CascadeSParams(SParams_B_Y0(B1_Y0), Sterm), SParams_B_Y0(B2_Y0))
    End Function

    ''' <summary>
    ''' Burrs at the apertures of a match on both ports.
    ''' </summary>
    <Serializable()> Public Class RWG_BurrsMatch
        Implements System.ICloneable
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ReDim myNameList(5)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 burr radius"
            myNameList(3) = "Port 1 burr distance from side wall"
            myNameList(4) = "Port 2 burr radius"
            myNameList(5) = "Port 2 burr distance from side wall"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Burr on the aperture of a rectangular-waveguide match, on each port."
                myDescription(1) = vbNullString
                myDescription(2) = "The burr is a small hemispherical conducting boss on the broad wall; its electric-dipole polarizability gives a shunt susceptance in front of the match."
                getDescription = myDescription
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Burr on a Match"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            For i As Integer = 1 To SParams.NRows
                Dim FGHz As Double = SParams.Element(i, 1)
                Dim B1 As Double = BurrSusceptance(MechValues(2), MechValues(3), a, b, FGHz)
                Dim B2 As Double = BurrSusceptance(MechValues(4), MechValues(5), a, b, FGHz)
                SParams.SMatrix(i) = BurrsOnReflections(B1, toComplex(0.0, 0.0), B2, toComplex(0.0, 0.0))
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Burrs at the apertures of radiating opens on both ports.
    ''' </summary>
    <Serializable()> Public Class RWG_BurrsOpen
        Implements System.ICloneable
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ReDim myNameList(5)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 burr radius"
            myNameList(3) = "Port 1 burr distance from side wall"
            myNameList(4) = "Port 2 burr radius"
            myNameList(5) = "Port 2 burr distance from side wall"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Burr on the aperture of a radiating rectangular-waveguide open, on each port."
                myDescription(1) = vbNullString
                myDescription(2) = "The open is the radiating-open model; the burr is a small hemispherical conducting boss on the broad wall giving a shunt susceptance in front of it."
                getDescription = myDescription
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Burr on a Radiating Open"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            ' The radiating opens of this guide on both ports, from the radiating-open model.
            Dim Opens As RealMatrix = New RWG_Open().getSParams(New Double() {a, b, a, b}, MechanismList1)
            For i As Integer = 1 To SParams.NRows
                Dim FGHz As Double = SParams.Element(i, 1)
                Dim B1 As Double = BurrSusceptance(MechValues(2), MechValues(3), a, b, FGHz)
                Dim B2 As Double = BurrSusceptance(MechValues(4), MechValues(5), a, b, FGHz)
                Dim Sopen As ComplexMatrix = Opens.SMatrix(i)
                SParams.SMatrix(i) = BurrsOnReflections(B1, Sopen.Element(1, 1), B2, Sopen.Element(2, 2))
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Radiating open whose flange carries two alignment pins that stick out of the flange face.
    ''' </summary>
    <Serializable()> Public Class RWG_PinError
        Implements System.ICloneable
        Private myNameList() As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            MyBase.New()
            ReDim myNameList(4)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Pin diameter"
            myNameList(3) = "Pin length out of the flange face"
            myNameList(4) = "Distance of pins from center of flange"
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Radiating rectangular-waveguide open on each port, with two alignment pins standing out of the (infinite) flange on the E-plane axis."
                myDescription(1) = vbNullString
                myDescription(2) = "Each pin is a short thin wire normal to the flange, polarized by the normal electric field the aperture radiates onto the flange; the field it scatters back into the guide adds to the reflection of the radiating-open model."
                getDescription = myDescription
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Pins and Flange on a Radiating Open"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)
        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim rPin As Double = MechValues(2) / 2
            Dim hPin As Double = MechValues(3)
            Dim dp As Double = MechValues(4)
            If Math.Abs(dp) <= b / 2 Then MechanismList1.ErrorReport = "Pins must stand outside the waveguide aperture."
            ' Polarizability along the pin axis of a thin conductor of half-length h (prolate
            ' spheroid), halved because the flange image supplies the other half.
            Dim LogTerm As Double = Math.Log(2 * hPin / rPin) - 1
            If LogTerm < 1 Then LogTerm = 1
            Dim alpha As Double = 2 * Math.PI * hPin ^ 3 / (3 * LogTerm)
            Dim Opens As RealMatrix = New RWG_Open().getSParams(New Double() {a, b, a, b}, MechanismList1)
            Dim Sc As New ComplexMatrix(2, 2)
            For i As Integer = 1 To SParams.NRows
                Dim FGHz As Double = SParams.Element(i, 1)
                Dim k0 As Double = 2 * Math.PI / Lambda0_Meters(FGHz)
                Dim beta As Double = 2 * Math.PI / LambdaG_Meters(a, FGHz)
                Dim Gamma0 As Complex = Opens.SMatrix(i).Element(1, 1)
                ' Normal field on the flange at each pin for a unit aperture field; the two pins
                ' sit symmetrically, so both see the same field.
                Dim Ez As Complex = FlangeNormalField(a, b, k0, dp)
                ' Back-coupling of each pin's induced dipole into the TE10 mode is
                ' -j*(k0^2/beta)*alpha*Ez^2/(a*b), with the aperture field (1+Gamma0); two pins.
                Dim OnePlusG As Complex = toComplex(1.0, 0.0) + Gamma0
                Dim dGamma As Complex = toComplex(0.0, -2 * k0 * k0 / beta * alpha / (a * b)) * Ez * Ez * OnePlusG * OnePlusG
                Sc.Element(1, 1) = Gamma0 + dGamma
                Sc.Element(2, 2) = Sc.Element(1, 1)
                Sc.Element(2, 1) = toComplex(0.0, 0.0)
                Sc.Element(1, 2) = Sc.Element(2, 1)
                SParams.SMatrix(i) = Sc
            Next
            getSParams = SParams.CascadeSParameters(SParamsIn)
        End Function
    End Class

    ''' <summary>
    ''' Normal electric field on an infinite flange at (0, y0) from the centre of an a x b aperture
    ''' whose field is Ey = sin(pi*(x + a/2)/a): Ez = 1/(2*pi) * Integral Ey*(y0-y)*(1+jkR)*exp(-jkR)/R^3.
    ''' </summary>
    Private Function FlangeNormalField(ByVal a As Double, ByVal b As Double, ByVal k0 As Double, ByVal y0 As Double) As Complex
        Const N As Integer = 40
        Dim Sum As Complex = toComplex(0.0, 0.0)
        Dim dx As Double = a / N
        Dim dy As Double = b / N
        For ix As Integer = 0 To N - 1
            Dim x As Double = -a / 2 + (ix + 0.5) * dx
            Dim Ey As Double = Math.Sin(Math.PI * (x + a / 2) / a)
            For iy As Integer = 0 To N - 1
                Dim y As Double = -b / 2 + (iy + 0.5) * dy
                Dim R As Double = Math.Sqrt(x * x + (y0 - y) ^ 2)
                Dim Term As Complex = toComplex(1.0, k0 * R) * toComplex(Math.Cos(k0 * R), -Math.Sin(k0 * R))
                Sum = Sum + Term * (Ey * (y0 - y) / (R * R * R))
            Next
        Next
        Return Sum * (dx * dy / (2 * Math.PI))
    End Function

#End Region

#Region "Radiating open fit"

    Private OpenFitTable As RealMatrix
    Private OpenFitTableMade As Boolean = False

    ''' <summary>
    ''' Legendre polynomial P_n(x) by the three-term recurrence.
    ''' </summary>
    Public Function Legendre(ByVal n As Integer, ByVal x As Double) As Double
        If n = 0 Then Return 1.0
        Dim P0 As Double = 1.0
        Dim P1 As Double = x
        For k As Integer = 2 To n
            Dim P2 As Double = ((2 * k - 1) * x * P1 - (k - 1) * P0) / k
            P0 = P1
            P1 = P2
        Next
        Return P1
    End Function

    ''' <summary>
    ''' Table of the radiating-open fit used by RWG_Open: rows of (m, n, Re c, Im c) so that the
    ''' normalized aperture admittance is the sum of c * P_m(u) * P_n(v), with u the b/a variable
    ''' ([0.3, 0.6] mapped to [-1, 1]) and v the a/lambda0 variable ([0.57, 0.96] mapped to [-1, 1]).
    ''' The admittance is the single-mode (TE10 aperture field) variational admittance of a
    ''' flanged aperture radiating into free space, normalized to the TE10 wave admittance; the
    ''' coefficients are its Gauss-Legendre projection. The table is computed once and kept.
    ''' </summary>
    Public Function HardCode() As RealMatrix
        If OpenFitTableMade Then Return OpenFitTable
        Const NNodes As Integer = 8
        Const MaxOrder As Integer = 5
        Dim Nodes(NNodes - 1) As Double
        Dim Weights(NNodes - 1) As Double
        GaussLegendre(NNodes, Nodes, Weights)
        Dim Y(NNodes - 1, NNodes - 1) As Complex
        For i As Integer = 0 To NNodes - 1
            Dim bOverA As Double = 0.3 + 0.3 * (Nodes(i) / 2 + 0.5)
            For j As Integer = 0 To NNodes - 1
                Dim aOverLambda As Double = 0.57 + 0.39 * (Nodes(j) / 2 + 0.5)
                Y(i, j) = FlangedApertureAdmittance(aOverLambda, bOverA * aOverLambda)
            Next
        Next
        Dim Table As New RealMatrix((MaxOrder + 1) * (MaxOrder + 1), 4)
        Dim Row As Integer = 0
        For m As Integer = 0 To MaxOrder
            For n As Integer = 0 To MaxOrder
                Dim c As Complex = toComplex(0.0, 0.0)
                For i As Integer = 0 To NNodes - 1
                    For j As Integer = 0 To NNodes - 1
                        c = c + Y(i, j) * (Weights(i) * Weights(j) * Legendre(m, Nodes(i)) * Legendre(n, Nodes(j)))
                    Next
                Next
                c = c * ((2 * m + 1) * (2 * n + 1) / 4.0)
                Row += 1
                Table.Element(Row, 1) = m
                Table.Element(Row, 2) = n
                Table.Element(Row, 3) = c.Re
                Table.Element(Row, 4) = c.Im
            Next
        Next
        OpenFitTable = Table
        OpenFitTableMade = True
        Return Table
    End Function

    ''' <summary>
    ''' Nodes and weights of N-point Gauss-Legendre quadrature on [-1, 1].
    ''' </summary>
    Private Sub GaussLegendre(ByVal N As Integer, ByRef Nodes() As Double, ByRef Weights() As Double)
        For i As Integer = 1 To N
            Dim x As Double = Math.Cos(Math.PI * (i - 0.25) / (N + 0.5))
            Dim dP As Double = 0
            For iter As Integer = 1 To 100
                Dim P As Double = Legendre(N, x)
                dP = N * (x * P - Legendre(N - 1, x)) / (x * x - 1)
                Dim dx As Double = P / dP
                x -= dx
                If Math.Abs(dx) < 1.0E-15 Then Exit For
            Next
            dP = N * (x * Legendre(N, x) - Legendre(N - 1, x)) / (x * x - 1)
            Nodes(i - 1) = x
            Weights(i - 1) = 2 / ((1 - x * x) * dP * dP)
        Next
    End Sub

    ''' <summary>
    ''' Single-mode variational admittance of an a x b aperture (lengths in free-space
    ''' wavelengths) in an infinite flange, normalized to the TE10 wave admittance:
    ''' y = 1/(4 pi^2) Integral |Fx|^2 |Fy|^2 (k0^2 - kx^2)/kz dkx dky / (beta*a*b/2),
    ''' with Fx, Fy the transforms of sin(pi x/a) on [0, a] and of 1 on [0, b].
    ''' </summary>
    Private Function FlangedApertureAdmittance(ByVal a As Double, ByVal b As Double) As Complex
        Dim k0 As Double = 2 * Math.PI
        Dim q As Double = Math.PI / a
        Dim beta As Double = Math.Sqrt(k0 * k0 - q * q)
        Const NPhi As Integer = 200
        Const NTheta As Integer = 40
        Const NT As Integer = 300
        Dim TMax As Double = Math.Log(80 + Math.Sqrt(80 * 80 - 1)) ' k up to 80 k0
        Dim Gsum As Double = 0
        Dim Bsum As Double = 0
        Dim dPhi As Double = (Math.PI / 2) / NPhi
        For ip As Integer = 0 To NPhi - 1
            Dim phi As Double = (ip + 0.5) * dPhi
            Dim c As Double = Math.Cos(phi)
            Dim s As Double = Math.Sin(phi)
            ' Visible region, k = k0 sin(theta): k dk / kz = k0 sin(theta) dtheta.
            Dim dTheta As Double = (Math.PI / 2) / NTheta
            For it As Integer = 0 To NTheta - 1
                Dim theta As Double = (it + 0.5) * dTheta
                Dim k As Double = k0 * Math.Sin(theta)
                Gsum += ApertureSpectrum(k * c, k * s, a, b, q, k0) * k0 * Math.Sin(theta) * dTheta * dPhi
            Next
            ' Invisible region, k = k0 cosh(t): k dk / |kz| = k0 cosh(t) dt, and 1/kz = j/|kz|.
            Dim dT As Double = TMax / NT
            For it As Integer = 0 To NT - 1
                Dim t As Double = (it + 0.5) * dT
                Dim k As Double = k0 * Math.Cosh(t)
                Bsum += ApertureSpectrum(k * c, k * s, a, b, q, k0) * k0 * Math.Cosh(t) * dT * dPhi
            Next
        Next
        ' Four quadrants, 1/(4 pi^2), divided by beta*a*b/2.
        Dim Scale As Double = 4 / (4 * Math.PI * Math.PI) / (beta * a * b / 2)
        Return toComplex(Gsum * Scale, Bsum * Scale)
    End Function

    Private Function ApertureSpectrum(ByVal kx As Double, ByVal ky As Double, ByVal a As Double, ByVal b As Double, ByVal q As Double, ByVal k0 As Double) As Double
        Dim Fx2 As Double
        Dim Den As Double = q * q - kx * kx
        If Math.Abs(Den) < 1.0E-9 * q * q Then
            Fx2 = a * a / 4
        Else
            Fx2 = q * q * 4 * Math.Cos(kx * a / 2) ^ 2 / (Den * Den)
        End If
        Dim Fy2 As Double
        If Math.Abs(ky) < 1.0E-12 Then
            Fy2 = b * b
        Else
            Fy2 = 4 * Math.Sin(ky * b / 2) ^ 2 / (ky * ky)
        End If
        Return Fx2 * Fy2 * (k0 * k0 - kx * kx)
    End Function

#End Region

#Region "Flange alignment"

    ''' <summary>
    ''' Maps a point (x, y) given in flange-2 coordinates into flange-1 coordinates for a two-pin
    ''' flange pair. Pin k sits in hole k of flange 1 and in the hole of flange 2 it mates with
    ''' (hole k, or the other hole when Flipped turns flange 2 by 180 degrees). The play each pin
    ''' allows is the sum of its clearances in the two holes. The slop (dSx, dSy), of magnitude up
    ''' to 1, spends the smaller play on a common shift; dyS in [-1, 1] spends what is left on
    ''' opposite shifts of the two pins across the pin axis, which turns flange 2. Flange 2 is
    ''' then placed by the rigid motion that takes its two hole centres to the shifted positions.
    ''' Returns {x, y}.
    ''' </summary>
    Public Function TwoPinTransform(ByVal x1h1 As Double, ByVal y1h1 As Double, ByVal r1h1 As Double,
                                    ByVal x1h2 As Double, ByVal y1h2 As Double, ByVal r1h2 As Double,
                                    ByVal x2h1 As Double, ByVal y2h1 As Double, ByVal r2h1 As Double,
                                    ByVal x2h2 As Double, ByVal y2h2 As Double, ByVal r2h2 As Double,
                                    ByVal rPin1 As Double, ByVal rPin2 As Double,
                                    ByVal dSx As Double, ByVal dSy As Double, ByVal dyS As Double,
                                    ByVal Flipped As Boolean, ByVal x As Double, ByVal y As Double) As Double()
        ' Flange-2 holes that mate with pin 1 and pin 2, and the point, in a common frame.
        Dim q1x, q1y, r2p1, q2x, q2y, r2p2 As Double
        If Flipped Then
            q1x = -x2h2 : q1y = -y2h2 : r2p1 = r2h2
            q2x = -x2h1 : q2y = -y2h1 : r2p2 = r2h1
            x = -x : y = -y
        Else
            q1x = x2h1 : q1y = y2h1 : r2p1 = r2h1
            q2x = x2h2 : q2y = y2h2 : r2p2 = r2h2
        End If
        Dim c1 As Double = Math.Max(0, r1h1 - rPin1) + Math.Max(0, r2p1 - rPin1)
        Dim c2 As Double = Math.Max(0, r1h2 - rPin2) + Math.Max(0, r2p2 - rPin2)
        Dim cMin As Double = Math.Min(c1, c2)
        ' A slop longer than 1 is cut back to 1.
        Dim SlopLength As Double = Math.Sqrt(dSx * dSx + dSy * dSy)
        If SlopLength > 1 Then
            dSx = dSx / SlopLength
            dSy = dSy / SlopLength
            SlopLength = 1
        End If
        Dim Twist As Double = dyS * cMin * (1 - SlopLength)
        ' Targets: flange-1 hole centres moved by the common shift and the opposite twists.
        Dim t1x As Double = x1h1 + cMin * dSx + Twist
        Dim t1y As Double = y1h1 + cMin * dSy
        Dim t2x As Double = x1h2 + cMin * dSx - Twist
        Dim t2y As Double = y1h2 + cMin * dSy
        Return RigidFit(q1x, q1y, q2x, q2y, t1x, t1y, t2x, t2y, x, y)
    End Function

    ''' <summary>
    ''' Maps a point (x, y) given in flange-2 coordinates into flange-1 coordinates for a
    ''' ring-centred flange pair. The centring ring (radius rRing) sits in the boss recess of each
    ''' flange; the pin (radius rPin) sits in the hole of each flange. The slop (dSx, dSy) spends
    ''' the ring's play on a shift of flange 2; dyS in [-1, 1] spends the pin's play across the
    ''' pin axis, which turns flange 2 about the ring. When Flipped, flange 2 is turned by 180
    ''' degrees and its pin hole is taken at the mirror position on the pin axis.
    ''' Returns {x, y}.
    ''' </summary>
    Public Function RingCenteredTransform(ByVal x1h As Double, ByVal y1h As Double, ByVal r1h As Double,
                                          ByVal x1b As Double, ByVal y1b As Double, ByVal r1b As Double,
                                          ByVal x2h As Double, ByVal y2h As Double, ByVal r2h As Double,
                                          ByVal x2b As Double, ByVal y2b As Double, ByVal r2b As Double,
                                          ByVal rPin As Double, ByVal rRing As Double,
                                          ByVal dSx As Double, ByVal dSy As Double, ByVal dyS As Double,
                                          ByVal Flipped As Boolean, ByVal x As Double, ByVal y As Double) As Double()
        If Flipped Then
            x2b = -x2b : y2b = -y2b
            x2h = -x2h
            x = -x : y = -y
        End If
        Dim cRing As Double = Math.Max(0, r1b - rRing) + Math.Max(0, r2b - rRing)
        Dim cPin As Double = Math.Max(0, r1h - rPin) + Math.Max(0, r2h - rPin)
        ' A slop longer than 1 is cut back to 1.
        Dim SlopLength As Double = Math.Max(1.0, Math.Sqrt(dSx * dSx + dSy * dSy))
        Dim ShiftX As Double = cRing * dSx / SlopLength
        Dim ShiftY As Double = cRing * dSy / SlopLength
        ' Ring centre (boss) and pin hole of flange 2 go to those of flange 1, shifted.
        Dim tbx As Double = x1b + ShiftX
        Dim tby As Double = y1b + ShiftY
        Dim thx As Double = x1h + ShiftX + dyS * cPin
        Dim thy As Double = y1h + ShiftY
        Return RigidFit(x2b, y2b, x2h, y2h, tbx, tby, thx, thy, x, y)
    End Function

    ''' <summary>
    ''' Rigid motion (rotation and shift) taking the segment (q1, q2) onto the direction of (t1,
    ''' t2) with matching midpoints, applied to (x, y). Returns {x, y}.
    ''' </summary>
    Private Function RigidFit(ByVal q1x As Double, ByVal q1y As Double, ByVal q2x As Double, ByVal q2y As Double,
                              ByVal t1x As Double, ByVal t1y As Double, ByVal t2x As Double, ByVal t2y As Double,
                              ByVal x As Double, ByVal y As Double) As Double()
        Dim Angle As Double = 0
        If (q2x - q1x) <> 0 Or (q2y - q1y) <> 0 Then
            Angle = Math.Atan2(t2y - t1y, t2x - t1x) - Math.Atan2(q2y - q1y, q2x - q1x)
        End If
        Dim ca As Double = Math.Cos(Angle)
        Dim sa As Double = Math.Sin(Angle)
        Dim qmx As Double = (q1x + q2x) / 2
        Dim qmy As Double = (q1y + q2y) / 2
        Dim tmx As Double = (t1x + t2x) / 2
        Dim tmy As Double = (t1y + t2y) / 2
        Dim Result(1) As Double
        Result(0) = tmx + ca * (x - qmx) - sa * (y - qmy)
        Result(1) = tmy + sa * (x - qmx) + ca * (y - qmy)
        Return Result
    End Function

#End Region

End Module
