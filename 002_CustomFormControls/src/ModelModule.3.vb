' Closed-form models of coaxial-line structures are turned into two-port scattering parameters
' here, alongside shared helpers for strip geometry, coaxial impedance and propagation, step
' capacitance, inverse hyperbolic functions, and the conversion from effective permittivity to
' impedance and propagation constant. A coaxial model class reads a MechValues array in the order
' its name list gives. For every frequency in MechanismList1.FrequencyList, in GHz, it builds a
' 2x2 complex S-matrix, stores it in a nine-column RealMatrix, and finally cascades the result
' with the incoming S-parameters. The coaxial models get impedance and propagation constant from
' CoaxTLine through ByRef arguments and normalize to a 50 Ω reference. Cloning is a deep copy by
' binary serialization.
Imports Complex_Number_Class
Imports System.Math

Partial Public Module ModelModule
#Region " Transmission Lines Setup"
    ''' <summary>
    ''' Returns an impedance in ohms for width WX and height H in air. The prefactor
    ''' Sqrt(μ0/ε0)/(2π) is about 59.96 Ω, and the log term depends only on H/WX, so WX and H just
    ''' need the same units. Worked: WX = H makes the Exp term about 2e-6, so the log argument is
    ''' about 6 + Sqrt(5) = 8.236 and the result is about 59.96 × 2.109 ≈ 126 Ω. WX must be nonzero.
    ''' </summary>
    Private Function ZL0(ByVal WX As Double, ByVal H As Double) As Double
        Dim PI As Double = System.Math.PI
        Dim εo As Double = 0.00000000000885418

        Return Sqrt(4.0E-07 * PI / εo) / (2.0 * PI) * Log((6.0 + (2.0 * PI - 6.0) * Exp(-1.0 * Pow(30.666 * H / WX, 0.7528))) * H / WX + Sqrt(1.0 + Pow((2.0 * H / WX), 2.0)))

    End Function
    ''' <summary>
    ''' The result blends between 1 and ER as (ER+1)/2 + (ER-1)/2 × (1 + 10H/WX)^(-EQ·FIN), where EQ
    ''' depends on WX/H and FIN on ER. With ER = 1 the second term vanishes and the result is
    ''' exactly 1. FIN raises a negative base to a fractional power, giving NaN, when ER &lt; 0.9.
    ''' </summary>
    Private Function EPS0(ByVal WX As Double, ByVal H As Double, ByVal ER As Double) As Double

        Dim EQ As Double = 1.0 + Log((Pow(WX / H, 4.0) + Pow(WX / (52.0 * H), 2.0)) / (Pow(WX / H, 4.0) + 0.432)) / 49.0 + Log(1.0 + Pow(WX / (18.1 * H), 3.0)) / 18.7
        Dim FIN As Double = 0.564 * Pow((ER - 0.9) / (ER + 3.0), 0.053)

        Return (ER + 1.0) / 2.0 + (ER - 1.0) / 2.0 * Pow(1.0 + 10.0 * H / WX, -1.0 * EQ * FIN)


    End Function

    ''' <summary>
    ''' Computes the complex characteristic impedance Z0 and propagation constant GAMMA at FGHz
    ''' gigahertz and returns them through the ByRef arguments. The inner conductor (diameter
    ''' d_cent) sits at distance e from the centre of the outer one (diameter D_outer). The square
    ''' roots below need d_cent &lt; D_outer and 2e &lt; D_outer - d_cent; otherwise they produce
    ''' NaN.
    ''' </summary>
    Private Sub CoaxTLine(ByRef Z0 As Complex, ByRef GAMMA As Complex, ByVal D_outer As Double, ByVal d_cent As Double, ByVal e As Double, ByVal KAPPA As Double, ByVal ER As Double, ByVal TANDE As Double, ByVal FGHz As Double)
        ' Coaxial TL of Fig. C.1
        Dim mu_l As Double = 4.0 * PI * 0.0000001          ' Magnetic permeability of the filling, equal to the magnetic permeability of free space
        Dim epsilon_0 As Double = 8.854187817E-12          ' Electric permittivity of the vacuum
        Dim Z_m As Complex = Nothing
        Dim v_m As Complex = Nothing
        ' The complex permittivity ER·(1 - j·TANDE)·ε0 carries dielectric loss into both the wave
        ' impedance and the velocity. With TANDE = 0 and ER = 1, Z_m is about 376.7 Ω and v_m
        ' about 3e8 m/s.
        Z_m = modComplexFunctions.Sqrt(mu_l / (ER * toComplex(1.0, -TANDE) * epsilon_0))           ' Wave impedance of the medium between the conductors
        v_m = modComplexFunctions.Sqrt((modComplexFunctions.toComplex(1.0, 0.0)) / (mu_l * ER * toComplex(1.0, -TANDE) * epsilon_0))   ' Complex wave velocity in the medium between the conductors
        ' Power_3 to Power_6 form the argument of the log. With e = 0, Power_4 reduces to D_outer²
        ' - d_cent², Power_5 to 2·D_outer² and Power_6 to 2·d_cent·D_outer. The ratio then becomes
        ' D_outer/d_cent, the centred-coax case.
        Dim Power_3 As Double = Pow(d_cent, 2.0) + Pow(D_outer, 2.0) - 4.0 * Pow(e, 2.0)
        Dim Power_4 As Double = Sqrt(Pow((Pow(D_outer, 2.0) - Pow(d_cent, 2.0) + 4.0 * Pow(e, 2.0)), 2.0) - Pow((4.0 * D_outer * e), 2.0))
        Dim Power_5 As Double = Power_3 + Power_4
        Dim Power_6 As Double = 2.0 * d_cent * D_outer
        Dim L_0_prime As Complex = Nothing
        ' Worked: a centred, air-filled line with D_outer/d_cent = 2.3 gives 59.96 × 0.833 ≈ 49.9
        ' Ω.
        L_0_prime = Z_m / (2.0 * PI) * Log(Power_5 / Power_6)    '' High-frequency per-unit-length term of the eccentric line
        ' Both geometry factors equal exactly 1 when e = 0. Their square roots need the same 2e <
        ' D_outer - d_cent condition as Power_4.
        Dim I_0_prime_1_Over_d_cent As Double = (Pow(D_outer, 2.0) - Pow(d_cent, 2.0) - 4.0 * Pow(e, 2.0)) / Sqrt((Pow(D_outer, 2.0) - Pow(d_cent + 2.0 * e, 2.0)) * (Pow(D_outer, 2.0) - Pow(d_cent - 2.0 * e, 2.0)))                     ' Interfocal distance between the two circles (integrals)
        Dim I_0_prime_1_Over_D_outer As Double = (Pow(D_outer, 2.0) - Pow(d_cent, 2.0) + 4.0 * Pow(e, 2.0)) / Sqrt((Pow(D_outer + 2.0 * e, 2.0) - Pow(d_cent, 2.0)) * (Pow(D_outer - 2.0 * e, 2.0) - Pow(d_cent, 2.0)))                     ' Interfocal distance between the two circles (integrals)
        ' FGHz arrives in gigahertz; the skin depth and the ω terms below need hertz.
        Dim f As Double = FGHz * 1.0E+9
        Dim omega As Double = 2.0 * PI * f

        ' Worked: copper with KAPPA = 6e7 S/m at 1 GHz gives ω·μ·KAPPA ≈ 4.74e11, so delta ≈ 2.05
        ' µm. KAPPA or FGHz of zero makes delta infinite.
        Dim delta As Double = Sqrt(2.0 / (omega * mu_l * KAPPA))        ' Skin depth
        ' 1/(KAPPA·delta) is the surface resistance. Dividing it by the perimeters π·D_outer and
        ' π·d_cent, each scaled by its geometry factor, gives a series resistance per unit length.
        Dim L_0_PrimePrime As Double = 1.0 / (KAPPA * delta) * (1.0 / (PI * I_0_prime_1_Over_D_outer * D_outer) + 1.0 / (PI * I_0_prime_1_Over_d_cent * d_cent))   ' Surface resistance term of the conductors
        ' Z0 and GAMMA share the factor Sqrt(1 + (1 - j)·v_m·R/(ω·L_0_prime)), with R =
        ' L_0_PrimePrime. As KAPPA grows this factor tends to 1, so Z0 tends to L_0_prime and
        ' GAMMA tends to jω/v_m.
        Z0 = L_0_prime * modComplexFunctions.Sqrt(toComplex(1.0, 0.0) + toComplex(1.0, -1.0) * v_m * L_0_PrimePrime / (2.0 * PI * f * L_0_prime))
        ' complex propagation constant at f
        GAMMA = toComplex(0.0, 1.0) * (2.0 * PI * f / (v_m)) * modComplexFunctions.Sqrt(toComplex(1.0, 0.0) + toComplex(1.0, -1.0) * v_m * L_0_PrimePrime / (2.0 * PI * f * L_0_prime))
        ' The complex square roots leave the sign open. Forcing a non-negative imaginary part
        ' picks the root with a positive phase constant, the sign the callers' Exp(-GAMMA·length)
        ' relies on.
        If GAMMA.Im < 0.0 Then GAMMA = -GAMMA


    End Sub

    ' Capacitance of a step between two coaxial lines
    Private Function CoaxialStepCapacitance(ByVal D_outer_P1 As Double, ByVal d_cent_P1 As Double, ByVal D_outer_P2 As Double, ByVal d_cent_P2 As Double) As Double
        Dim R_outer_P1 As Double = 0.5 * D_outer_P1
        Dim R_cent_P1 As Double = 0.5 * d_cent_P1
        Dim R_outer_P2 As Double = 0.5 * D_outer_P2
        Dim R_cent_P2 As Double = 0.5 * d_cent_P2
        Dim Gap_P1 As Double = R_outer_P1 - R_cent_P1
        Dim Gap_Step As Double = R_outer_P2 - R_cent_P1
        Dim Gap_P2 As Double = R_outer_P2 - R_cent_P2
        ' Gap_P1 and Gap_P2 are the radial dielectric gaps of each line, and Gap_Step runs from
        ' the first inner conductor to the second outer conductor. Each edge contributes Cd_prime
        ' of a gap ratio (F/m) times its circumference 2π·radius, giving farads. Worked: equal
        ' outer radii make Gap_Step/Gap_P1 = 1, so C_Inner is 0.
        Dim C_Inner As Double = 2.0 * PI * R_cent_P1 * Cd_prime(Gap_Step / Gap_P1)
        Dim C_Outer As Double = 2.0 * PI * R_outer_P2 * Cd_prime(Gap_Step / Gap_P2)
        Return C_Inner + C_Outer
    End Function

    ' Normalized discontinuity capacitance of a step
    Private Function Cd_prime(ByVal Alpha1 As Double) As Double
        Dim Result As Double
        ' A ratio of exactly 1 means no step and returns 0. Ratios above 1 are replaced by their
        ' reciprocal, so 2 and 0.5 give the same value; negative ratios use their absolute value.
        ' A ratio of 0 divides by zero.
        If Alpha1 = 1.0 Then
            Result = 0.0
        Else
            Dim Alpha As Double = Math.Abs(Alpha1)
            If Alpha1 > 1.0 Then
                Alpha = 1.0 / Alpha1
            End If
            Dim epsilon_0 As Double = 8.854187817E-12
            Dim AlphaLimit As Double = 0.999999
            Dim Cd As Double
            ' The closed form divides by 1 - α², which blows up near α = 1. Within 1e-6 of 1, the
            ' value at AlphaLimit = 0.999999 is used instead and scaled by ((1 - α²)/(1 -
            ' AlphaLimit²))², which falls to zero as α reaches 1.
            If modComplexFunctions.Abs(Alpha - 1.0) > 1.0 - AlphaLimit Then
                ' Worked: α = 0.5 gives 2.5 × Acosh(1.667) = 2.5 × 1.099 = 2.747, minus 2 ×
                ' Log(2.667) = 1.962. So Cd ≈ 0.785 and the result is about 2.21e-12 F/m.
                Cd = (1.0 + Alpha * Alpha) / Alpha * Acosh((1.0 + Alpha * Alpha) / (1.0 - Alpha * Alpha)) - 2.0 * Log(4.0 * Alpha / (1.0 - Alpha * Alpha))
            Else
                Cd = (1.0 + AlphaLimit * AlphaLimit) / AlphaLimit * Acosh((1.0 + AlphaLimit * AlphaLimit) / (1.0 - AlphaLimit * AlphaLimit)) - 2.0 * Log(4.0 * AlphaLimit / (1.0 - AlphaLimit * AlphaLimit))
                Cd = Cd * Pow(1.0 - Alpha * Alpha, 2.0) / Pow(1.0 - AlphaLimit * AlphaLimit, 2.0)
            End If
            ' ε0/π turns the dimensionless Cd into farads per metre.
            Result = epsilon_0 / PI * Cd
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Inverse hyperbolic cosine in log form; it is real only for x ≥ 1 and NaN below.
    ''' </summary>
    Private Function Acosh(ByVal x As Double) As Double
        Return Log(x + Sqrt(x * x - 1.0))
    End Function

    ''' <summary>
    ''' Inverse hyperbolic sine in log form; it is defined for any real x.
    ''' </summary>
    Private Function Asinh(ByVal x As Double) As Double
        Return Log(x + Sqrt(x * x + 1.0))
    End Function

    ''' <summary>
    ''' Inverse hyperbolic tangent; it is real for |x| &lt; 1 and infinite at ±1.
    ''' </summary>
    Private Function Atanh(ByVal x As Double) As Double
        Return 0.5 * Log((1.0 + x) / (1.0 - x))
    End Function

    ''' <summary>
    ''' Negating the quotient gives 0.5·ln((x + 1)/(x - 1)), which is real for |x| &gt; 1 and NaN
    ''' for |x| &lt; 1.
    ''' </summary>
    Private Function Acoth(ByVal x As Double) As Double
        Return 0.5 * Log(-(1.0 + x) / (1.0 - x))
    End Function

    ''' <summary>
    ''' Writes a value that is never positive into B_Y0_effective. It is a term in Angle_Offset²
    ''' plus one scaled by the squared distance of a_Ideal/Lambda0_Meters(FGHz) from 0.9. Worked:
    ''' Angle_Offset = 2 with a normalized value of 0.9 gives -0.0009; at 1.4 the second term adds
    ''' 0.0049, giving -0.0058. Zero angle gives 0 at any frequency.
    ''' </summary>
    Private Sub AngleOffset(ByRef B_Y0_effective As Double, ByVal Angle_Offset As Double, ByVal a_Ideal As Double, ByVal FGHz As Double)
        Dim a_Normalized As Double = a_Ideal / Lambda0_Meters(FGHz)
        B_Y0_effective = -(0.000225 * Pow(Angle_Offset, 2.0) + (0.0 + 0.0049 * Pow(Angle_Offset, 2.0)) * Pow(modComplexFunctions.Abs(a_Normalized - 0.9), 2.0))
    End Sub

    ' Find vectors of Z0's and GAMMAs from the vector of effective permittivities
    Public Function Z0GammaFromEpsEff(ByVal EpsEff As RealMatrix, ByVal C As Double) As RealMatrix
        Dim Z0 As Complex = Nothing
        Dim gamma As Complex = Nothing
        ' The output has five columns: column 1 copies EpsEff's frequency column (GHz), columns 2
        ' and 3 hold Z0 real and imaginary, and columns 4 and 5 hold gamma. EpsEff columns 2 and 3
        ' are the real and imaginary permittivity.
        Dim Z0Gamma As New RealMatrix(EpsEff.NRows, 5, ".complex")

        Z0Gamma.Vector(1) = EpsEff.Vector(1)

        For i As Integer = 1 To EpsEff.NRows
            Dim c1 As Double = 299792458.0     ' Speed of light (meters/sec)
            gamma = GammaFromEpsEff(modComplexFunctions.toComplex(EpsEff.Element(i, 2), EpsEff.Element(i, 3)), EpsEff.Element(i, 1))
            Z0Gamma.Element(i, 4) = gamma.Re
            Z0Gamma.Element(i, 5) = gamma.Im
            ' Gamma is filled for every row, but Z0 only when C > 0; otherwise columns 2 and 3
            ' keep whatever the new matrix was created with.
            If C > 0.0 Then
                ' Z0 = 1/(v·C) with v = c/√εeff, so C acts as a capacitance per unit length in
                ' F/m. Worked: εeff = 4 and C = 1.334e-10 give 2/(3e8 × 1.334e-10) ≈ 50 Ω.
                Z0 = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(EpsEff.Element(i, 2), EpsEff.Element(i, 3))) / (c1 * C)
                Z0Gamma.Element(i, 2) = Z0.Re
                Z0Gamma.Element(i, 3) = Z0.Im
            End If
        Next

        Return Z0Gamma

    End Function

    ''' <summary>
    ''' Freq is in GHz. Negating εeff makes the root imaginary for a real positive permittivity.
    ''' Worked: εeff = 4 at 1 GHz gives ω/c ≈ 20.96 rad/m and gamma ≈ 41.9j rad/m.
    ''' </summary>
    Public Function GammaFromEpsEff(ByVal EpsEff As Complex, ByVal Freq As Double) As Complex
        Dim gamma As Complex = Nothing
        Const Pi As Double = 3.1415926535897
        Dim omega As Double = 2.0 * Pi * Freq * 1.0E+9
        Dim c1 As Double = 299792458.0     ' Speed of light (meters/sec)

        '// Propagation constant
        '// Real part of it gives attenuation constant
        '// Imaginary part of it gives phase constant
        gamma = (omega / c1) * modComplexFunctions.Sqrt(-EpsEff)
        ' The sign of the square root is open; keeping a non-negative imaginary part matches the
        ' convention in CoaxTLine.
        If gamma.Im < 0.0 Then gamma = -gamma

        Return gamma
    End Function

#End Region

    <Serializable()> Partial Public Class Dummy
        Implements System.ICloneable
        ''' <summary>
        ''' Makes a deep copy by serializing into memory and reading it back. Every object reachable
        ''' from this one must be serializable, or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ' Serialize leaves the stream at its end; without rewinding, Deserialize would find no
            ' data.
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        Private myNameList() As String = Nothing

        Public ReadOnly Property getDescription() As String()
            Get
                Dim sx(2) As String
                sx(0) = "Software templates are available for writing new models. Writing new models is not difficult, and all the software needed is free. Start by creating a user model for yourself. Once your code is tested, send it to Chris for possible inclusion in the next release."
                sx(1) = vbNullString
                sx(2) = "Look in the help files for more information."
                Return sx
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Me.myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Dummy"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        ''' <summary>
        ''' Seeds the cascade with a freshly initialized S-parameter set on the same frequency grid,
        ''' then forwards to the three-argument overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList) As RealMatrix

            ' Nine columns fit the frequency plus the real and imaginary parts of the four entries
            ' of a 2x2 S-matrix; column 1 takes the frequency list.
            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList
            sOut.InitializeAsSParams()

            Return Me.getSParams(MechValues, MechanismList1, sOut)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList, _
                                   ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList

            Dim SMatrix1 As New ComplexMatrix(2, 2)
            Dim f As Double
            Dim i As Integer

            ' Each frequency gets S11 = S22 = 0 and S21 = S12 = 1, an ideal matched thru, so
            ' cascading it leaves SParamsIn's response unchanged.
            For i = 1 To sOut.NRows
                f = sOut.Element(i, 1)

                SMatrix1.Element(1, 1) = toComplex(0.0, 0.0)
                SMatrix1.Element(2, 2) = SMatrix1.Element(1, 1)
                SMatrix1.Element(2, 1) = toComplex(1.0, 0.0)
                SMatrix1.Element(1, 2) = SMatrix1.Element(2, 1)

                sOut.SMatrix(i) = SMatrix1
            Next

            sOut = sOut.CascadeSParameters(SParamsIn)

            Return sOut

        End Function

    End Class

    ''' <summary>
    ''' Two-port model of a uniform coaxial line, which may have an offset inner conductor, between
    ''' 50 Ω reference ports.
    ''' </summary>
    <Serializable()> Public Class Coaxial_TransmissionLine
        Implements System.ICloneable
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function
        Private myNameList() As String

        ''' <summary>
        ''' The name order fixes how getSParams reads MechValues: 0 inner diameter, 1 outer
        ''' diameter, 2 offset, 3 ER, 4 conductivity, 5 loss tangent, 6 length.
        ''' </summary>
        Public Sub New()
            ReDim myNameList(6)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Inner-conductor offset"
            myNameList(3) = "Relative dielectric constant"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(5) = "Dielectric loss tangent"
            myNameList(6) = "Line length"
        End Sub

        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim sx(2) As String
                sx(0) = "Closed-form expression for a coaxial line. From Alex Sample, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equations C.1-4, C.7-8, C.14-16."
                sx(1) = vbNullString
                sx(2) = "Developed by Alex Sample. Implemented by Chris Example."
                Return sx
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Me.myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Coaxial transmission line"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList) As RealMatrix


            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList
            sOut.InitializeAsSParams()

            Return Me.getSParams(MechValues, MechanismList1, sOut)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList, _
                                   ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList

            Dim SMatrix1 As New ComplexMatrix(2, 2)
            Dim SMatrix2 As New ComplexMatrix(2, 2)
            Dim SMatrix3 As New ComplexMatrix(2, 2)


            Dim D_outer As Double = MechValues(1)   ' Diameter of outer conductor - m
            Dim d_cent As Double = MechValues(0)    ' Diameter of inner conductor - m
            Dim e As Double = MechValues(2)         ' Distance between center of outer conductor and center of inner conductor - m
            Dim ER As Double = MechValues(3)        ' Dielectric constant of the region between the inner and outer conductor
            Dim TANDE As Double = MechValues(5)     '' loss tangent of dielectric
            Dim KAPPA As Double = MechValues(4)     '' Conductivity of the metal used in the line
            Dim length As Double = MechValues(6)    '' Length of the coaxial line


            ' Bad geometry is only recorded in ErrorReport and the loop still runs; the second
            ' check overwrites the first message when both hold.
            If d_cent >= D_outer Then MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            If (2.0 * e >= D_outer - d_cent) Then MechanismList1.ErrorReport = "Coaxial tranmission line offset larger than spacing between conductors"

            For i As Integer = 1 To MechanismList1.FrequencyList.NRows

                Dim gamma As Complex = Nothing
                Dim Z0 As Complex = Nothing

                ' The frequency is passed in GHz, as CoaxTLine expects.
                CoaxTLine(Z0, gamma, D_outer, d_cent, e, KAPPA, ER, TANDE, MechanismList1.FrequencyList.Element(i, 1))
                ' SParams_Impedance builds the port-1-side matrix from Z0 normalized to 50 Ω.
                ' SMatrix3 copies it with S11 and S22 swapped, reversing its port orientation for
                ' the far end.
                SMatrix2 = SParams_Impedance(Z0 / 50.0)
                SMatrix3.Fill(SMatrix2)
                SMatrix3.Element(1, 1) = SMatrix2.Element(2, 2)
                SMatrix3.Element(2, 2) = SMatrix2.Element(1, 1)


                ' Referenced to its own Z0, the section is matched, with S21 = S12 =
                ' Exp(-γ·length). Worked: a lossless air line at 1 GHz has γ ≈ 20.96j rad/m, so
                ' 0.1 m turns S21 by about -2.10 rad (-120°).
                SMatrix1.Element(1, 1) = toComplex(0.0, 0.0)
                SMatrix1.Element(2, 2) = SMatrix1.Element(1, 1)
                SMatrix1.Element(2, 1) = modComplexFunctions.Exp(-gamma * length)
                SMatrix1.Element(1, 2) = SMatrix1.Element(2, 1)

                ' The order is port-1 side, line, then far side; swapping the outer two would put
                ' each end matrix on the wrong port.
                SMatrix1 = CascadeSParams(CascadeSParams(SMatrix2, SMatrix1), SMatrix3)

                sOut.SMatrix(i) = SMatrix1

            Next

            ' The finished two-port is cascaded with SParamsIn; through the two-argument overload,
            ' that input is a freshly initialized set.
            sOut = sOut.CascadeSParameters(SParamsIn)

            Return sOut

        End Function

    End Class

    ''' <summary>
    ''' Two-port model of a gap in the centre conductor, treated as one series inductive reactance.
    ''' </summary>
    <Serializable()> Public Class Coaxial_gap
        Implements System.ICloneable
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function
        Private myNameList() As String

        Public Sub New()
            ' MechValues(0) is the centre-conductor diameter, (1) the pin diameter and (2) the gap
            ' length, matching the locals in getSParams.
            ReDim myNameList(2)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Pin diameter"
            myNameList(2) = "Pin-gap length"
        End Sub

        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim sx(2) As String
                sx(0) = "Closed-form expression for the excess inductance due to a pin-depth gap in center conductor due to pin depth. From Alex Sample, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equation D.12."
                sx(1) = vbNullString
                sx(2) = "Developed by Alex Sample. Implemented by Chris Example."
                Return sx
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Me.myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Coaxial transmission-line pin-depth gap"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList
            sOut.InitializeAsSParams()

            Return Me.getSParams(MechValues, MechanismList1, sOut)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, _
                               ByVal MechanismList1 As MechanismList, _
                               ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList

            Dim D_outer As Double = MechValues(0)   ' Diameter of center conductor - m
            Dim d_cent As Double = MechValues(1)    ' Diameter of pin - m
            Dim pin_depth As Double = MechValues(2) ' Length of the pin-depth gap - m


            Dim f As Double
            ' This check is only recorded and the loop still runs; with d_cent ≥ D_outer the log
            ' below is zero or negative.
            If d_cent >= D_outer Then MechanismList1.ErrorReport = _
                            "Coaxial gap center conductor smaller than pin"

            Dim ZX As Complex = Nothing
            Dim SMatrix1 As New ComplexMatrix(2, 2)
            Dim mu_0 As Double = PI * 4.0E-07
            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                f = MechanismList1.FrequencyList.Element(i, 1) * 1.0E9
                ' The gap's series reactance ω·(μ0/2π)·ln(D/d)·length simplifies to
                ' μ0·f·length·ln(D/d), then is normalized to 50 Ω. Worked: a diameter ratio of 2,
                ' a 1 mm gap and 10 GHz give 12.57 × 0.693 ≈ 8.71 Ω, so ZX ≈ 0.174j.
                ZX = toComplex(0.0, mu_0 * f * pin_depth * Log(D_outer / d_cent)) / 50.0
                ' A normalized series impedance z has S11 = z/(2 + z) and S21 = 2/(2 + z), and a
                ' zero gap gives a perfect thru. Worked: ZX = 0.174j gives |S21| ≈ 0.996.
                SMatrix1.Element(1, 1) = ZX / (toComplex(2.0, 0.0) + ZX)
                SMatrix1.Element(2, 2) = SMatrix1.Element(1, 1)
                SMatrix1.Element(2, 1) = toComplex(2.0, 0.0) / (toComplex(2.0, 0.0) + ZX)
                SMatrix1.Element(1, 2) = SMatrix1.Element(2, 1)
                sOut.SMatrix(i) = SMatrix1
            Next

            sOut = sOut.CascadeSParameters(SParamsIn)

            Return sOut

        End Function

    End Class

    ''' <summary>
    ''' A coaxial line with a series gap reactance at each end; the gap lengths come from the length
    ''' difference and are split by a position value.
    ''' </summary>
    <Serializable()> Public Class Coaxial_TransmissionLine_With_Gaps
        Implements System.ICloneable
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function
        Private myNameList() As String

        Public Sub New()
            ' Indices 0 to 6 match Coaxial_TransmissionLine. 7 is the pin diameter, 8 and 9 the
            ' pin depths, 10 the centre-conductor length and 11 the unitless position, expected
            ' between -1 and +1.
            ReDim myNameList(11)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Inner-conductor offset"
            myNameList(3) = "Relative dielectric constant"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(5) = "Dielectric loss tangent"
            myNameList(6) = "Outer-conductor length"
            myNameList(7) = "Pin diameter"
            myNameList(8) = "Port 1 pin depth"
            myNameList(9) = "Port 2 pin depth"
            myNameList(10) = "Center-conductor length"
            myNameList(11) = "Relative center-conductor position 0 [+/-1]"
        End Sub

        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim sx(2) As String
                sx(0) = "Closed-form expression for a coaxial line with correlated pin-depth gaps in center conductor due to pin depths. The relative center-conductor position determines the left-right offset of the center conductor, which should be set to a unitless 0 with distribution limits of +/-1. From Alex Sample, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equations C.1-4, C.7-8, C.14-16."
                sx(1) = vbNullString
                sx(2) = "Developed by Alex Sample. Implemented by Chris Example."
                Return sx
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Me.myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Coaxial transmission line with correlated pin depths"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList
            sOut.InitializeAsSParams()

            Return Me.getSParams(MechValues, MechanismList1, sOut)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, _
                               ByVal MechanismList1 As MechanismList, _
                               ByVal SParamsIn As RealMatrix) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList

            Dim SMatrix1 As New ComplexMatrix(2, 2)              ' Scattering matrix of the line section
            Dim SMatrix2 As New ComplexMatrix(2, 2)             ' Scattering matrix of the port 1 side
            Dim SMatrix3 As New ComplexMatrix(2, 2)             ' Scattering matrix of the port 2 side


            Dim D_outer As Double = MechValues(1)   ' Diameter of outer conductor - m 
            Dim d_cent As Double = MechValues(0)    ' Diameter of inner conductor - m 
            Dim e_ As Double = MechValues(2)         ' Distance between center of outer conductor and center of inner conductor - m
            Dim ER As Double = MechValues(3)        ' Dielectric constant of the region between the inner and outer conductor
            Dim TANDE As Double = MechValues(5)     '' loss tangent of dielectric
            Dim KAPPA As Double = MechValues(4)     '' Conductivity of the metal used in the line
            Dim LengthOfCoaxTL As Double = MechValues(6)    '' Length of the coaxial line
            Dim d_cent_1 As Double = MechValues(7)  '' Pin diameter
            Dim Gap_1 As Double = MechValues(8)     '' Depth of the pin (Port 1) in the center-conductor
            Dim Gap_2 As Double = MechValues(9)     '' Depth of the pin (Port 2) in the center-conductor
            Dim Length_Offset = MechValues(10)      '' Length of the center-conductor
            Dim dX As Double = MechValues(11)       ' Relative position of the center conductor, expressed as multiplier


            ' Total gap length is the outer length minus the centre-conductor length plus both pin
            ' depths, so Gap_1 and Gap_2 matter only through their sum. dX splits Z so that L1 +
            ' L2 = Z. Worked: 10 mm outer, 9.9 mm centre and depths of 0.02 and 0.03 mm give Z =
            ' 0.15 mm. dX = 0 gives 0.075 mm each, and dX = 1 puts it all at port 2. |dX| > 1
            ' makes one length negative.
            Dim Z As Double = LengthOfCoaxTL - Length_Offset + Gap_1 + Gap_2
            Dim L1 As Double = Z * (1.0 - dX) / 2.0     ' Length of the gap at port 1
            Dim L2 As Double = Z * (1.0 + dX) / 2.0     ' Length of the gap at port 2
            Dim μ0 As Double = PI * 4.0E-07                 ' Permeability of free space (units of Volts*sec/(Amp*m)
            If d_cent >= D_outer Then MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            If (2.0 * e_ >= D_outer - d_cent) Then MechanismList1.ErrorReport = "Coaxial tranmission line offset larger than spacing between conductors"
            Dim f As Double

            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Calculate the scattering matrix for the coaxial line using cascade matrices
                Dim gamma As Complex = Nothing
                Dim Z0 As Complex = Nothing
                ' The line itself uses the outer-conductor length; the gaps carry the length
                ' difference.
                CoaxTLine(Z0, gamma, D_outer, d_cent, e_, KAPPA, ER, TANDE, MechanismList1.FrequencyList.Element(i, 1))
                SMatrix2 = SParams_Impedance(Z0 / 50.0)
                SMatrix3.Fill(SMatrix2)
                SMatrix3.Element(1, 1) = SMatrix2.Element(2, 2)
                SMatrix3.Element(2, 2) = SMatrix2.Element(1, 1)
                ' End of the calculation of the scattering matrix for the coaxial line
                SMatrix1.Element(1, 1) = toComplex(0.0, 0.0)
                SMatrix1.Element(2, 2) = SMatrix1.Element(1, 1)
                SMatrix1.Element(2, 1) = modComplexFunctions.Exp(-gamma * LengthOfCoaxTL)
                SMatrix1.Element(1, 2) = SMatrix1.Element(2, 1)

                ' SMatrix2 and SMatrix3 serve as the line's end matrices here and are overwritten
                ' as gap matrices below, so this cascade must come first.
                SMatrix1 = CascadeSParams(CascadeSParams(SMatrix2, SMatrix1), SMatrix3)

                f = MechanismList1.FrequencyList.Element(i, 1) * 1.0E+9
                ' Gap reactances use the ratio of inner-conductor diameter to pin diameter in the
                ' same series form as Coaxial_gap, with L1 at port 1 and L2 at port 2.
                Dim Gamma_cL As Complex = New Complex(0.0, μ0 * f * L1 * Log(d_cent / d_cent_1)) ' Equivalent excess inductance at port 1
                ' Calculate equivalent scattering matrix
                Dim SMatrix1A As Complex = Nothing             ' gap seen from port 1
                SMatrix1A = Gamma_cL / 50.0
                SMatrix2.Element(1, 1) = SMatrix1A / (toComplex(2.0, 0.0) + SMatrix1A)
                SMatrix2.Element(2, 2) = SMatrix2.Element(1, 1)
                SMatrix2.Element(2, 1) = toComplex(2.0, 0.0) / (toComplex(2.0, 0.0) + SMatrix1A)
                SMatrix2.Element(1, 2) = SMatrix2.Element(2, 1)

                SMatrix1A = toComplex(0.0, μ0 * f * L2 * Log(d_cent / d_cent_1)) / 50.0 ' gap seen from port 2

                SMatrix3.Element(1, 1) = SMatrix1A / (toComplex(2.0, 0.0) + SMatrix1A)
                SMatrix3.Element(2, 2) = SMatrix3.Element(1, 1)
                SMatrix3.Element(2, 1) = toComplex(2.0, 0.0) / (toComplex(2.0, 0.0) + SMatrix1A)
                SMatrix3.Element(1, 2) = SMatrix3.Element(2, 1)

                ' The final order is port-1 gap, then the line with its end matrices, then the
                ' port-2 gap.
                SMatrix1 = CascadeSParams(CascadeSParams(SMatrix2, SMatrix1), SMatrix3)


                sOut.SMatrix(i) = SMatrix1

            Next

            sOut = sOut.CascadeSParameters(SParamsIn)

            Return sOut

        End Function

    End Class
#Region "Coaxial_TransmissionLine_With_Gaps2"
    <Serializable()> Partial Public Class Coaxial_TransmissionLine_With_Gaps2   ' Transmission line and pins to depth d1 and d2 respectively
        Implements System.ICloneable
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function
        Private myNameList() As String

        ''' <summary>
        ''' This index order differs from the other coaxial models: 2 is the dielectric constant, 3
        ''' the loss tangent and 4 the conductivity. Ports 1 and 2 get separate eccentricities and
        ''' pin diameters.
        ''' </summary>
        Public Sub New()
            ReDim myNameList(13)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Relative dielectric constant"
            myNameList(3) = "Dielectric loss tangent"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(5) = "Outer-conductor length"
            myNameList(6) = "Port 1 eccentricity"
            myNameList(7) = "Port 2 eccentricity"
            myNameList(8) = "Port 1 pin diameter"
            myNameList(9) = "Port 2 pin diameter"
            myNameList(10) = "Port 1 pin depth"
            myNameList(11) = "Port 2 pin depth"
            myNameList(12) = "Outer-conductor - center-conductor length"
            myNameList(13) = "Relative center-conductor position 0 [+/-1]"
        End Sub

        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Dim sx(2) As String
                sx(0) = "Closed-form expression for a coaxial line with correlated pin-depth gaps in center conductor due to pin depths. The relative center-conductor position determines the left-right offset of the center conductor, which should be set to a unitless 0 with distribution limits of +/-1. From Alex Sample, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equations C.1-4, C.7-8, C.14-16. See similar formulation that uses outer conductor and center conductor measurements. This formultion may be better as it can reflect the fact that the differences in lenghts are much easier to measure than the total lenghs of the lines. It also assumes different eccentricieties for the two halves of the length of line."
                sx(1) = vbNullString
                sx(2) = "Developed by Alex Sample. Implemented by Chris Example."
                Return sx
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Me.myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Coaxial transmission line with correlated pin depths (alternate formulation)"
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

#Region "getSParams"
        ''' <summary>
        ''' Seeds with a freshly initialized S-parameter set and forwards to this class's
        ''' three-argument getSParams.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, _
                                   ByVal MechanismList1 As MechanismList) As RealMatrix

            Dim sOut As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sOut.Vector(1) = MechanismList1.FrequencyList
            sOut.InitializeAsSParams()

            Return Me.getSParams(MechValues, MechanismList1, sOut)
        End Function
#End Region
    End Class
#End Region


End Module
