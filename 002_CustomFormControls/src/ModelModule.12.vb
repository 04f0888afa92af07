Imports Complex_Number_Class

Partial Public Module ModelModule

#Region "Planar transmission-line helpers"

    ''' <summary>
    ''' Transmission (T) matrix of a line of characteristic impedance Z0 (ohms) and relative
    ''' permittivity EpsR, Length in micrometres (negative lengths move the reference plane back),
    ''' FGHz in GHz, between 50 ohm ports. T matrices multiply in signal order (TFromS).
    ''' </summary>
    Public Function CPWLine(ByVal Length As Double, ByVal FGHz As Double, ByVal EpsR As Double, ByVal Z0 As Double) As ComplexMatrix
        Dim Beta As Double = 2.0 * Math.PI * FGHz * 1.0E+9 * Math.Sqrt(EpsR) / 299792458.0
        Return modComplexFunctions.TFromS(LineInReference(toComplex(Z0 / 50.0, 0.0), toComplex(0.0, Beta), Length * 0.000001))
    End Function

    ''' <summary>
    ''' Transmission (T) matrix of an open-circuited stub of length Length (micrometres) of the line
    ''' of CPWLine, in shunt between 50 ohm ports: y = (50/Z0)*j*tan(beta*Length).
    ''' </summary>
    Public Function CPWStub(ByVal Length As Double, ByVal FGHz As Double, ByVal EpsR As Double, ByVal Z0 As Double) As ComplexMatrix
        Dim Beta As Double = 2.0 * Math.PI * FGHz * 1.0E+9 * Math.Sqrt(EpsR) / 299792458.0
        Dim y As Complex = toComplex(0.0, 50.0 / Z0 * Math.Tan(Beta * Length * 0.000001))
        Return modComplexFunctions.TFromS(SParams_ShuntY(y))
    End Function

    ''' <summary>
    ''' Per-unit-length parameters of a thin-film microstrip line (SI units: metres, S/m, Hz).
    ''' Inputs: strip width W, substrate thickness H, metal thickness T, ground-plane width WG,
    ''' relative permittivity ER, metal conductivity KAPPA, frequency F, loss tangent TANDE.
    ''' Outputs: R (ohm/m), LIND (H/m), CAP (F/m), GCOND (S/m), BETA (rad/m), EREFF, ALPHA (dB/m),
    ''' ADBMM (dB/mm), ZW (complex characteristic impedance) and the error code IER (0 = none,
    ''' 50.. warnings, 100.. errors).
    ''' Quasi-static microstrip of the width corrected for the metal thickness (ZL0 and EPS0);
    ''' conductor resistance from the skin effect in strip and ground (the larger of the DC and
    ''' surface resistance), dielectric conductance from the loss tangent and filling factor.
    ''' </summary>
    Public Sub TFMSPAR(ByVal W As Double, ByVal H As Double, ByVal T As Double, ByVal WG As Double, ByVal ER As Double,
                       ByVal KAPPA As Double, ByVal F As Double, ByVal TANDE As Double,
                       ByRef R As Double, ByRef LIND As Double, ByRef CAP As Double, ByRef GCOND As Double,
                       ByRef BETA As Double, ByRef EREFF As Double, ByRef ALPHA As Double, ByRef ADBMM As Double,
                       ByRef ZW As Complex, ByRef IER As Integer)
        Const C0 As Double = 299792458.0
        Const MUE0 As Double = 4.0E-07 * Math.PI
        IER = 0
        If WG <= W Then IER = 51
        If W <= 0 Then IER = 101
        If H <= 0 Then IER = 102
        If T < 0 Then IER = 103
        If ER < 1 Then IER = 104
        If KAPPA <= 0 Then IER = 105
        If F < 0 Then IER = 106
        If IER > 100 Then Exit Sub
        ' Width widened by the metal thickness (Hammerstad and Jensen).
        Dim Weff As Double = W
        If T > 0 Then
            Dim Coth As Double = 1.0 / Math.Tanh(Math.Sqrt(6.517 * W / H))
            Dim dW1 As Double = T / Math.PI * Math.Log(1.0 + 4.0 * Math.E / (T / H * Coth * Coth))
            Weff = W + 0.5 * (1.0 + 1.0 / Math.Cosh(Math.Sqrt(ER - 1.0))) * dW1
        End If
        EREFF = EPS0(Weff, H, ER)
        Dim Z0 As Double = ZL0(Weff, H) / Math.Sqrt(EREFF)
        CAP = Math.Sqrt(EREFF) / (C0 * Z0)
        LIND = Z0 * Math.Sqrt(EREFF) / C0
        Dim Omega As Double = 2.0 * Math.PI * F
        ' Dielectric loss: only the field in the substrate (filling factor) sees TANDE.
        Dim Filling As Double = 1.0
        If ER > 1.0 Then Filling = ER * (EREFF - 1.0) / (EREFF * (ER - 1.0))
        GCOND = Omega * CAP * TANDE * Filling
        ' Conductor loss in strip and ground plane.
        Dim Rdc As Double = 0.0
        If T > 0 Then Rdc = 1.0 / (KAPPA * W * T) + 1.0 / (KAPPA * WG * T)
        Dim Rs As Double = Math.Sqrt(Omega * MUE0 / (2.0 * KAPPA))
        Dim Rhf As Double = Rs / W + Rs / WG
        R = Math.Max(Rdc, Rhf)
        Dim Gamma As Complex = modComplexFunctions.Sqrt(toComplex(R, Omega * LIND) * toComplex(GCOND, Omega * CAP))
        If Gamma.Im < 0 Then Gamma = -Gamma
        BETA = Gamma.Im
        ALPHA = 20.0 * Math.Log10(Math.E) * Gamma.Re
        ADBMM = ALPHA / 1000.0
        If Omega > 0 Then
            ZW = modComplexFunctions.Sqrt(toComplex(R, Omega * LIND) / toComplex(GCOND, Omega * CAP))
        Else
            ZW = toComplex(Z0, 0.0)
        End If
        ' The quasi-static model loses accuracy once the substrate carries higher-order modes.
        If IER = 0 And F > C0 / (4.0 * H * Math.Sqrt(Math.Max(ER - 1.0, 1.0E-12))) Then IER = 50
    End Sub

    Sub TFMSPAR_Error(ByVal IER As Integer, ByRef MechanismList1 As MechanismList)
        If IER > 0 Then MechanismList1.ErrorReport = "Error " + IER.ToString + " reported in TFMSPAR"
        If IER = 50 Then MechanismList1.ErrorReport = "WARNING: FREQUENCY EXCEEDS THE SUBSTRATE-MODE LIMIT C/(4*H*SQRT(ER-1)) (ACCURACY DETERIORATES)"
        If IER = 51 Then MechanismList1.ErrorReport = "WARNING: GROUND-PLANE WIDTH NOT LARGER THAN STRIP WIDTH"
        If IER = 101 Then MechanismList1.ErrorReport = "W .LE. 0"
        If IER = 102 Then MechanismList1.ErrorReport = "H .LE. 0"
        If IER = 103 Then MechanismList1.ErrorReport = "T .LT. 0"
        If IER = 104 Then MechanismList1.ErrorReport = "ER .LT. 1"
        If IER = 105 Then MechanismList1.ErrorReport = "KAPPA .LE. 0"
        If IER = 106 Then MechanismList1.ErrorReport = "F .LT. 0"
    End Sub

    ''' <summary>
    ''' Coplanar-waveguide parameters with dispersion and radiation. Same inputs and outputs as
    ''' CPWPAR, in the argument order of TFMSPAR, plus RadiationModel: 0 = none (CPWPAR as it
    ''' stands), 1 = radiation loss into the substrate with the quasi-static effective
    ''' permittivity, 2 = the same with a dispersive effective permittivity that rises to ER
    ''' above the substrate TE cut-off. Radiation loss follows the closed form for CPW on a thick
    ''' substrate (growing as f^3) and enters as a shunt conductance 2*alpha/|Z0|.
    ''' </summary>
    Public Sub CPWPAR1(ByVal W As Double, ByVal S As Double, ByVal T As Double, ByVal WG As Double, ByVal HS As Double,
                       ByVal ER As Double, ByVal KAPPA As Double, ByVal F As Double, ByVal TANDE As Double,
                       ByRef R As Double, ByRef LIND As Double, ByRef CAP As Double, ByRef GCOND As Double,
                       ByRef BETA As Double, ByRef EREFF As Double, ByRef ALPHA As Double, ByRef ADBMM As Double,
                       ByRef ZW As Complex, ByRef IER As Integer, ByVal RadiationModel As Integer)
        CPWPAR(W, S, T, WG, HS, ER, KAPPA, TANDE, F, IER, R, LIND, CAP, GCOND, EREFF, BETA, ALPHA, ADBMM, ZW)
        If IER > 100 Or RadiationModel <= 0 Or F <= 0 Then Exit Sub
        Const C0 As Double = 299792458.0
        Dim Omega As Double = 2.0 * Math.PI * F
        ' Quasi-static effective permittivity of the line from its L and C.
        Dim EpsQ As Double = LIND * CAP * C0 * C0
        Dim EpsF As Double = EpsQ
        If RadiationModel >= 2 And ER > 1 Then
            ' Dispersion towards ER above the TE cut-off of the substrate.
            Dim FTE As Double = C0 / (4.0 * HS * Math.Sqrt(ER - 1.0))
            Dim p As Double = Math.Log(W / HS)
            Dim u As Double = 0.54 - 0.64 * p + 0.015 * p * p
            Dim v As Double = 0.43 - 0.86 * p + 0.54 * p * p
            Dim aD As Double = Math.Exp(u * Math.Log(W / S) + v)
            Dim SqrtEps As Double = Math.Sqrt(EpsQ) + (Math.Sqrt(ER) - Math.Sqrt(EpsQ)) / (1.0 + aD * (F / FTE) ^ -1.8)
            EpsF = SqrtEps * SqrtEps
            CAP = CAP * EpsF / EpsQ
        End If
        ' Radiation into the substrate.
        Dim k As Double = W / (W + 2.0 * S)
        Dim Kk As Double = ELINK(k * k)
        Dim Kkp As Double = ELINK(1.0 - k * k)
        Dim Ratio As Double = Math.Min(EpsF / ER, 1.0)
        Dim AlphaRad As Double = (Math.PI / 2.0) ^ 5 * 2.0 * (1.0 - Ratio) ^ 2 / Math.Sqrt(Ratio) *
            (W + 2.0 * S) ^ 2 * ER ^ 1.5 / (C0 ^ 3 * Kkp * Kk) * F ^ 3
        Dim Z0 As Double = Math.Sqrt(LIND / CAP)
        GCOND = GCOND + 2.0 * AlphaRad / Z0
        Dim Gamma As Complex = modComplexFunctions.Sqrt(toComplex(R, Omega * LIND) * toComplex(GCOND, Omega * CAP))
        If Gamma.Im < 0 Then Gamma = -Gamma
        BETA = Gamma.Im
        EREFF = (BETA * C0 / Omega) ^ 2
        ALPHA = 20.0 * Math.Log10(Math.E) * Gamma.Re
        ADBMM = ALPHA / 1000.0
        ZW = modComplexFunctions.Sqrt(toComplex(R, Omega * LIND) / toComplex(GCOND, Omega * CAP))
    End Sub

    Sub CPWPAR1_Error(ByVal IER As Integer, ByRef MechanismList1 As MechanismList)
        ' CPWPAR1 reports the codes of CPWPAR, which it calls.
        CPWPAR_Error(IER, MechanismList1)
    End Sub

#End Region

End Module
