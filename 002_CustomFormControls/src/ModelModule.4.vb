' Builds frequency-swept two-port S-parameter tables for coaxial and microstrip mechanisms from
' arrays of mechanical values. Each model class has the same members: a name list fixed in the
' constructor, a title, a description, an extension, a Transmissive flag, and two getSParams
' overloads. The two-argument overload makes a table with InitializeAsSParams and passes it to the
' three-argument overload. That overload reads MechValues by index in name-list order, builds a
' 2x2 complex S matrix for each row of MechanismList1.FrequencyList, and stores it in a 9-column
' ".s2p" RealMatrix before cascading with SParamsIn. Range checks write to
' MechanismList1.ErrorReport without stopping, so a later failing check replaces an earlier
' message.
Imports System.Math
Imports Complex_Number_Class
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

Partial Public Module ModelModule

    Partial Public Class Coaxial_TransmissionLine_With_Gaps2
        Implements ICloneable


        ''' <summary>
        ''' Per frequency this cascades four pieces: a series gap impedance built from LeftL, a line
        ''' section using offset W_g1, a line section using offset W_g2, and a series gap impedance
        ''' built from RightL. MechValues must hold at least 14 entries, indices 0 to 13.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Nine columns hold the frequency plus the real and imaginary parts of four S entries;
            ' column 1 is copied from the frequency list, and the loop fills the rest through
            ' SMatrix.
            Dim TLine As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine.Vector(1) = MechanismList1.FrequencyList
            Dim Sej As New ComplexMatrix(2, 2)
            Dim Scen As New ComplexMatrix(2, 2)
            Dim Smid As New ComplexMatrix(2, 2)
            Dim RefShort As New ComplexMatrix(2, 2)
            Dim DisplacedShort As New ComplexMatrix(2, 2)

            Dim d As Double = MechValues(0)
            Dim D1 As Double = MechValues(1)
            Dim H As Double = MechValues(2)
            Dim E_r As Double = MechValues(3)
            Dim L As Double = MechValues(4)
            Dim Mu_r As Double = MechValues(5)
            Dim W_g1 As Double = MechValues(6)
            Dim W_g2 As Double = MechValues(7)
            Dim L_disp As Double = MechValues(8)
            Dim L_g1g2 As Double = MechValues(9)
            Dim W_cen As Double = MechValues(10)
            Dim W_pin As Double = MechValues(11)
            Dim L_pin As Double = MechValues(12)
            Dim D_over_D1 As Double = MechValues(13)

            ' ActL is split into two parts that always sum to ActL. D_over_D1 shifts the split:
            ' for ActL = 3 and D_over_D1 = 0.2, LeftL = 3·0.8/2 = 1.2 and RightL = 3·1.2/2 = 1.8.
            ' A value outside -1 to 1 makes one part negative.
            Dim ActL = L_pin + W_cen + W_pin
            Dim LeftL As Double = ActL * (1.0 - D_over_D1) / 2
            Dim RightL As Double = ActL * (1.0 + D_over_D1) / 2

            ' Permeability of free space, 4π×10^-7 H/m, used by the gap inductance terms below.
            Dim Mu_0 As Double = 4 * PI * 10 ^ -7
            ' Both checks only set a message and the sweep still runs; if both fail, the second
            ' message is the one left in ErrorReport.
            If D1 <= d Then
                MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            End If
            If 2 * W_g1 >= D1 - d Or 2 * W_g2 >= D1 - d Then
                MechanismList1.ErrorReport = "Coaxial tranmission line offset larger than spacing between conductors"
            End If
            For K = 1 To MechanismList1.FrequencyList.NRows
                Dim gamma As New Complex
                Dim Z0 As New Complex
                ' CoaxTLine fills gamma and Z0 through its arguments. The two calls differ only in
                ' the offset argument (W_g1, then W_g2), which gives the two sections of the
                ' cascade.
                CoaxTLine(gamma, Z0, D1, d, W_g1, L, H, E_r, MechanismList1.FrequencyList.Element(K, 1))
                Dim gam1 As New Complex
                Dim Z01 As New Complex
                CoaxTLine(gam1, Z01, D1, d, W_g2, L, H, E_r, MechanismList1.FrequencyList.Element(K, 1))
                ' The first CoaxTLine output, normalized to 50 ohms, becomes the section's end
                ' S-matrix Scen. Smid is the same matrix with S11 and S22 swapped, so the far end
                ' mirrors the near end around the delay.
                Scen = SParams_Impedance(gamma / 50)
                ' Fill copies all four entries first, so the off-diagonal terms of Smid match Scen
                ' before the diagonal swap.
                Smid.Fill(Scen)
                Smid.Element(1, 1) = Scen.Element(2, 2)
                Smid.Element(2, 2) = Scen.Element(1, 1)
                ' Sej is a matched delay: it has zero reflection, and its transmission is
                ' exp(-Z0·Mu_r), using the second CoaxTLine output and the value at index 5 as the
                ' length factor. All four entries are rewritten on each pass, so the reuse of Sej
                ' at the end of the loop does not leak into the next frequency.
                Sej.Element(1, 1) = toComplex(0, 0)
                Sej.Element(2, 2) = Sej.Element(1, 1)
                Sej.Element(2, 1) = modComplexFunctions.Exp(-Z0 * Mu_r)
                Sej.Element(1, 2) = Sej.Element(2, 1)
                ' Order matters: end, then delay, then mirrored end. Cascading in another order
                ' would give a different two-port.
                Dim Seg1g2 As ComplexMatrix = CascadeSParams(CascadeSParams(Scen, Sej), Smid)

                Scen = SParams_Impedance(gam1 / 50)
                Smid.Fill(Scen)
                Smid.Element(1, 1) = Scen.Element(2, 2)
                Smid.Element(2, 2) = Scen.Element(1, 1)
                Sej.Element(1, 1) = toComplex(0, 0)
                Sej.Element(2, 2) = Sej.Element(1, 1)
                Sej.Element(2, 1) = modComplexFunctions.Exp(-Z01 * Mu_r)
                Sej.Element(1, 2) = Sej.Element(2, 1)
                ' This second section has the same structure but uses the W_g2 results. Sej is
                ' then reused to hold both sections in series.
                DisplacedShort = CascadeSParams(CascadeSParams(Scen, Sej), Smid)
                Sej = CascadeSParams(Seg1g2, DisplacedShort)

                ' The frequency column is multiplied by 10^9 before it is used in the gap
                ' impedance.
                Dim Freq As Double = MechanismList1.FrequencyList.Element(K, 1) * 10 ^ 9
                ' Series gap impedance j·μ0·f·LeftL·ln(d/L_disp). It is zero when L_disp equals d,
                ' and its sign flips when L_disp is larger than d.
                Dim Zg As New Complex(0, Mu_0 * Freq * LeftL * Math.Log(d / L_disp))
                Dim YLGap As New Complex
                YLGap = Zg / 50
                ' A series impedance z normalized to 50 ohms gives S11 = S22 = z/(2+z) and S21 =
                ' S12 = 2/(2+z). For z = 2j, S11 = 0.5+0.5j and S21 = 0.5-0.5j; for z = 0, the
                ' block passes the signal through unchanged.
                Scen.Element(1, 1) = YLGap / (toComplex(2, 0) + YLGap)
                Scen.Element(2, 2) = Scen.Element(1, 1)
                Scen.Element(2, 1) = toComplex(2, 0) / (toComplex(2, 0) + YLGap)
                Scen.Element(1, 2) = Scen.Element(2, 1)
                ' The right-hand gap uses RightL and L_g1g2 in place of LeftL and L_disp, with the
                ' same series-impedance form.
                YLGap = toComplex(0, Mu_0 * Freq * RightL * Math.Log(d / L_g1g2)) / 50
                Smid.Element(1, 1) = YLGap / (toComplex(2, 0) + YLGap)
                Smid.Element(2, 2) = Smid.Element(1, 1)
                Smid.Element(2, 1) = toComplex(2, 0) / (toComplex(2, 0) + YLGap)
                Smid.Element(1, 2) = Smid.Element(2, 1)
                ' Final order is left gap, then both line sections, then right gap.
                Sej = CascadeSParams(CascadeSParams(Scen, Sej), Smid)
                TLine.SMatrix(K) = Sej
            Next K
            ' The frequency table for this mechanism is cascaded with the incoming table, so
            ' mechanisms can be chained by passing one result into the next call.
            TLine = TLine.CascadeSParameters(SParamsIn)
            Return TLine
        End Function
    End Class

