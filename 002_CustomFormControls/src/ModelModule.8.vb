' Builds waveguide and lumped-circuit two-port models that each turn an array of mechanical or
' circuit values into frequency-dependent S-parameters. The serializable classes also expose a
' parameter-name list whose order matches the indexes read from MechValues, and a description. The
' two-argument getSParams prepares a fresh matrix on the frequency grid and forwards to the
' three-argument overload. That overload fills one 2×2 scattering matrix per frequency row and
' cascades the result with the incoming matrix. The two correlated-offset models first reduce
' flange, hole, pin and slop geometry to a lateral offset and a tilt angle through a transform
' helper, then add three offset contributions at each frequency. Clone copies an instance by
' serializing it to memory and reading it back.
Option Strict Off
Option Explicit On

Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.Units
Imports Agilent.SA.Vsa.VSAUnit
Imports Agilent.SA.Vsa.Vector
Imports Agilent.SA.Vsa.VectorComplex
Imports Agilent.SA.Vsa.Preselector
Imports Agilent.SA.FPComplex
Imports Agilent.SA.FPReal
Imports Agilent.SA.FPGeneric
Imports System
Imports System.Math
Imports System.IO
Imports System.Array
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports Complex_Number_Class

Partial Public Module ModelModule

    Partial Public Class RWG_RoundedOffset

        ''' <summary>
        ''' Display title for this rounded-corner offset-length model.
        ''' </summary>
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO RWG Offset Length with Rounded Corners"
            End Get
        End Property
        ''' <summary>
        ''' Every model in this module reports the same ".model" extension.
        ''' </summary>
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Convenience overload: builds a starting matrix on the mechanism's frequency grid and
        ''' hands it to the three-argument overload as the network to cascade with.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            ' Nine columns hold the frequency in column 1 and the real and imaginary parts of the
            ' four two-port S-parameters in the other eight, matching the ".s2p" layout passed to
            ' the constructor.
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' InitializeAsSParams prepares the starting matrix before it is passed on as
            ' SParamsIn.
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Models a length of lossy rectangular guide with rounded corners as a pure transmission
        ''' element, then cascades it after SParamsIn.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams As RealMatrix
            ' A new matrix is built here rather than reusing SParamsIn, so the input is only read
            ' by the final cascade.
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim a As Double 'waveguide width
            Dim b As Double 'waveguide height
            Dim r As Double
            Dim length As Double
            Dim sigma As Double

            ' MechValues must hold at least five entries. Index 2 feeds r for RoundCorners, index
            ' 3 is the line length and index 4 is sigma for GAMMA_Loss.
            a = MechValues(0)
            b = MechValues(1)
            r = MechValues(2)
            length = MechValues(3)
            sigma = MechValues(4)

            Dim lambdaG As Double
            Dim auxA As Double
            Dim auxB As Double

            Dim i As Integer
            Dim frequency As Double
            Dim Sc As ComplexMatrix
            Dim alpha As Double

            For i = 1 To SParams.NRows
                frequency = SParams.Element(i, 1)

                ' A fresh matrix each row keeps the entries of one frequency from carrying into
                ' the next. Only the transmission entries are set below.
                Sc = New ComplexMatrix(2, 2)
                ' alpha is cleared before GAMMA_Loss sets it, so the attenuation of the previous
                ' row is not reused.
                alpha = 0

                ' GAMMA_Loss and RoundCorners fill their first arguments. The code relies on alpha
                ' and lambdaG being written back for the gamma calculation below.
                GAMMA_Loss(alpha, sigma, a, b, frequency)
                RoundCorners(auxA, auxB, lambdaG, r, a, b, frequency)

                ' The propagation constant combines attenuation alpha with the phase constant
                ' 2π/lambdaG.
                Dim gamma As Complex = New Complex(alpha, 2 * Math.PI / lambdaG)

                ' Example: with no loss, lambdaG 0.5 and length 0.25 in the same unit,
                ' gamma·length = jπ, so S21 = exp(−jπ) = −1, a half-wave delay.
                Sc.Element(2, 1) = modComplexFunctions.Exp(-gamma * length)
                ' The section is reciprocal, so S12 mirrors S21.
                Sc.Element(1, 2) = Sc.Element(2, 1)

                SParams.SMatrix(i) = Sc
            Next

            ' The result is this section cascaded with SParamsIn. With the two-argument overload,
            ' SParamsIn is the initialized starting matrix.
            getSParams = SParams.CascadeSParameters(SParamsIn)

        End Function
    End Class

    ''' <summary>
    ''' Connector model for a two-pin rectangular-waveguide flange joint: combines aperture, hole,
    ''' pin and slop displacements into a lateral offset and a tilt angle, then turns them into a
    ''' reciprocal two-port.
    ''' </summary>
    <Serializable()> Public Class RWG_TwoPinCorrelatedOffset
        Implements System.ICloneable
        ''' <summary>
        ''' Holds the 29 parameter names. Their index order is the order getSParams reads
        ''' MechValues, so both must change together.
        ''' </summary>
        Private myNameList() As String
        ''' <summary>
        ''' Deep copy: the whole object is serialized with BinaryFormatter into a memory stream, the
        ''' stream is rewound to the start, and a new instance is read back. It depends on the
        ''' Serializable attribute on the class and its fields.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()

            formatter.Serialize(stream, Me)

            ' Without rewinding, Deserialize would start reading at the end of the stream.
            stream.Seek(0, SeekOrigin.Begin)

            Return formatter.Deserialize(stream)

        End Function

        ''' <summary>
        ''' ReDim to 28 gives indexes 0 through 28, one per MechValues entry used by getSParams.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ReDim myNameList(28)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 H-Plane aperture (width) displacement"
            myNameList(3) = "Port 2 H-Plane aperture (width) displacement"
            myNameList(4) = "Port 1 E-Plane aperture (height) displacement"
            myNameList(5) = "Port 2 E-Plane aperture (height) displacement"
            myNameList(6) = "Additional Port 1 aperture 2-D displacement magnitude"
            myNameList(7) = "Additional Port 1 aperture displacement angle [0, 2 pi]"
            myNameList(8) = "Additional Port 2 aperture 2-D displacement magnitude"
            myNameList(9) = "Additional Port 2 aperture displacement angle [0, 2 pi]"
            myNameList(10) = "Flange 1 hole 1 2-D displacement magnitude"
            myNameList(11) = "Flange 1 hole 1 displacement angle [0, 2 pi]"
            myNameList(12) = "Flange 1 hole 1 diameter"
            myNameList(13) = "Flange 1 hole 2 2-D displacement magnitude"
            myNameList(14) = "Flange 1 hole 2 displacement angle [0, 2 pi]"
            myNameList(15) = "Flange 1 hole 2 diameter"
            myNameList(16) = "Flange 2 hole 1 2-D displacement magnitude"
            myNameList(17) = "Flange 2 hole 1 displacement angle [0, 2 pi]"
            myNameList(18) = "Flange 2 hole 1 diameter"
            myNameList(19) = "Flange 2 hole 2 2-D displacement magnitude"
            myNameList(20) = "Flange 2 hole 2 displacement angle [0, 2 pi]"
            myNameList(21) = "Flange 2 hole 2 diameter"
            myNameList(22) = "Pin 1 diameter"
            myNameList(23) = "Pin 2 diameter"
            myNameList(24) = "Distance of pins from center of flange"
            myNameList(25) = "Slop 2-D displacement magnitude [-1,1]"
            myNameList(26) = "Slop displacement angle [0, 2 pi]"
            myNameList(27) = "Slop displacement amplitude [-1,1]"
            myNameList(28) = "Orientation [+/- flips orientation 180 degrees]"
        End Sub

        ''' <summary>
        ''' Marks the model as a two-port that passes signal through, not a one-port termination.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        ''' <summary>
        ''' Seven entries: a summary, blank spacer entries, source notes for the lateral and angular
        ''' parts, a verification note, and an author line.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(6) As String
                myDescription(0) = "Correlated E-plane/H-plane (height/width) displacement at a two-pin rectangular-waveguide interface including angular displacement."
                myDescription(1) = vbNullString
                myDescription(2) = "Lateral displacement from J. D. Hunter, 'The displaced rectangular waveguide junction and its use as an adjustable reference reflection,' IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984. Ignores theta from fig. 6. The angle of the pin offset should be uniformly distributed over [0, 2*pi] or equivalent range. You can simulate flipping the orientation by 180 degrees by putting in +/-1 distribution, or just 0 to keep the orientation constant."
                myDescription(3) = "Angle displacement from model based on HFSS simulations presented in J.R. Lindqvist, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol."
                myDescription(4) = "Verified by comparison to HFSS in J.R. Lindqvist, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol."
                myDescription(5) = ""
                myDescription(6) = "Authored by Jonas Lindqvist."
                getDescription = myDescription
            End Get
        End Property

        ''' <summary>
        ''' Returns the field array itself, so a caller that edits the array changes this instance's
        ''' names.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "PELSALIO Two-Pin RWG Correlated Lateral and Angular Displacement"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Same delegation as in the other models: a fresh starting matrix on the frequency grid is
        ''' passed to the three-argument overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Reduces the 29 mechanical values to an H-plane offset dxD, an E-plane offset dyD and a
        ''' tilt angle in degrees. It reports accuracy limits through ErrorReport, then builds one
        ''' matrix per frequency from three summed offset terms.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim Sc As ComplexMatrix
            ' Sc is created once and replaced per row by the result of SParams_B_Y0.
            Sc = New ComplexMatrix(2, 2)

            Dim a As Double 'waveguide width
            Dim b As Double 'waveguide height
            Dim dx1 As Double 'Port 1 H-Plane aperture (width) displacement
            Dim dx2 As Double 'Port 2 H-Plane aperture (width) displacement
            Dim dy1 As Double 'Port 1 E-Plane aperture (height) displacement
            Dim dy2 As Double 'Port 2 E-Plane aperture (height) displacement

            ' Indexes 0–5 are the guide size and the base per-port offsets. Indexes 6–28 follow
            ' the name list set in the constructor.
            a = MechValues(0)
            b = MechValues(1)
            dx1 = MechValues(2)
            dx2 = MechValues(3)
            dy1 = MechValues(4)
            dy2 = MechValues(5)

            Dim dxA1 As Double 'Additional Port 1 aperture 2-D displacement magnitude
            Dim dphA1 As Double 'Additional Port 1 aperture displacement angle [0, 2 pi]
            Dim dxA2 As Double 'Additional Port 2 aperture 2-D displacement magnitude
            Dim dphA2 As Double 'Additional Port 2 aperture displacement angle [0, 2 pi]

            Dim dxB1h1 As Double 'Flange 1 hole 1 2-D displacement magnitude
            Dim dphB1h1 As Double 'Flange 1 hole 1 displacement angle [0, 2 pi]
            Dim d1h1 As Double 'Flange 1 hole 1 diameter
            Dim dxB1h2 As Double 'Flange 1 hole 2 2-D displacement magnitude
            Dim dphB1h2 As Double 'Flange 1 hole 2 displacement angle [0, 2 pi]
            Dim d1h2 As Double 'Flange 1 hole 2 diameter
            Dim dxB2h1 As Double 'Flange 2 hole 1 2-D displacement magnitude
            Dim dphB2h1 As Double 'Flange 2 hole 1 displacement angle [0, 2 pi]
            Dim d2h1 As Double 'Flange 2 hole 1 diameter
            Dim dxB2h2 As Double 'Flange 2 hole 2 2-D displacement magnitude
            Dim dphB2h2 As Double 'Flange 2 hole 2 displacement angle [0, 2 pi]
            Dim d2h2 As Double 'Flange 2 hole 2 diameter
            Dim d1 As Double 'Pin 1 diameter
            Dim d2 As Double 'Pin 2 diameter
            Dim dp As Double 'Distance of pins from center of flange
            Dim dxS As Double 'Slop 2-D displacement magnitude
            Dim dphS As Double 'Slop displacement angle [0, 2 pi]
            Dim dSx As Double 'Slop x displacement
            Dim dSy As Double 'Slop y displacement
            Dim dyS As Double 'Slop displacement amplitude [-1,1]
            Dim Orientation As Double 'Orientation [+/- flips orientation 180 degrees]

            dxA1 = MechValues(6) 'Additional Port 1 aperture 2-D displacement magnitude
            dphA1 = MechValues(7) 'Additional Port 1 aperture displacement angle [0, 2 pi]
            Dim dx1A As Double 'total x displacement port 1
            Dim dy1A As Double 'total y displacement port 1
            ' Each port's total offset is its base x/y offset plus an extra polar vector. Example:
            ' dxA1 = 0.01 at dphA1 = π/2 adds 0 to x and 0.01 to y.
            dx1A = dx1 + dxA1 * Cos(dphA1)
            dy1A = dy1 + dxA1 * Sin(dphA1)
            dxA2 = MechValues(8) 'Additional Port 2 aperture 2-D displacement magnitude
            dphA2 = MechValues(9) 'Additional Port 2 aperture displacement angle [0, 2 pi]
            Dim dx2A As Double 'total x displacement port 2
            Dim dy2A As Double 'total y displacement port 2
            dx2A = dx2 + dxA2 * Cos(dphA2)
            dy2A = dy2 + dxA2 * Sin(dphA2)

            dxB1h1 = MechValues(10) 'Flange 1 hole 1 2-D displacement magnitude
            dphB1h1 = MechValues(11) 'Flange 1 hole 1 displacement angle [0, 2 pi]
            Dim dx1B1h1 As Double 'x displacement of flange 1, hole 1
            Dim dy1B1h1 As Double 'y displacement of flange 1, hole 1
            ' Hole positions are stored as magnitude and angle and converted to x/y here. With
            ' magnitude 0 the hole sits at its nominal place.
            dx1B1h1 = dxB1h1 * Cos(dphB1h1)
            dy1B1h1 = dxB1h1 * Sin(dphB1h1)
            d1h1 = MechValues(12) 'Flange 1 hole 1 diameter
            dxB1h2 = MechValues(13) 'Flange 1 hole 2 2-D displacement magnitude
            dphB1h2 = MechValues(14) 'Flange 1 hole 2 displacement angle [0, 2 pi]
            Dim dx1B1h2 As Double 'x displacement of flange 1, hole 2
            Dim dy1B1h2 As Double 'y displacement of flange 1, hole 2
            dx1B1h2 = dxB1h2 * Cos(dphB1h2)
            dy1B1h2 = dxB1h2 * Sin(dphB1h2)
            d1h2 = MechValues(15) 'Flange 1 hole 2 diameter

            dxB2h1 = MechValues(16) 'Flange 2 hole 1 2-D displacement magnitude
            dphB2h1 = MechValues(17) 'Flange 2 hole 1 displacement angle [0, 2 pi]
            Dim dx2B2h1 As Double 'x displacement of flange 2, hole 1
            Dim dy2B2h1 As Double 'y displacement of flange 2, hole 1
            dx2B2h1 = dxB2h1 * Cos(dphB2h1)
            dy2B2h1 = dxB2h1 * Sin(dphB2h1)
            d2h1 = MechValues(18) 'Flange 2 hole 1 diameter
            dxB2h2 = MechValues(19) 'Flange 2 hole 2 2-D displacement magnitude
            dphB2h2 = MechValues(20) 'Flange 2 hole 2 displacement angle [0, 2 pi]
            Dim dx2B2h2 As Double 'x displacement of flange 2, hole 2
            Dim dy2B2h2 As Double 'y displacement of flange 2, hole 2
            dx2B2h2 = dxB2h2 * Cos(dphB2h2)
            dy2B2h2 = dxB2h2 * Sin(dphB2h2)
            d2h2 = MechValues(21) 'Flange 2 hole 2 diameter

            d1 = MechValues(22) 'Pin 1 diameter
            d2 = MechValues(23) 'Pin 2 diameter
            dp = MechValues(24) 'Distance of pins from center of flange

            dxS = MechValues(25) 'Slop 2-D displacement magnitude
            dphS = MechValues(26) 'Slop displacement angle [0, 2 pi]
            ' The slop vector is converted the same way. dyS is passed separately to the transform
            ' as an amplitude.
            dSx = dxS * Cos(dphS)
            dSy = dxS * Sin(dphS)
            dyS = MechValues(27) 'Slop displacement amplitude [-1,1]
            Orientation = MechValues(28) 'Orientation [+/- flips orientation 180 degrees]

            ' The two pins sit on the y axis at ±dp from the flange centre, so hole 1 offsets are
            ' shifted by +dp and hole 2 offsets by −dp. Example: dp = 5 with no hole error puts
            ' hole 1 at y = 5 and hole 2 at y = −5.
            dy1B1h1 = dy1B1h1 + dp 'Take into account distance of pins from center of flange
            dy2B2h1 = dy2B2h1 + dp 'Take into account distance of pins from center of flange
            dy1B1h2 = dy1B1h2 - dp 'Take into account distance of pins from center of flange
            dy2B2h2 = dy2B2h2 - dp 'Take into account distance of pins from center of flange

            Dim dA As Double()
            ReDim dA(1)
            ' Diameters are halved to radii. Orientation > 0 turns the numeric orientation into a
            ' flag: positive values give True, zero or negative give False. The last two arguments
            ' are the port-2 aperture position, and the two returned values are used as that
            ' point's x and y after mating.
            dA = TwoPinTransform(dx1B1h1, dy1B1h1, d1h1 / 2, dx1B1h2, dy1B1h2, d1h2 / 2, dx2B2h1, dy2B2h1, d2h1 / 2, dx2B2h2, dy2B2h2, d2h2 / 2, d1 / 2, d2 / 2, dSx, dSy, dyS, Orientation > 0, dx2A, dy2A)
            Dim dxA As Double
            Dim dyA As Double
            dxA = dA(0)
            dyA = dA(1)

            Dim dA10 As Double()
            ReDim dA10(1)
            ' The same transform with the port-2 point moved one unit in +y. The change between
            ' the two results shows how the flange mating rotates a vertical step.
            dA10 = TwoPinTransform(dx1B1h1, dy1B1h1, d1h1 / 2, dx1B1h2, dy1B1h2, d1h2 / 2, dx2B2h1, dy2B2h1, d2h1 / 2, dx2B2h2, dy2B2h2, d2h2 / 2, d1 / 2, d2 / 2, dSx, dSy, dyS, Orientation > 0, dx2A, 1 + dy2A)
            Dim dphA10 As Double
            ' Small-angle estimate: the x change per unit y change is taken as the tilt in radians
            ' and converted to degrees. Example: a change of (0.01, 1.0) gives 180/π × 0.01 ≈
            ' 0.573 degrees.
            dphA10 = 180 / Math.PI * (dA10(0) - dA(0)) / (dA10(1) - dA(1))
            ' If the transformed y step is negative, as after a 180-degree flip, the angle is
            ' negated.
            If dA10(1) - dA(1) < 0 Then dphA10 = -dphA10

            Dim dxD As Double 'offset in x direction (width or H-plane) after displacement due to waveguide misalignment
            Dim dyD As Double 'offset in y direction (height or E-plane) after displacement due to waveguide misalignment
            ' The offsets used by the model are the port-2 aperture position after mating,
            ' relative to port 1's total offset.
            dxD = dxA - dx1A
            dyD = dyA - dy1A
            ' Offsets beyond a quarter of the guide dimension are reported as outside the model's
            ' accurate range. Example: b = 0.2 gives a limit of 0.05. The calculation still
            ' proceeds.
            If modComplexFunctions.Abs(dyD) > 0.25 * modComplexFunctions.Abs(b) Then
                MechanismList1.ErrorReport = "E-plane offset of " & dyD.ToString & " is too large compared to waveguide height of " & b.ToString & " to give accurate results."
            End If
            If modComplexFunctions.Abs(dxD) > 0.25 * modComplexFunctions.Abs(a) Then
                MechanismList1.ErrorReport = "H-plane offset of " & dxD.ToString & " is too large compared to waveguide height of " & a.ToString & " to give accurate results."
            End If
            ' The high-frequency check uses the last frequency row and the low check uses the
            ' first. Example: if λ0 at the last row is 0.375 mm, a above 0.3825 mm is flagged. If
            ' λ0 at the first row is 0.6 mm, a below 0.33 mm is flagged.
            If a > 1.02 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too high to calculate H-plane offset accurately."
            End If
            If a < 0.55 * Lambda0_Meters(SParams.Element(1, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too low to calculate H-plane offset accurately."
            End If
            ' Tilt angles above 6 degrees in either direction are flagged as outside the angle
            ' model's range.
            If modComplexFunctions.Abs(dphA10) > 6 Then
                MechanismList1.ErrorReport = "Angle is too high to calculate angle offset accurately."
            End If

            Dim Sw As Double
            Dim Sh As Double
            Dim Sphi As Double

            Dim i As Integer
            Dim frequency As Double

            ' Per frequency, each helper fills its first argument. The width and height calls pass
            ' the two guide dimensions in swapped order, with the offset's own dimension first.
            For i = 1 To SParams.NRows
                frequency = SParams.Element(i, 1)

                WidthOffset_Hunter(Sw, dxD, a, b, frequency)
                HeightOffset_Hunter(Sh, dyD, b, a, frequency)
                AngleOffset(Sphi, dphA10, a, frequency)

                ' The three contributions are added, and the single sum is turned into the 2×2
                ' matrix by SParams_B_Y0.
                Sc = SParams_B_Y0(Sw + Sh + Sphi)

                SParams.SMatrix(i) = Sc
            Next

            ' As in the other models, the per-frequency matrix is cascaded with SParamsIn to give
            ' the result.
            getSParams = SParams.CascadeSParameters(SParamsIn)

        End Function
    End Class

    ''' <summary>
    ''' Connector model for a ring-centered waveguide flange: a hole and a boss per flange plus a
    ''' ring set the lateral offset and tilt, with angular play limited by the outer pins.
    ''' </summary>
    <Serializable()> Public Class RWG_RingCenteredCorrelatedOffset
        Implements System.ICloneable
        ''' <summary>
        ''' 29 names in the same MechValues order read by getSParams. Indexes 10–21 describe a hole
        ''' and a boss per flange instead of two holes.
        ''' </summary>
        Private myNameList() As String
        ''' <summary>
        ''' Same serialize-then-deserialize deep copy as the two-pin model.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim stream As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()

            formatter.Serialize(stream, Me)

            stream.Seek(0, SeekOrigin.Begin)

            Return formatter.Deserialize(stream)

        End Function

        ''' <summary>
        ''' Indexes 22 and 23 are the pin and ring diameters. The rest mirror the two-pin list.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ReDim myNameList(28)
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 H-Plane aperture (width) displacement"
            myNameList(3) = "Port 2 H-Plane aperture (width) displacement"
            myNameList(4) = "Port 1 E-Plane aperture (height) displacement"
            myNameList(5) = "Port 2 E-Plane aperture (height) displacement"
            myNameList(6) = "Additional Port 1 aperture 2-D displacement magnitude"
            myNameList(7) = "Additional Port 1 aperture displacement angle [0, 2 pi]"
            myNameList(8) = "Additional Port 2 aperture 2-D displacement magnitude"
            myNameList(9) = "Additional Port 2 aperture displacement angle [0, 2 pi]"
            myNameList(10) = "Flange 1 hole 2-D displacement magnitude"
            myNameList(11) = "Flange 1 hole displacement angle [0, 2 pi]"
            myNameList(12) = "Flange 1 hole diameter"
            myNameList(13) = "Flange 1 boss 2-D displacement magnitude"
            myNameList(14) = "Flange 1 boss displacement angle [0, 2 pi]"
            myNameList(15) = "Flange 1 boss diameter"
            myNameList(16) = "Flange 2 hole 2-D displacement magnitude"
            myNameList(17) = "Flange 2 hole displacement angle [0, 2 pi]"
            myNameList(18) = "Flange 2 hole diameter"
            myNameList(19) = "Flange 2 boss 2-D displacement magnitude"
            myNameList(20) = "Flange 2 boss displacement angle [0, 2 pi]"
            myNameList(21) = "Flange 2 boss diameter"
            myNameList(22) = "Pin diameter"
            myNameList(23) = "Ring diameter"
            myNameList(24) = "Distance of pins from center of flange"
            myNameList(25) = "Slop 2-D displacement magnitude [-1,1]"
            myNameList(26) = "Slop displacement angle [0, 2 pi]"
            myNameList(27) = "Slop displacement amplitude [-1,1]"
            myNameList(28) = "Orientation [+/- flips orientation 180 degrees]"
        End Sub

        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        ''' <summary>
        ''' Same seven-entry layout as the two-pin description, with a ring-centered summary.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(6) As String
                myDescription(0) = "Correlated E-plane/H-plane (height/width) displacement for a ring-centered rectangular-waveguide interface including angular displacement limited by outer pins."
                myDescription(1) = vbNullString
                myDescription(2) = "Lateral displacement from J. D. Hunter, 'The displaced rectangular waveguide junction and its use as an adjustable reference reflection,' IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984. Ignores theta from fig. 6. The angle of the pin offset should be uniformly distributed over [0, 2*pi] or equivalent range. You can simulate flipping the orientation by 180 degrees by putting in +/-1 distribution, or just 0 to keep the orientation constant."
                myDescription(3) = "Angle displacement from model based on HFSS simulations presented in J.R. Lindqvist, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol."
                myDescription(4) = "Verified by comparison to HFSS in J.R. Lindqvist, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol."
                myDescription(5) = ""
                myDescription(6) = "Authored by Jonas Lindqvist."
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
                getTitle = "PELSALIO Ring-Centered RWG Correlated Lateral and Angular Displacement"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Same delegation as the two-pin model.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Follows the same steps as the two-pin model. Only the geometry inputs and
        ''' RingCenteredTransform differ.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim Sc As ComplexMatrix
            Sc = New ComplexMatrix(2, 2)

            Dim a As Double 'waveguide width
            Dim b As Double 'waveguide height
            Dim dx1 As Double 'Port 1 H-Plane aperture (width) displacement
            Dim dx2 As Double 'Port 2 H-Plane aperture (width) displacement
            Dim dy1 As Double 'Port 1 E-Plane aperture (height) displacement
            Dim dy2 As Double 'Port 2 E-Plane aperture (height) displacement

            a = MechValues(0)
            b = MechValues(1)
            dx1 = MechValues(2)
            dx2 = MechValues(3)
            dy1 = MechValues(4)
            dy2 = MechValues(5)

            Dim dxA1 As Double 'Additional Port 1 aperture 2-D displacement magnitude
            Dim dphA1 As Double 'Additional Port 1 aperture displacement angle [0, 2 pi]
            Dim dxA2 As Double 'Additional Port 2 aperture 2-D displacement magnitude
            Dim dphA2 As Double 'Additional Port 2 aperture displacement angle [0, 2 pi]

            Dim dxB1h As Double 'Flange 1 hole 2-D displacement magnitude
            Dim dphB1h As Double 'Flange 1 hole displacement angle [0, 2 pi]
            Dim d1h As Double 'Flange 1 hole diameter
            Dim dxB1b As Double 'Flange 1 boss 2-D displacement magnitude
            Dim dphB1b As Double 'Flange 1 boss displacement angle [0, 2 pi]
            Dim d1b As Double 'Flange 1 boss diameter
            Dim dxB2h As Double 'Flange 2 hole 2-D displacement magnitude
            Dim dphB2h As Double 'Flange 2 hole displacement angle [0, 2 pi]
            Dim d2h As Double 'Flange 2 hole diameter
            Dim dxB2b As Double 'Flange 2 boss 2-D displacement magnitude
            Dim dphB2b As Double 'Flange 2 boss displacement angle [0, 2 pi]
            Dim d2b As Double 'Flange 2 boss diameter
            Dim d1 As Double 'Pin diameter
            Dim dx1D As Double 'Ring diameter
            Dim dp As Double 'Distance of pins from center of flange
            Dim dxS As Double 'Slop 2-D displacement magnitude
            Dim dphS As Double 'Slop displacement angle [0, 2 pi]
            Dim dSx As Double 'Slop x displacement
            Dim dSy As Double 'Slop y displacement
            Dim dyS As Double 'Slop displacement amplitude [-1,1]
            Dim Orientation As Double 'Orientation [+/- flips orientation 180 degrees]

            dxA1 = MechValues(6) 'Additional Port 1 aperture 2-D displacement magnitude
            dphA1 = MechValues(7) 'Additional Port 1 aperture displacement angle [0, 2 pi]
            Dim dx1A As Double 'total x displacement port 1
            Dim dy1A As Double 'total y displacement port 1
            dx1A = dx1 + dxA1 * Cos(dphA1)
            dy1A = dy1 + dxA1 * Sin(dphA1)
            dxA2 = MechValues(8) 'Additional Port 2 aperture 2-D displacement magnitude
            dphA2 = MechValues(9) 'Additional Port 2 aperture displacement angle [0, 2 pi]
            Dim dx2A As Double 'total x displacement port 2
            Dim dy2A As Double 'total y displacement port 2
            dx2A = dx2 + dxA2 * Cos(dphA2)
            dy2A = dy2 + dxA2 * Sin(dphA2)

            dxB1h = MechValues(10) 'Flange 1 hole 2-D displacement magnitude
            dphB1h = MechValues(11) 'Flange 1 hole displacement angle [0, 2 pi]
            Dim dx1B1h As Double 'x displacement of flange 1, hole
            Dim dy1B1h As Double 'y displacement of flange 1, hole
            ' Hole and boss offsets use the same polar-to-x/y conversion as the port offsets.
            dx1B1h = dxB1h * Cos(dphB1h)
            dy1B1h = dxB1h * Sin(dphB1h)
            d1h = MechValues(12) 'Flange 1 hole diameter
            dxB1b = MechValues(13) 'Flange 1 boss 2-D displacement magnitude
            dphB1b = MechValues(14) 'Flange 1 boss displacement angle [0, 2 pi]
            Dim dx1B1b As Double 'x displacement of flange 1, boss
            Dim dy1B1b As Double 'y displacement of flange 1, boss
            dx1B1b = dxB1b * Cos(dphB1b)
            dy1B1b = dxB1b * Sin(dphB1b)
            d1b = MechValues(15) 'Flange 1 boss diameter

            dxB2h = MechValues(16) 'Flange 2 hole 2-D displacement magnitude
            dphB2h = MechValues(17) 'Flange 2 hole displacement angle [0, 2 pi]
            Dim dx2B2h As Double 'x displacement of flange 2, hole
            Dim dy2B2h As Double 'y displacement of flange 2, hole
            dx2B2h = dxB2h * Cos(dphB2h)
            dy2B2h = dxB2h * Sin(dphB2h)
            d2h = MechValues(18) 'Flange 2 hole diameter
            dxB2b = MechValues(19) 'Flange 2 boss 2-D displacement magnitude
            dphB2b = MechValues(20) 'Flange 2 boss displacement angle [0, 2 pi]
            Dim dx2B2b As Double 'x displacement of flange 2, boss
            Dim dy2B2b As Double 'y displacement of flange 2, boss
            dx2B2b = dxB2b * Cos(dphB2b)
            dy2B2b = dxB2b * Sin(dphB2b)
            d2b = MechValues(21) 'Flange 2 boss diameter

            d1 = MechValues(22) 'Pin diameter
            ' dx1D holds the ring diameter and is halved to a radius at the transform call.
            dx1D = MechValues(23) 'Ring diameter
            dp = MechValues(24) 'Distance of pins from center of flange

            dxS = MechValues(25) 'Slop 2-D displacement magnitude
            dphS = MechValues(26) 'Slop displacement angle [0, 2 pi]
            dSx = dxS * Cos(dphS)
            dSy = dxS * Sin(dphS)
            dyS = MechValues(27) 'Slop displacement amplitude [-1,1]
            Orientation = MechValues(28) 'Orientation [+/- flips orientation 180 degrees]

            ' Only the holes are shifted by dp. The boss keeps its own polar offset around the
            ' flange centre.
            dy1B1h = dy1B1h + dp 'Take into account distance of pins from center of flange
            dy2B2h = dy2B2h + dp 'Take into account distance of pins from center of flange

            Dim dA As Double()
            ReDim dA(1)
            ' The argument order mirrors TwoPinTransform. The boss replaces the second hole, and
            ' the pin and ring radii replace the two pin radii.
            dA = RingCenteredTransform(dx1B1h, dy1B1h, d1h / 2, dx1B1b, dy1B1b, d1b / 2, dx2B2h, dy2B2h, d2h / 2, dx2B2b, dy2B2b, d2b / 2, d1 / 2, dx1D / 2, dSx, dSy, dyS, Orientation > 0, dx2A, dy2A)
            Dim dxA As Double
            Dim dyA As Double
            dxA = dA(0)
            dyA = dA(1)

            Dim dA10 As Double()
            ReDim dA10(1)
            ' Second evaluation one unit higher in y, used for the tilt estimate as in the two-pin
            ' model.
            dA10 = RingCenteredTransform(dx1B1h, dy1B1h, d1h / 2, dx1B1b, dy1B1b, d1b / 2, dx2B2h, dy2B2h, d2h / 2, dx2B2b, dy2B2b, d2b / 2, d1 / 2, dx1D / 2, dSx, dSy, dyS, Orientation > 0, dx2A, 1 + dy2A)
            Dim dphA10 As Double
            dphA10 = 180 / Math.PI * (dA10(0) - dA(0)) / (dA10(1) - dA(1))
            If dA10(1) - dA(1) < 0 Then dphA10 = -dphA10

            Dim dxD As Double 'offset in x direction (width or H-plane) after displacement due to waveguide misalignment
            Dim dyD As Double 'offset in y direction (height or E-plane) after displacement due to waveguide misalignment
            dxD = dxA - dx1A
            dyD = dyA - dy1A
            ' Same quarter-dimension, frequency-range and 6-degree limits as the two-pin model,
            ' reported through ErrorReport.
            If modComplexFunctions.Abs(dyD) > 0.25 * modComplexFunctions.Abs(b) Then
                MechanismList1.ErrorReport = "E-plane offset of " & dyD.ToString & " is too large compared to waveguide height of " & b.ToString & " to give accurate results."
            End If
            If modComplexFunctions.Abs(dxD) > 0.25 * modComplexFunctions.Abs(a) Then
                MechanismList1.ErrorReport = "H-plane offset of " & dxD.ToString & " is too large compared to waveguide height of " & a.ToString & " to give accurate results."
            End If
            If a > 1.02 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too high to calculate H-plane offset accurately."
            End If
            If a < 0.55 * Lambda0_Meters(SParams.Element(1, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too low to calculate H-plane offset accurately."
            End If
            If modComplexFunctions.Abs(dphA10) > 6 Then
                MechanismList1.ErrorReport = "Angle is too high to calculate angle offset accurately."
            End If

            Dim Sw As Double
            Dim Sh As Double
            Dim Sphi As Double

            Dim i As Integer
            Dim frequency As Double

            ' Per-frequency construction identical to the two-pin model.
            For i = 1 To SParams.NRows
                frequency = SParams.Element(i, 1)

                WidthOffset_Hunter(Sw, dxD, a, b, frequency)
                HeightOffset_Hunter(Sh, dyD, b, a, frequency)
                AngleOffset(Sphi, dphA10, a, frequency)

                Sc = SParams_B_Y0(Sw + Sh + Sphi)

                SParams.SMatrix(i) = Sc
            Next

            getSParams = SParams.CascadeSParameters(SParamsIn)

        End Function
    End Class

    ''' <summary>
    ''' Two-port shunt element: a conductance in parallel with a capacitance across a 50-ohm line.
    ''' </summary>
    <Serializable()> Public Class Generic_ShuntC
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
            ' Two values: MechValues(0) is the conductance and MechValues(1) is the capacitance.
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
                Dim myDescription(2) As String
                myDescription(0) = "Shunt conductance and capacitance in a 50 ohm system."
                myDescription(1) = vbNullString
                myDescription(2) = "Authored by Jonas Lindqvist."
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
                getTitle = "Shunt G and C"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Uses the normalized shunt admittance y = 50·(G + jωC) to form a symmetric, reciprocal
        ''' two-port, then cascades it with SParamsIn.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim Sc As ComplexMatrix
            Sc = New ComplexMatrix(2, 2)

            Dim j As Integer
            Dim frequencyj As Double

            Dim gs As Double
            Dim cs As Double

            gs = MechValues(0)
            cs = MechValues(1)

            For j = 1 To SParams.NRows

                frequencyj = SParams.Element(j, 1)

                Dim wc As Double
                Dim yc As Double

                ' Frequencies are scaled by 1e9, so the grid is read in GHz. Example: 1 GHz and 1
                ' pF give wc = 2π·1e9·1e-12·50 ≈ 0.314.
                wc = 2 * Math.PI * frequencyj * 1.0E+09 * cs * 50
                yc = gs * 50

                ' For a shunt admittance y on a matched line, S11 = −y/(2+y). Example: G = 0.02 S
                ' and C = 0 give y = 1, so S11 = −1/3.
                Sc.Element(1, 1) = -ToComplex(yc, wc) / ToComplex(2 + yc, wc)
                Sc.Element(2, 2) = Sc.Element(1, 1)

                ' S21 = 2/(2+y). The same example gives 2/3. With y = 0 it is 1, a perfect thru.
                Sc.Element(2, 1) = ToComplex(2, 0) / ToComplex(2 + yc, wc)
                Sc.Element(1, 2) = Sc.Element(2, 1)

                SParams.SMatrix(j) = Sc

            Next

            getSParams = SParams.CascadeSParameters(SParamsIn)

        End Function
    End Class

    ''' <summary>
    ''' Two-port shunt branch of a lossy capacitor (G parallel to C) in series with a lossy inductor
    ''' (R in series with L), across a 50-ohm line.
    ''' </summary>
    <Serializable()> Public Class Generic_ShuntLC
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
            ' MechValues order: 0 conductance, 1 capacitance, 2 resistance, 3 inductance.
            ReDim myNameList(3)
            myNameList(0) = "Conductance"
            myNameList(1) = "Capacitance"
            myNameList(2) = "Resistance"
            myNameList(3) = "Inductance"
        End Sub

        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                myDescription(0) = "Shunt L-C resonant circuit in a 50 ohm system. The inductor and capacitor that make up the resonant circuit are in series with each other. The capacitor has a conductance in shunt with it to provide for loss. The inductor has a resistance in series with it to provide for loss."
                myDescription(1) = vbNullString
                myDescription(2) = "Authored by Jonas Lindqvist."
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
                getTitle = "Shunt L-C resonant circuit with loss"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Builds the normalized branch impedance, inverts it to an admittance, and applies the
        ''' same shunt formulas as the shunt C model. Two degenerate branches are handled first.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim Sc As ComplexMatrix
            Sc = New ComplexMatrix(2, 2)

            Dim j As Integer
            Dim frequencyj As Double

            Dim gs As Double
            Dim cs As Double
            Dim rs As Double
            Dim ls As Double

            gs = MechValues(0)
            cs = MechValues(1)
            rs = MechValues(2)
            ls = MechValues(3)

            For j = 1 To SParams.NRows

                frequencyj = SParams.Element(j, 1)

                Dim wc As Double
                Dim yc As Double
                Dim wl As Double
                Dim zl As Double

                ' Capacitor terms are normalized as admittance (×50) and inductor terms as
                ' impedance (÷50). The frequency is again taken in GHz.
                wc = 2 * Math.PI * frequencyj * 1.0E+09 * cs * 50
                yc = gs * 50
                wl = 2 * Math.PI * frequencyj * 1.0E+09 * ls / 50
                zl = rs / 50

                Dim ya As Complex
                ya = New Complex

                ' With no capacitor admittance the branch is open, so the element is an ideal
                ' thru: S11 = 0 and S21 = 1.
                If Math.Abs(yc) + Math.Abs(wc) = 0 Then
                    Sc.Element(1, 1) = ToComplex(0.0, 0.0)
                    Sc.Element(2, 2) = Sc.Element(1, 1)
                    Sc.Element(2, 1) = ToComplex(1.0, 0.0)
                    Sc.Element(1, 2) = Sc.Element(2, 1)
                Else
                    ' The branch impedance is 1/(yc + jwc) plus zl + jwl. Example: with G = 0 and
                    ' R = 0 it is j(wl − 1/wc), which is zero at series resonance where wl·wc = 1.
                    ya = ToComplex(1, 0) / ToComplex(yc, wc)
                    ya = ya + ToComplex(zl, wl)
                    ' A zero branch impedance shorts the line, giving S11 = −1 and no
                    ' transmission. This also keeps the division below from receiving zero.
                    If modComplexFunctions.Abs(ya) = 0 Then
                        Sc.Element(1, 1) = ToComplex(-1, 0)
                        Sc.Element(2, 2) = Sc.Element(1, 1)
                        Sc.Element(2, 1) = ToComplex(0, 0)
                        Sc.Element(1, 2) = Sc.Element(2, 1)
                    Else
                        Dim z As Complex
                        z = New Complex
                        ' z is the branch admittance. The shunt formulas S11 = −z/(2+z) and S21 =
                        ' 2/(2+z) then apply as in the shunt C model.
                        z = ToComplex(1, 0) / ya
                        Sc.Element(1, 1) = -z / (ToComplex(2, 0) + z)
                        Sc.Element(2, 2) = Sc.Element(1, 1)
                        Sc.Element(2, 1) = ToComplex(2, 0) / (ToComplex(2, 0) + z)
                        Sc.Element(1, 2) = Sc.Element(2, 1)
                    End If
                End If

                SParams.SMatrix(j) = Sc

            Next

            getSParams = SParams.CascadeSParameters(SParamsIn)

        End Function
    End Class

    <Serializable()> Partial Public Class Generic_SeriesLC
        Implements System.ICloneable
        ''' <summary>
        ''' Holds the four parameter names, in the MechValues order used by this series tank model.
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
        ''' Same four names and order as the shunt L-C model: conductance, capacitance, resistance,
        ''' inductance.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ReDim myNameList(3)
            myNameList(0) = "Conductance"
            myNameList(1) = "Capacitance"
            myNameList(2) = "Resistance"
            myNameList(3) = "Inductance"
        End Sub

        Public ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(2) As String
                ' Unlike the shunt model, the inductor and capacitor here form a parallel tank
                ' placed in series with the line.
                myDescription(0) = "Series L-C tank circuit in a 50 ohm system. The inductor and capacitor that make up the tank circuit are in shunt with each other. The capacitor has a conductance in shunt with it to provide for loss. The inductor has a resistance in series with it to provide for loss."
                myDescription(1) = vbNullString
                myDescription(2) = "Authored by Jonas Lindqvist."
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
                getTitle = "Series L-C tank circuit with loss"
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Same delegation pattern as the other models: a fresh starting matrix on the frequency
        ''' grid is passed to the three-argument overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim SParams As RealMatrix
            SParams = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            getSParams = getSParams(MechValues, MechanismList1, SParams)

        End Function
    End Class
End Module