#Region "Coaxial Models"

    ''' <summary>
    ''' Models the fingers as a single series impedance with an inductive term and a conductor-loss
    ''' term, so the two-port passes signal and Transmissive is True.
    ''' </summary>
    <Serializable()> Public Class Coaxial_fingers
        Implements ICloneable
        ''' <summary>
        ''' Deep copy: the object is serialized into memory, the stream is rewound to the start, and
        ''' the object is read back. Every field must therefore be serializable, which is why the
        ''' class carries the Serializable attribute.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Parameter labels; their index order is the order in which getSParams reads MechValues.
        ''' </summary>
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Closed-form expression for center-conductor fingers. From Tomasz Nowak, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equation D.32.", Nothing, "Developed by Tomasz Nowak. Implemented by Paul Grant."}
            End Get
        End Property

        ''' <summary>
        ''' ReDim with upper bound 5 gives six slots, matching MechValues indices 0 to 5.
        ''' </summary>
        Public Sub New()
            ReDim myNameList(5)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Pin diameter"
            myNameList(2) = "Finger length"
            myNameList(3) = "Number of fingers"
            myNameList(4) = "Width of gaps between fingers"
            myNameList(5) = "Metal conductivity (S/M) [Cu~6.e7]"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Coaxial center-conductor fingers"
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        ''' <summary>
        ''' Builds a starting table over the same frequency list and passes it to the three-argument
        ''' overload, so a caller gets this mechanism on its own.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim TLine As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine.Vector(1) = MechanismList1.FrequencyList

            Dim D1 As Double = MechValues(0)
            Dim D2 As Double = MechValues(1)
            Dim L As Double = MechValues(2)
            Dim N As Double = MechValues(3)
            Dim Wg As Double = MechValues(4)
            Dim S_met As Double = MechValues(5)
            ' Only the message is set here; the computation continues with the given values.
            If D1 <= D2 Then
                MechanismList1.ErrorReport = "Coaxial finger center conductor smaller than pin"
            End If
            ' The total gap width N·Wg must stay below D2; otherwise the reduced circumference
            ' π·D2 - N·Wg in the logarithm can reach zero or go negative.
            If N * Wg >= D2 Then
                MechanismList1.ErrorReport = "Gaps between coaxial fingers larger than diameter"
            End If
            Dim Zin As New Complex
            Dim ParaSZ As New ComplexMatrix(2, 2)

            Dim Mu_0 As Double = 4 * PI * 10 ^ -7
            For I = 1 To MechanismList1.FrequencyList.NRows
                Dim Freq As Double = MechanismList1.FrequencyList.Element(I, 1) * 10 ^ 9
                ' The log of the ratio of the two circumferences, each reduced by the total gap
                ' width. With N = 0, D1 = 2 and D2 = 1 it is ln 2 ≈ 0.693. It does not depend on
                ' frequency.
                Dim Int_ZL As Double = Log((PI * D1 - N * Wg) / (PI * D2 - N * Wg))
                ' Normalized series impedance: an inductive term j·μ0·f·L·Int_ZL plus a loss term
                ' (1+j)·√(π·f·μ0/S_met)·Int_ZL/π, which has equal real and imaginary parts growing
                ' with √f. S_met must be positive: zero makes the loss term infinite, and a
                ' negative value gives NaN.
                Zin = (toComplex(0, Mu_0 * Freq * L * Int_ZL) + toComplex(1, 1) * Sqrt(2 * PI * Freq * Mu_0 / (2 * S_met)) * Int_ZL / PI) / 50
                ' This uses the same series-impedance mapping as the gap blocks: S11 = z/(2+z) and
                ' S21 = 2/(2+z).
                ParaSZ.Element(1, 1) = Zin / (toComplex(2, 0) + Zin)
                ParaSZ.Element(2, 2) = ParaSZ.Element(1, 1)
                ParaSZ.Element(2, 1) = toComplex(2, 0) / (toComplex(2, 0) + Zin)
                ParaSZ.Element(1, 2) = ParaSZ.Element(2, 1)
                TLine.SMatrix(I) = ParaSZ
            Next I
            TLine = TLine.CascadeSParameters(SParamsIn)
            Return TLine
        End Function
    End Class

    ''' <summary>
    ''' One-port termination: S21 and S12 are set to zero, so Transmissive is False.
    ''' </summary>
    <Serializable()> Public Class Coaxial_Short
        Implements ICloneable
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return False
            End Get
        End Property
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Closed-form expression for a short in a coaxial line developed by Tomasz Nowak, Warsaw University of Technology. Similar formula found in K. Wong, Characterization of calibration standards by phsical measurement, ARFTG Microwave Measurement Conference, pp. 53-62, 7 June 1992.", Nothing, "Developed by Tomasz Nowak. Implemented by Paul Grant."}
            End Get
        End Property

        Public Sub New()
            ' Three slots, indices 0 to 2, read as inner diameter, outer diameter and
            ' conductivity.
            ReDim myNameList(2)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Metal conductivity (S/M) [Cu~6.e7]"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Coaxial short"
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim TLine As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine.Vector(1) = MechanismList1.FrequencyList
            Dim ParaSZ As New ComplexMatrix(2, 2)
            Dim ParaSY As New ComplexMatrix(2, 2)
            Dim ParaSV As New ComplexMatrix(2, 2)

            Dim D1 As Double = MechValues(0)
            Dim D2 As Double = MechValues(1)
            Dim S_met As Double = MechValues(2)
            ' The check only reports; with D2 below D1 the log in the loss term turns negative and
            ' the sweep still runs.
            If D2 <= D1 Then
                MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            End If
            Dim Mu_0 As Double = 4 * PI * 10 ^ -7
            For I = 1 To MechanismList1.FrequencyList.NRows
                Dim Freq As Double = MechanismList1.FrequencyList.Element(I, 1) * 10 ^ 9
                ' Loss resistance of the short: ½·√(f·μ0/(π·S_met))·ln(D2/D1). It grows with √f
                ' and is zero when D2 equals D1.
                Dim ZS As Double = (1 / 2) * System.Math.Sqrt(Freq * Mu_0 / (PI * S_met)) * System.Math.Log(D2 / D1)
                ' The four variables hold the same normalized value z, so both ports see the same
                ' load.
                Dim YS As Double = ZS / (50)
                Dim Reflec As Double = ZS / (50)
                Dim YSPrim As Double = ZS / (50)
                Dim Temp As Double = ZS / (50)
                ' The load is Z = z·(1+j), and the reflection is (Z-1)/(Z+1). For z = 0 this gives
                ' -1, an ideal short; for z = 0.01 it gives about -0.98.
                ParaSZ.Element(1, 1) = toComplex(Reflec - 1, YS) / toComplex(Reflec + 1, YS)
                ParaSZ.Element(2, 2) = toComplex(Temp - 1, YSPrim) / toComplex(Temp + 1, YSPrim)
                ' No transmission between ports.
                ParaSZ.Element(2, 1) = toComplex(0, 0)
                ParaSZ.Element(1, 2) = ParaSZ.Element(2, 1)

                TLine.SMatrix(I) = ParaSZ
            Next I
            TLine = TLine.CascadeSParameters(SParamsIn)
            Return TLine
        End Function
    End Class

    ''' <summary>
    ''' Models the step as a single shunt capacitance with dielectric loss, so the two-port passes
    ''' signal.
    ''' </summary>
    <Serializable()> Public Class Coaxial_Step
        Implements ICloneable
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Capacitance of a step in coaxial transmission line. From Fig. 19, (2) and (8) of J.R. Whinnery and H.W. Jamieson, Equivalent circuits for discontinuties in transmission lines, Proc. of the I.R.E., pp. 98-114, Feb. 1944.", Nothing, "Authored by Paul Grant."}
            End Get
        End Property

        Public Sub New()
            ReDim myNameList(5)
            myNameList(0) = "Port 1 inner-conductor diameter"
            myNameList(1) = "Port 1 outer-conductor diameter"
            myNameList(2) = "Port 2 inner-conductor diameter"
            myNameList(3) = "Port 2 outer-conductor diameter"
            myNameList(4) = "Relative dielectric constant"
            myNameList(5) = "Dielectric loss tangent"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Capacitance of a step in coaxial transmission line"
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim TLine As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine.Vector(1) = MechanismList1.FrequencyList
            Dim Scha As New ComplexMatrix(2, 2)

            Dim D1 As Double = MechValues(0)
            Dim D1_prim As Double = MechValues(1)
            Dim D2 As Double = MechValues(2)
            Dim D2_prim As Double = MechValues(3)
            Dim E_r As Double = MechValues(4)
            Dim TanDelta As Double = MechValues(5)

            ' The capacitance does not depend on frequency, so it is computed once before the
            ' loop. It is scaled by E_r; the arguments are passed as outer then inner diameter for
            ' port 1, then for port 2.
            Dim CPassive = E_r * CoaxialStepCapacitance(D1_prim, D1, D2_prim, D2)
            For J = 1 To TLine.NRows
                ' Reads the frequency from column 1 of TLine, which was copied from the frequency
                ' list above.
                Dim Freq As Double = TLine.Element(J, 1)
                ' NormFreq is the normalized susceptance ω·C·50 with ω = 2π·f·10^9. Aeta adds the
                ' loss conductance as NormFreq times the loss tangent.
                Dim NormFreq As Double = 2 * PI * Freq * 10 ^ 9 * CPassive * (50)
                Dim Aeta As Double = NormFreq * TanDelta
                ' A shunt admittance y = Aeta + j·NormFreq gives S11 = -y/(2+y) and S21 = 2/(2+y).
                ' With TanDelta = 0 and NormFreq = 2, S11 = -0.5-0.5j and S21 = 0.5-0.5j.
                Scha.Element(1, 1) = -toComplex(Aeta, NormFreq) / toComplex(2 + Aeta, NormFreq)
                Scha.Element(2, 2) = Scha.Element(1, 1)
                Scha.Element(2, 1) = toComplex(2, 0) / toComplex(2 + Aeta, NormFreq)
                Scha.Element(1, 2) = Scha.Element(2, 1)
                TLine.SMatrix(J) = Scha
            Next J
            TLine = TLine.CascadeSParameters(SParamsIn)
            Return TLine
        End Function
    End Class

    ''' <summary>
    ''' Offset short with a pin gap: two line sections in series, ended by the same lossy short as
    ''' Coaxial_Short. The result is one-port, so Transmissive is False.
    ''' </summary>
    <Serializable()> Public Class Coaxial_Short_With_Gap_Gardaren
        Implements ICloneable
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return False
            End Get
        End Property
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Model for a short at the end of a coaxial line. Pin gap is modeled as a short section of line with a different inner-conductor diameter. From Tomasz Nowak, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010.", Nothing, "Developed by Tomasz Nowak. Implemented by Paul Grant."}
            End Get
        End Property

        Public Sub New()
            ' Nine slots, indices 0 to 8; getSParams reads all of them by index, whatever its
            ' local variable names suggest.
            ReDim myNameList(8)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Inner-conductor offset"
            myNameList(3) = "Relative dielectric constant"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(5) = "Substrate loss tangent"
            myNameList(6) = "Outer-conductor length"
            myNameList(7) = "Pin diameter"
            myNameList(8) = "Pin-depth gap"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Coaxial offset short with pin gap"
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function

        ''' <summary>
        ''' Values are read by index in name-list order, so each local name stands for the label at
        ''' the same index. Indices 6 and 8 set the section lengths, and index 7 is the inner
        ''' diameter of the first section.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList

            Dim Sej As New ComplexMatrix(2, 2)
            Dim Scen As New ComplexMatrix(2, 2)
            Dim ParaSm As New ComplexMatrix(2, 2)
            Dim RefShort As New ComplexMatrix(2, 2)

            Dim D1 As Double = MechValues(0)
            Dim D2 As Double = MechValues(1)
            Dim L As Double = MechValues(2)
            Dim E_r As Double = MechValues(3)
            Dim S_met As Double = MechValues(4)
            Dim Mu_r As Double = MechValues(5)
            Dim W_g As Double = MechValues(6)
            Dim D_g As Double = MechValues(7)
            Dim L_g As Double = MechValues(8)
            Dim Mu_0 As Double = 4 * PI * 10 ^ -7
            If D2 <= D1 Then
                MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            End If
            ' As in the other models, both checks only set a message, and the second failure
            ' overwrites the first.
            If 2 * L >= D2 - D1 Then
                MechanismList1.ErrorReport = "Coaxial tranmission line offset larger than spacing between conductors"
            End If
            For K = 1 To MechanismList1.FrequencyList.NRows
                Dim gamma As New Complex
                Dim Z0 As New Complex
                ' First section: the index 7 value is used as the inner diameter and the line has
                ' length L_g, giving the pin-gap segment.
                CoaxTLine(gamma, Z0, D2, D_g, L, S_met, E_r, Mu_r, MechanismList1.FrequencyList.Element(K, 1))

                ' Each section is built as end, matched delay, mirrored end, in the same way as
                ' Coaxial_TransmissionLine_With_Gaps2.
                Scen = SParams_Impedance(gamma / 50)
                ParaSm.Fill(Scen)
                ParaSm.Element(1, 1) = Scen.Element(2, 2)
                ParaSm.Element(2, 2) = Scen.Element(1, 1)
                Sej.Element(1, 1) = toComplex(0, 0)
                Sej.Element(2, 2) = Sej.Element(1, 1)
                Sej.Element(2, 1) = modComplexFunctions.Exp(-Z0 * L_g)
                Sej.Element(1, 2) = Sej.Element(2, 1)
                Dim Seg1 As ComplexMatrix = CascadeSParams(CascadeSParams(Scen, Sej), ParaSm)

                ' gamma and Z0 are overwritten for the second section, which uses the nominal
                ' inner diameter D1.
                CoaxTLine(gamma, Z0, D2, D1, L, S_met, E_r, Mu_r, MechanismList1.FrequencyList.Element(K, 1))
                Scen = SParams_Impedance(gamma / 50)
                ParaSm.Fill(Scen)
                ParaSm.Element(1, 1) = Scen.Element(2, 2)
                ParaSm.Element(2, 2) = Scen.Element(1, 1)
                Sej.Element(1, 1) = toComplex(0, 0)
                Sej.Element(2, 2) = Sej.Element(1, 1)
                ' The second section's length is W_g - L_g, so the two sections together span W_g.
                ' If L_g exceeds W_g, the length is negative and the exponent grows instead of
                ' decaying.
                Sej.Element(2, 1) = modComplexFunctions.Exp(-Z0 * (W_g - L_g))
                Sej.Element(1, 2) = Sej.Element(2, 1)
                Sej = CascadeSParams(CascadeSParams(Scen, Sej), ParaSm)
                ' Seg2 is the pin-gap section followed by the nominal section.
                Dim Seg2 As ComplexMatrix = CascadeSParams(Seg1, Sej)
                Dim Freq As Double = MechanismList1.FrequencyList.Element(K, 1) * 10 ^ 9
                ' This is the same loss formula as Coaxial_Short, computed with the nominal
                ' diameters D1 and D2.
                Dim Int_ZL As Double = 0.5 * Sqrt(Freq * Mu_0 / (PI * S_met)) * Log(D2 / D1)
                Dim YS As Double = Int_ZL / 50
                Dim Reflec As Double = Int_ZL / 50
                Dim YSPrim As Double = Int_ZL / 50
                Dim Temp As Double = Int_ZL / 50
                ' Reflection of the load z·(1+j), with no transmission, so the cascade ends in a
                ' short.
                Sej.Element(1, 1) = toComplex(Reflec - 1, YS) / toComplex(Reflec + 1, YS)
                Sej.Element(2, 2) = toComplex(Temp - 1, YSPrim) / toComplex(Temp + 1, YSPrim)
                Sej.Element(2, 1) = toComplex(0, 0)
                Sej.Element(1, 2) = Sej.Element(2, 1)
                Sej = CascadeSParams(Seg2, Sej)

                TLine1.SMatrix(K) = Sej
            Next K
            TLine1 = TLine1.CascadeSParameters(SParamsIn)
            Return TLine1
        End Function
    End Class

    ''' <summary>
    ''' Termination built from the line's own impedance. With no transmission terms written, it
    ''' reflects like an endless line; Transmissive is False.
    ''' </summary>
    <Serializable()> Public Class Coaxial_SlidingLoad
        Implements ICloneable
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return False
            End Get
        End Property
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Closed-form expression for an infinite coaxial line. Can also be used to emulate sliding load. After Tomasz Nowak, Multi-frequency approach to vector-network-analyzer scattering-parameter measurements, Warsaw University of Technology, 2010. Based on equations C.1-4, C.7-8, C.14-16.", Nothing, "Implemented by Paul Grant."}
            End Get
        End Property

        Public Sub New()
            ReDim myNameList(5)
            myNameList(0) = "Inner-conductor diameter"
            myNameList(1) = "Outer-conductor diameter"
            myNameList(2) = "Inner-conductor offset"
            myNameList(3) = "Relative dielectric constant"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(5) = "Dielectric loss tangent"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Infinite coaxial transmission line"
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim TLine As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine.Vector(1) = MechanismList1.FrequencyList
            Dim D1 As Double = MechValues(0)
            Dim D2 As Double = MechValues(1)
            Dim dp As Double = MechValues(2)
            Dim Er As Double = MechValues(3)
            Dim S_met As Double = MechValues(4)
            Dim TD As Double = MechValues(5)

            If D2 <= D1 Then
                MechanismList1.ErrorReport = "Coaxial transmission line outer conductor smaller than inner conductor"
            End If
            If 2 * dp >= D2 - D1 Then
                MechanismList1.ErrorReport = "Coaxial tranmission line offset larger than spacing between conductors"
            End If
            ' Unlike the geometry checks, a non-positive conductivity also sets FatalError.
            If S_met <= 0 Then
                MechanismList1.ErrorReport = "Coaxial metal conductivity less than zero"
                MechanismList1.FatalError = True
            End If

            For J = 1 To MechanismList1.FrequencyList.NRows
                Dim gamma As New Complex
                Dim Z0 As New Complex
                Dim Zcir As New Complex
                ' gamma receives the first CoaxTLine output, which is normalized to 50 ohms below
                ' and used as the load impedance.
                CoaxTLine(gamma, Z0, D2, D1, dp, S_met, Er, TD, MechanismList1.FrequencyList.Element(J, 1))
                Zcir = gamma / 50
                Dim Refout As New Complex
                ' The reflection of a load z is (z-1)/(z+1). For z = 1 it is 0, a matched line;
                ' for z = 1.5 it is 0.2.
                Refout = (Zcir - toComplex(1, 0)) / (Zcir + toComplex(1, 0))
                ' Only the S11 columns (2, 3) and the S22 columns (8, 9) are written; the loop
                ' leaves the transmission columns 4 to 7 untouched.
                TLine.Element(J, 2) = Refout.Re 'S11
                TLine.Element(J, 3) = Refout.Im 'S11
                TLine.Element(J, 8) = Refout.Re 'S22
                TLine.Element(J, 9) = Refout.Im 'S22
            Next J
            TLine = TLine.CascadeSParameters(SParamsIn)
            Return TLine
        End Function
    End Class

#End Region

#Region "Microstrip Model"

    <Serializable()> Partial Public Class Microstrip_ProbePlacement
        Implements ICloneable
        ''' <summary>
        ''' Uses the same serialization-based deep copy as the coaxial classes.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, SeekOrigin.Begin)
            Clone = f.Deserialize(s)
        End Function
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property
        Private myNameList() As String
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Microstrip left-to-right probe-tip positioning error. Accounts approximately for changing capacitance and inductance when probe-tip postion is changed by operator.", Nothing, "Written by Paul Grant."}
            End Get
        End Property

        Public Sub New()
            ' Four slots, indices 0 to 3, in the order MechValues is read for this mechanism.
            ReDim myNameList(3)
            myNameList(0) = "Probe placement error (left-to-right)"
            myNameList(1) = "Nominal microstrip characteristic impedance (ohms)"
            myNameList(2) = "Effective relative dielectric constant"
            myNameList(3) = "Distance behind reference plane"
        End Sub
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title = "Microstrip probe-tip positioning error."
                Return Title
            End Get
        End Property

        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        ''' <summary>
        ''' Makes the starting table over the frequency list and passes it to the three-argument
        ''' overload, which returns this mechanism cascaded with that table.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim TLine1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            TLine1.Vector(1) = MechanismList1.FrequencyList
            TLine1.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, TLine1)
        End Function
    End Class

#End Region

End Module
