' Computes coplanar-waveguide line parameters and rectangular-waveguide impedance and permittivity
' adjustments. CPWPAR checks the geometry and builds capacitance factors from ratios of complete
' elliptic integrals (ELINK, ELINE), with substrate and metal-thickness corrections. It then
' interpolates resistance and inductance across frequency bands, using LDC and GL for the
' low-frequency inductance, and forms the complex propagation constant and wave impedance.
' CPWPAR_Error turns its IER code into text. CalculateRWGImpedance gives an a×b guide impedance,
' which CalculateRWGImpedanceTransform uses to re-reference a two-port S-matrix. SmoothRWGAlpha
' rebuilds a frequency/permittivity table through a fit over measured rows.
Option Explicit On
Imports System.Math
Imports Complex_Number_Class

Partial Public Module ModelModule
	'____________________________________________________________________________________
    Sub CPWPAR(ByVal W As Double, ByVal S As Double, ByVal T As Double, ByVal WG As Double, ByVal HS As Double, ByVal ER As Double,
    ByVal KAPPA As Double, ByVal TANDE As Double, ByVal F As Double,
    ByRef IER As Integer, ByRef R As Double, ByRef LIND As Double, ByRef CAP As Double, ByRef GCOND As Double,
    ByRef EREFF As Double, ByRef BETA As Double, ByRef ALPHA As Double, ByRef ADBMM As Double, ByRef ZW As Complex)
        '*************************************************************************************
        '*       Subroutine CPWPAR (W,S,T,WG,HS,ER,KAPPA,TANDE,F,IER,                        *
        '*                          R,LIND,CAP,GCOND,EREFF,BETA,ALPHA,ADBMM,ZW)              *
        '*************************************************************************************
        '
        ' THIS SUBROUTINE CALCULATES THE PARAMETERS OF QUASI-PLANAR AND COPLANAR WAVEGUIDES
        ' WITH FINITE METALLISATION CONDUCTIVITY, AND, IF SUBSTRATE THICKNESS HS IS INFINITE,
        ' INFINITE METALLISATION THICKNESS
        '
        '****************************         UNITS                 ***********************************
        '*  LENGTH-VARIABLES:   W,S,T,WG,HS,R      MILLIMETRE
        '*  CONDUCTIVITY KAPPA                    (MICROOHM*METRE)**-1
        '*  FREQUENCY F                           GIGAHZ
        '*  ATTENUATION ALPHA                     DB/METRE
        '************************************************************************************************
        '
        '*****************************        INPUT          ************************************************
        'W       STRIP WIDTH OF INNER CONDUCTOR                     MILLIMETRE
        'S       SLOT WIDTH                                         MILLIMETRE
        'T       STRIP LAYER (INNER AND GROUND CONDUCTOR) THICKNESS MILLIMETRE
        '        STRIP LAYER THICKNESS T=2.5 NM OR LARGER
        'WG      WIDTH OF GROUND CONDUCTOR                          MILLIMETRE
        '        WG .GT. W REQUIRED
        'HS      THICKNESS OF SUBSTRATE                             MILLIMETRE
        'KAPPA   METALLISATION CONDUCTIVITY  SIGMA/OMEGA*EPS0       (MICROOHM*METRE)**-1
        '        THE VALUE OF KAPPA MAY BE INCREASED BY FACTOR 10 FOR EACH FURTHER
        '        UPPER-INDEX ISUGGESTED:
        '        AL,CR,MO,W: 37.740
        '        AU:         40.816
        '        CU:         58.140
        'ER      RELATIVE PERMITTIVITY                            0 .LE. ER
        'F    . FREQUENCY                                        0 .LE. F
        '
        '************************************************************************************************
        '
        '****************************        OUTPUT          ******************************************
        '
        'IER     ERROR PARAMETER
        '
        'R:      INTRINSIC RESISTANCE OF METALLISATION, OHM/METER.
        '        IF KAPPA>D20,  R = D0.
        'LIND    INDUCTANCE PER UNIT LENGTH FOR F=0, Hy/m
        '        INTRINSIC INDUCTANCE PER UNIT LENGTH (WITHOUT EXTERNAL FLUX LINKS) IF T=0
        'CAP     CAPACITY PER UNIT LENGTH PAR, F/m
        '        F=0 REQUIRED
        'GCOND   TRANSVERSE CONDUCTANCE PER UNIT LENGTH, Ohm-1/m
        '        FOR F=0: GCOND= 0
        'EREFF   EFFECTIVE PERMITTIVITY FOR F.GT.D0, = S(I**2)/OMEGA**2/MUE0/EPS0
        'BETA    PROPAGATION CONSTANT VIA VACUUM, RAD/METER
        'ALPHA   ATTENUATION IN DBEL/METER
        'ADBMM   ATTENUATION IN DBEL/MILLIMETER
        'ZW      WAVE IMPEDANCE              S(UM)/S(IM)**2
        '        F.NE.0 REQUIRED
        '
        '*************************************************************************************************
        '
        ' Calculation methods:  W. H. Hilberg in N: 1. Telegraphie- und Telephontechnik (1969)
        '                       H. W. Klopfer, Ph.D. Thesis Ruhr Univ.Bochum (1989) in German
        '*********************************************************************************************
        '
        Dim A, B, AQ, Q, G2, G3, A0, WQ, X, YY, AQ2, B2, Q12, Q13, Q9, Q10, Q5, Q6, Q1, Q2, Q3, Q4 As Double
        ' AR, AQXX, QX, DQ1–DQ4, BG, G22 and even the outputs BETA and ALPHA are reused for
        ' unrelated intermediates in later stages, so a value read after a later reassignment no
        ' longer holds its earlier meaning.
        Dim AR(6) As Double
        Dim QCHEB(4) As Double
        Dim QEBP(4) As Double
        Dim A1(2) As Double
        Dim AQEBP(2) As Double
        Dim AQ1, AQ3, BQ, DQ1, DQ2, DQ3, DQ4 As Double
        Dim QX(4) As Double
        Dim QZ(4) As Double
        Dim QXX As Double
        Dim AQX(2) As Double
        Dim AQXX(5) As Double
        Dim SS, TC, TMUE0, TMUE0F, TWOPI As Double
        Dim ZTRCOAX, ZLCOAX, ZCCOAX As Complex
        Dim URLOG As Boolean
        '
        Dim G22, BG As Double
        '
        Dim ZERO, SIGMXL, EPS0 As Double
        ' ZERO is the underflow threshold for every positivity check. SIGMXL decides when a
        ' substrate is thick enough for its correction to be dropped. TMUE0 is 4π×10⁻⁷, and
        ' TMUE0F, 2π·F, is the value compared against every corner frequency below.
        ZERO = 1.0E-60
        SIGMXL = 0.0000000000000001
        EPS0 = 0.00000000000885418
        TMUE0 = 0.0000004 * PI
        TWOPI = 2.0 * PI
        TMUE0F = TWOPI * F
        ' Each failing check overwrites IER, so only the last failure in the list is reported; W=0
        ' and S=0 together yield 102. Codes above 100 leave the routine before any output is
        ' assigned.
        IER = 0
        If W <= ZERO Then IER = 101
        If S <= ZERO Then IER = 102
        If WG <= ZERO Then IER = 103
        ' Only a conductor treated as lossless (KAPPA above 1E20) may have T=0, which later
        ' selects the zero-thickness path.
        URLOG = (KAPPA > 1.0E+20)
        If URLOG Then
            If T < 0.0 Then IER = 104
        Else
            If T <= ZERO Then IER = 104
        End If
        If KAPPA <= ZERO Then IER = 105
        If ER < 1.0 Then IER = 106
        If F < 0.0 Then IER = 107
        ' For W=1 mm, any HS below 0.012 mm fails with 108.
        If HS < (0.012 * W) Or HS <= ZERO Then IER = 108
        If IER > 100 Then Exit Sub
        ' The 201/202 checks run only once the first group has passed, and they also end the
        ' routine.
        If WG <= W Then IER = 201
        If T >= (4.5 * W) Then IER = 202
        If IER > 100 Then Exit Sub
'
        SS = 0.2 * PI / (Sqrt(TMUE0 * EPS0 * ER) * (W + 2.0 * S))
        If TMUE0F > SS Then IER = 50
        If HS < (W + 2.0 * S) Then IER = 51
        If F < ZERO Then IER = 52
'
        A = 0.5 * W
        B = A + S
        Q1 = W / (W + 2.0 * S)
        Q5 = (W / (W + 2.0 * S)) * Math.Sqrt((1.0 - ((W + 2.0 * S) / (W + 2.0 * S + 2.0 * WG)) ^ 2) /
         (1.0 - (W / (W + 2.0 * S + 2.0 * WG)) ^ 2))
        Q9 = (W / (W + 2.0 * S)) * Math.Sqrt(
         (1.0 - ((W + 2.0 * S) / (4.0 * W + 2.0 * S)) ^ 2.0) /
         (1.0 - (W / (4.0 * W + 2.0 * S)) ^ 2.0))
        Q12 = Q1 * Q1
        Q13 = Q5 * Q5
        Q10 = Q9 * Q9
        ' ELINK takes the squared modulus, so K(k²)/K(1−k²) ratios are formed from Q13 (ground WG)
        ' and Q10 (ground 1.5W). G2 and G22 are the first- and second-kind integrals of the
        ' complementary parameter, used by the thickness series.
        Q2 = ELINK((Q13)) / ELINK(1.0 - (Q13))
        Q6 = ELINK((Q10)) / ELINK(1.0 - (Q10))
        G2 = ELINK(1.0 - (Q12))
        G22 = ELINE(1.0 - (Q12))
         '
        If HS > 1.0E+20 Then
            AQXX(4) = 0.0
            AQXX(5) = 0.0
            AQXX(1) = 0.0
            AQ1 = 0.0
            GoTo LP90
        End If
        BG = 0.5 * PI * B / HS
        If BG * BG < SIGMXL Then
            AQXX(4) = 0.0
            AQXX(5) = 0.0
            AQXX(1) = 0.0
            AQ1 = 0.0
            GoTo LP90
        End If
        AR(5) = 0.5 * PI * A / HS
        ' The finite-substrate modulus is tanh(πA/2HS)/tanh(πB/2HS). AQ1 is half the difference
        ' between its ratio Q3 and the infinite-substrate ratio Q4. AR(5) is overwritten at the
        ' thickness stage.
        Q = Tanh(AR(5)) / Tanh(BG)
        A0 = Q * Q
        Q3 = ELINK((A0)) / ELINK(1.0 - (A0))
        Q4 = ELINK((Q12)) / ELINK(1.0 - (Q12))
        G3 = ELINK(1.0 - (A0))
        AQ1 = 0.5 * (Q3 - Q4)
'
        YY = 1.0 / (Q1 * (1.0 - (Q12)) * (G2 ^ 2.0))
        X = 1.0 / (Q * (1.0 - A0) * (G3 ^ 2.0))
        AQXX(4) = (0.25 * PI / B) * ((BG * X) / ((Cosh(AR(5)) ^ 2.0) * Tanh(BG)) - YY)
        AQXX(5) = (0.25 * PI / B) * ((BG * X * Tanh(AR(5))) / (Sinh(BG) ^ 2.0) - (A / B * YY))
        AQXX(1) = (0.25 * PI / HS) * X * (((AR(5)) / ((Cosh(AR(5)) ^ 2.0) * Tanh(BG))) - ((BG * Tanh(AR(5))) / (Sinh(BG) ^ 2.0)))
LP90:
        ' T below ZERO is reachable only for a lossless conductor with T under 1E-60. It keeps the
        ' zero-thickness ratios (AQ = AQ3 = Q2+AQ1) and sets AQX to 1E30; the lossless path after
        ' LP1000 does not read AQX.
        If T >= ZERO Then GoTo LP100
        AQEBP(2) = Q2
        AQ3 = AQEBP(2) + AQ1
        AQ = AQ3
        AQEBP(1) = AQ3 + Q6 - Q2
        AQX(2) = 1.0E+30
        AQX(1) = 1.0E+30
        GoTo LP1000
LP100:
        ' B2 = (B−A)/(B+A), so A=0.5 and B=1 give 1/3. AQ2 = S/2 is the switch point between the
        ' thin- and thick-metal forms below, and AR(0)…AR(6) are shared series constants.
        B2 = (B - A) / (B + A)
        AQ2 = 0.5 * S
        DQ1 = 0.5 * T
        AR(0) = (0.5 * B) / (A * (G2 ^ 2.0))
        AR(1) = 1.0 + Log(8.0 * PI * A / (A + B)) + ((A / (A + B)) * Log(B / A))
        AR(2) = AR(1) - 2.0 * A / B * (G2 ^ 2.0)
        AR(3) = (2.0 * (B ^ 2.0)) / (A * (A + B)) * G22 / G2
        AR(4) = B2 * (Log(8.0 * PI * A / (A + B)) + A / B)
        AR(5) = B2 * Log(3.0)
        AR(6) = B2 * Log((24.0 * PI * B * (A + B)) / ((B - A) ^ 2.0)) - (B / (A + B)) * Log(B / A)
'
' COMMENT: CONVERGENCE PROBLEMS WITH SMALL P VALUES!!!
'
        BQ = DQ1 / S
        ' AQEBP(2) uses half the thickness (BQ = T/2S): a log series while T/2 <= S/2, otherwise a
        ' form linear in BQ. AQ3 adds AQ1 to it.
        If DQ1 > AQ2 Then GoTo LP200
        AQEBP(2) = Q2 + AR(0) * (BQ * (AR(1) - Log(2.0 * BQ)) + ((BQ ^ 2.0) * (1.0 - (1.5 * AR(2)) + (AR(2) * Log(2.0 * BQ)))))
        GoTo LP300
LP200:
        AQEBP(2) = Q2 + ((AR(0) / 8.0) * (AR(2) + 2.0)) + BQ
LP300:
        AQ3 = AQEBP(2) + AQ1
        ' AQ repeats both forms with the full thickness T/S and the switch T <= S/2. AQ feeds the
        ' capacitance, and AQ3 feeds the external inductance.
        DQ2 = T / S
        If T > AQ2 Then GoTo LP400
        AQ = Q2 + AR(0) * (DQ2 * (AR(1) - Log(2.0 * DQ2)) + ((DQ2 ^ 2.0) * (1.0 - (1.5 * AR(2)) + (AR(2) * Log(2.0 * DQ2)))))
        GoTo LP450
LP400:
        AQ = Q2 + ((AR(0) / 8.0) * (AR(2) + 2.0)) + DQ2
LP450:
        ' AQEBP(1) moves AQ3 from ground width WG to 1.5W by Q6−Q2, and it feeds the inductance
        ' corner G22.
        AQEBP(1) = AQ3 + Q6 - Q2
        DQ3 = DQ1 / S
        ' The strip factor AQX(2) and the ground factor AQX(1) use the series when T/2 <= S/2 and
        ' closed forms otherwise. DQ3 equals BQ.
        If (DQ1 <= AQ2) Then AQX(2) = AR(0) / S * (1.0 / (B + A) * (PI * B + B * Log(8.0 * PI * A / (A + B)) - (B - A) * Log(B2) -
         B * Log(2.0 * DQ3)) + DQ3 * (AR(1) * AR(3) - AR(2) - B / A * AR(4) + AR(5) +
         (-AR(3) + AR(2) + B / A - 1.0 - AR(5)) * Log(2.0 * DQ3)) + DQ3 ^ 2.0 * (AR(3) * (1.0 - 1.5 * AR(1)) +
         1.5 * AR(1) - 2.0 * AR(2) + 1.0 + 1.5 * B / A * AR(4) - B / A * B2 +
         (2.0 * AR(2) + AR(1) * (AR(3) - 1.0) - B / A * AR(4)) * Log(2.0 * DQ3)))
        If (DQ1 <= AQ2) Then AQX(1) = AR(0) / S * (1.0 / (B + A) * (PI * A + A * Log(8.0 * PI * B / (B - A)) + B * Log(B2) -
         A * Log(2.0 * DQ3)) + DQ3 * (A / B * AR(1) * AR(3) + (1.0 - A / B) * AR(1) - AR(2) - AR(4) - AR(5) +
         (-A / B * AR(3) + AR(2) + A / B - 1.0 + AR(5)) * Log(2.0 * DQ3)) + DQ3 ^ 2.0 * (A / B * AR(3) * (1.0 - 1.5 * AR(1)) +
         1.5 * A / B * AR(1) - 2.0 * AR(2) + 2.0 - A / B + 1.5 * AR(4) - B2 +
         (2.0 * AR(2) + A / B * AR(1) * (AR(3) - 1.0) - AR(4)) * Log(2.0 * DQ3)))
        If DQ1 > AQ2 Then AQX(2) = 0.5 / S + DQ3 / S + AR(0) / S * (PI * B / (A + B) + 0.5 * AR(6) + 0.125 *
          (-AR(1) + AR(3) * (AR(1) + 2.0) - B / A * AR(4) - 2.0 * ((A ^ 2.0) + (B ^ 2.0)) / (A * (A + B))))
        If DQ1 > AQ2 Then AQX(1) = 0.5 / S + DQ3 / S + AR(0) / S * (PI * A / (A + B) - 0.5 * AR(6) + 0.125 *
          (-A / B * AR(1) + A / B * AR(3) * (AR(1) + 2.0) - AR(4) - 2.0 * ((A ^ 2.0) + (B ^ 2.0)) / (B * (A + B))))
        ' The substrate terms are added, and both factors are scaled by 1−0.1(A/B)², which is
        ' 0.975 for A/B=0.5.
        AQX(2) = (AQX(2) + AQXX(4)) * (1.0 - (0.1 * ((A / B) ^ 2.0)))
        AQX(1) = (AQX(1) + AQXX(5) + AQXX(1)) * (1.0 - (0.1 * ((A / B) ^ 2.0)))
LP1000:
        ' CAP adds AQ to ER times the substrate factor Q2+2·AQ1. GCOND applies ω·TANDE to the ER
        ' part only, so it is zero at F=0. WQ is μ0/(4·AQ3), and A1(1) is the inductance change
        ' caused by AQ1.
        CAP = 2.0 * EPS0 * (AQ + ER * (Q2 + 2.0 * AQ1))
        GCOND = TMUE0F * TANDE * 2.0 * EPS0 * ER * (Q2 + 2.0 * AQ1)
        WQ = 0.25 * TMUE0 / AQ3
        A1(1) = 0.25 * TMUE0 * (1.0 / AQ3 - 1.0 / AQEBP(2))
        ' A lossless conductor skips the loss model and takes R=0 and LIND=WQ.
        If URLOG Then GoTo LP1200
'
        QEBP(1) = 8.0 / (TMUE0 * KAPPA * T * W)
        QEBP(3) = (8.0 * ((W + T) / (W * T)) ^ 2.0) / (TMUE0 * KAPPA)
        QCHEB(1) = 2.0 / (TMUE0 * KAPPA * T * WG)
        QCHEB(3) = (2.0 * ((2.0 * WG + T) / (WG * T)) ^ 2.0) / (TMUE0 * KAPPA)
'
        DQ4 = 1.0 / (KAPPA * W * T)
        DQ2 = Sqrt(QEBP(3) * TMUE0 / (2.0 * KAPPA)) * AQX(2) / (4.0 * (AQ3 ^ 2.0))
        BETA = Log(DQ4 / DQ2) / Log(QEBP(1) / QEBP(3))
        DQ1 = 0.5 / (KAPPA * WG * T)
        DQ3 = Sqrt(QCHEB(3) * TMUE0 / (2.0 * KAPPA)) * AQX(1) / (4.0 * (AQ3 ^ 2.0))
        ALPHA = Log(DQ1 / DQ3) / Log(QCHEB(1) / QCHEB(3))
        ' QX and QZ hold the correction-term coefficients of the band formulas, derived from the
        ' exponents and the squared corner ratios.
        AR(1) = (QEBP(1) / QEBP(3)) ^ 2.0
        QX(4) = (AR(1) * BETA + 0.25 * (0.5 - BETA) * (4.0 - (BETA * (1.0 - (AR(1) ^ 2.0))))) / (4.0 - BETA - (0.25 * (0.5 - BETA) *
         (4.0 - (BETA * (1.0 - (AR(1) ^ 2.0))))))
        QX(3) = 0.25 * (0.5 - BETA) * (1.0 + QX(4))
        QX(2) = (QX(4) - QX(3)) / AR(1)
        QX(1) = QX(2) + (AR(1) * QX(3))
        QXX = (QCHEB(1) / QCHEB(3)) ^ 2.0
        QZ(4) = (QXX * ALPHA + 0.25 * (0.5 - ALPHA) * (4.0 - (ALPHA * (1.0 - (QXX ^ 2.0))))) / (4.0 - ALPHA - (0.25 * (0.5 - ALPHA) *
         (4.0 - (ALPHA * (1.0 - (QXX ^ 2.0))))))
        QZ(3) = 0.25 * (0.5 - ALPHA) * (1.0 + QZ(4))
        QZ(2) = (QZ(4) - QZ(3)) / QXX
        QZ(1) = QZ(2) + (QXX * QZ(3))
        ' The strip resistance is chosen by band. Up to QEBP(1) it is the DC value with a
        ' quadratic rise, up to QEBP(3) a power law in ω with exponent BETA, and above that a √ω
        ' skin-effect form. The ground uses the QCHEB bands, and R sums both.
        If TMUE0F > QEBP(1) Then GoTo LP150
        DQ4 = DQ4 * (1.0 + (QX(1) * ((TMUE0F / QEBP(1)) ^ 2.0)))
        GoTo LP160
LP150:
        If TMUE0F > QEBP(3) Then GoTo LP155
        DQ4 = DQ2 * ((TMUE0F / QEBP(3)) ^ BETA) * (1.0 + (QX(2) * ((QEBP(1) / TMUE0F) ^ 2.0)) + (QX(3) * ((TMUE0F / QEBP(3)) ^ 2.0)))
        GoTo LP160
LP155:
        DQ4 = (Sqrt((TMUE0F * TMUE0) / (2.0 * KAPPA)) * AQX(2)) / (4.0 * (AQ3 ^ 2.0)) * (1.0 + (QX(4) * ((QEBP(3) / TMUE0F) ^ 2.0)))
LP160:
        If TMUE0F > QCHEB(1) Then GoTo LP170
        DQ1 = DQ1 * (1.0 + (QZ(1) * ((TMUE0F / QCHEB(1)) ^ 2.0)))
        GoTo LP180
LP170:
        If TMUE0F > QCHEB(3) Then GoTo LP175
        DQ1 = DQ3 * ((TMUE0F / QCHEB(3)) ^ ALPHA) * (1.0 + (QZ(2) * ((QCHEB(1) / TMUE0F) ^ 2.0)) + (QZ(3) * ((TMUE0F / QCHEB(3)) ^ 2.0)))
        GoTo LP180
LP175:
        DQ1 = (Sqrt((TMUE0F * TMUE0) / (2.0 * KAPPA)) * AQX(1)) / (4.0 * (AQ3 ^ 2.0)) * (1.0 + (QZ(4) * ((QCHEB(3) / TMUE0F) ^ 2.0)))
LP180:
        R = DQ4 + DQ1
'
'****************************************************************************
'
        AR(1) = 4.0 / (TMUE0 * KAPPA * T * WG)
        AR(2) = 4.0 / (TMUE0 * KAPPA * T * W)
        AR(3) = 18.0 / (TMUE0 * KAPPA * (T ^ 2.0))
        BG = LDC(W, WG, T, S) + A1(1)
        G22 = LDC(W, 1.5 * W, T, S) + A1(1) - (TMUE0 / (4.0 * AQEBP(1)))
        A1(2) = Sqrt(TMUE0 / (2.0 * AR(3) * KAPPA)) * (AQX(2) + AQX(1)) / (4.0 * (AQ3 ^ 2.0))
        ' BETA and ALPHA become the exponents between the corner pairs, and QX and AQXX are
        ' overwritten with the inductance coefficients.
        BETA = Log((BG - WQ) / G22) / Log(AR(1) / AR(2))
        ALPHA = Log(G22 / A1(2)) / Log(AR(2) / AR(3))
        QX(1) = ((AR(1) / AR(2)) ^ 4.0) * BETA / (4.0 - BETA)
        QX(2) = ((AR(1) / AR(2)) ^ 2.0) * BETA / (4.0 - BETA)
        QX(3) = ((AR(2) / AR(3)) ^ 3.0) * (ALPHA - 0.5) / (ALPHA + 2.5)
        QX(4) = AR(2) / AR(3) * (ALPHA + 0.5) / (ALPHA + 2.5)
        AQXX(3) = (((ALPHA - BETA) * (1.0 + QX(1)) * (1.0 - QX(4))) + (4.0 * QX(2)) + (QX(4) * (1.0 - (3.0 * QX(1))))) / (((BETA -
         ALPHA) * (1.0 + QX(1)) * (1.0 - QX(3))) + 4.0 - (QX(3) * (1.0 - (3.0 * QX(1)))))
        AQXX(2) = (((1.0 - QX(3)) * AQXX(3)) - QX(2) - QX(4)) / (1.0 + QX(1))
        AQXX(4) = (-AR(3) / AR(2)) * (QX(4) + (QX(3) * AQXX(3)))
        AQXX(5) = ((AR(2) / AR(3)) ^ 2.0) * AQXX(3) + AQXX(4)
        AQXX(1) = (BETA / (4.0 - BETA)) + (QX(2) * AQXX(2))
        AQXX(0) = (1.0 - (WQ / BG)) * (AQXX(1) + (((AR(1) / AR(2)) ^ 2.0) * AQXX(2)))
        ' Up to AR(1), LIND is BG with a quadratic rise. After that it is WQ plus a power law with
        ' exponent BETA, then WQ plus one with exponent ALPHA, and above AR(3) WQ plus a term
        ' falling as 1/√ω.
        If TMUE0F > AR(1) Then GoTo LP1215
        LIND = BG * (1.0 + (AQXX(0) * ((TMUE0F / AR(1)) ^ 2.0)))
        GoTo LP3000
LP1215:
        If TMUE0F > AR(2) Then GoTo LP1220
        LIND = WQ + (G22 * ((TMUE0F / AR(2)) ^ BETA) * (1.0 + (AQXX(1) *
         ((AR(1) / TMUE0F) ^ 2.0)) + (AQXX(2) * ((TMUE0F / AR(2)) ^ 2.0))))
        GoTo LP3000
LP1220:
        If TMUE0F > AR(3) Then GoTo LP1225
        LIND = WQ + (A1(2) * ((TMUE0F / AR(3)) ^ ALPHA) * (1.0 + (AQXX(3) *
         ((AR(2) / TMUE0F) ^ 2.0)) + (AQXX(4) * (TMUE0F / AR(3)))))
        GoTo LP3000
LP1225:
        LIND = WQ + Sqrt(TMUE0 / (2.0 * TMUE0F * KAPPA)) * (AQX(1) + AQX(2)) / (4.0 * (AQ3 ^ 2.0)) * (1.0 + (AQXX(5) * (AR(3) / TMUE0F)))
        GoTo LP3000
LP1200:
        R = 0.0
        LIND = WQ
'
LP3000:
        ' F below ZERO, F=0 included, zeroes ZW, BETA, EREFF, ALPHA and ADBMM, while R, LIND, CAP
        ' and GCOND are still returned.
        If F < ZERO Then GoTo LP4000
'
        ZCCOAX = toComplex(1.0, 0.0) - (toComplex(0.0, 1.0) * R / (TMUE0F * LIND))
        ZLCOAX = toComplex(1.0, 0.0) - (toComplex(0.0, 1.0) * GCOND / (TMUE0F * CAP))
        ZTRCOAX = TMUE0F * Sqrt(LIND * CAP) * modComplexFunctions.Sqrt(ZCCOAX * ZLCOAX)
        ZW = Sqrt(LIND / CAP) * modComplexFunctions.Sqrt(ZCCOAX / ZLCOAX)
'
        TC = TMUE0F * Sqrt(TMUE0 * EPS0)
'
        BETA = ZTRCOAX.Re
'
        EREFF = (BETA / TC) ^ 2.0
'
        ALPHA = -ZTRCOAX.Im
'
'
        ADBMM = ALPHA * 0.02 * Log10(Exp(1.0))
'
        GoTo LP8000
LP4000:
        ZW = 0.0
        BETA = 0.0
        EREFF = 0.0
        ALPHA = 0.0
        ADBMM = 0.0
LP8000:
        '
        Exit Sub
        '
        '**********************************************************************************
        '
    End Sub
    '*******************************************************************************************
    Sub CPWPAR_Error(ByVal IER As Integer, ByRef MechanismList1 As MechanismList)
        ' Any positive code first gets the generic text, and a known code then replaces it. IER=0
        ' leaves ErrorReport untouched.
        If IER > 0 Then MechanismList1.ErrorReport = "Error " + IER.ToString + " reported in CPWPAR"
        If IER = 50 Then MechanismList1.ErrorReport = "WARNING: FREQUENCY EXCEEDS QUASI-TEM LIMIT (ACCURACY DETERIORATES) F > (10*SQRT(MUE0*ER*E0)*(W+2*S))**(-1) "
        If IER = 51 Then MechanismList1.ErrorReport = "WARNING: SUBSTRATE THICKNESS TOO SMALL (ACCURACY MAY DETERIORATE) HS .lt. W + 2*S   "
        If IER = 52 Then MechanismList1.ErrorReport = "WARNING: FREQUENCY LOWER THAN UNDERFLOW"
        If IER = 101 Then MechanismList1.ErrorReport = "W .LE. UNDERFLOW"
        If IER = 102 Then MechanismList1.ErrorReport = "S .LE. UNDERFLOW"
        If IER = 103 Then MechanismList1.ErrorReport = "WG.LE. UNDERFLOW"
        If IER = 104 Then MechanismList1.ErrorReport = "T .LE. UNDERFLOW OR, IF KAPPA .GT.D20, T .LT. 0"
        If IER = 105 Then MechanismList1.ErrorReport = "KAPPA .LE. UNDERFLOW"
        If IER = 106 Then MechanismList1.ErrorReport = "ER .LT. 1"
        If IER = 107 Then MechanismList1.ErrorReport = "F .LT. 0"
        If IER = 108 Then MechanismList1.ErrorReport = "HS .LE. 0.012*W  (LOWER VALUES WOULD CAUSE OVERFLOW PROBLEMS)"
        If IER = 201 Then MechanismList1.ErrorReport = "WG .LE. W"
        If IER = 202 Then MechanismList1.ErrorReport = "T .GE. 4.5*W"
    End Sub
    '*********************************************************************************************'
    '
    '***************************************************************************************************
    Function ELINK(ByVal M As Double) As Double
        ' Approximates the complete first-kind integral of parameter M as P(M1) − Q(M1)·ln M1,
        ' with M1 = 1−M and quartic P and Q. At M=0 the CK coefficients sum to about 1.5708 (π/2).
        ' M=1 gives infinity, and M above 1 gives NaN.
        Dim CK() As Double = New Double(4) {}
        Dim CE() As Double = New Double(4) {}
        Dim M1 As Double
        Dim ELINKR, ELINER As Double
        CK(0) = 1.38629436112
        CK(1) = 0.09666344259
        CK(2) = 0.03590092383
        CK(3) = 0.03742563713
        CK(4) = 0.01451196212
        CE(0) = 0.5
        CE(1) = 0.12498593597
        CE(2) = 0.06880248576
        CE(3) = 0.03328355346
        CE(4) = 0.00441787012
        M1 = 1.0 - M
        ELINKR = CK(0) + CK(1) * M1 + CK(2) * M1 * M1 + CK(3) * M1 ^ 3 + CK(4) * M1 ^ 4
        ELINER = CE(0) + CE(1) * M1 + CE(2) * M1 * M1 + CE(3) * M1 ^ 3 + CE(4) * M1 ^ 4
        ELINK = ELINKR - ELINER * Log(M1)
    End Function
'******************************************************************************************
    Function ELINE(ByVal M As Double) As Double
' CALCULATES THE SECOND COMPLETE ELLIPTIC INTEGRAL
' IF M.NE.1   AS A POLYNOMIAL APPROXIMATION (ABRAMOWITZ)
'
        Dim CK() As Double = New Double(4) {}
        ' The second-kind form has a constant term fixed at 1 and no constant in the log factor.
        ' It gives about π/2 at M=0 and tends to 1 as M approaches 1.
        Dim CE() As Double = New Double(4) {}
        Dim M1 As Double
        Dim ELINEK, ELINEE As Double
        CK(1) = 0.44325141463
        CK(2) = 0.0626060122
        CK(3) = 0.04757383546
        CK(4) = 0.01736506451
        CE(1) = 0.2499836831
        CE(2) = 0.09200180037
        CE(3) = 0.04069697526
        CE(4) = 0.00526449639
        M1 = 1.0 - M
        ELINEK = 1.0 + CK(1) * M1 + CK(2) * M1 * M1 + CK(3) * M1 ^ 3 + CK(4) * M1 ^ 4
        ELINEE = CE(1) * M1 + CE(2) * M1 * M1 + CE(3) * M1 ^ 3 + CE(4) * M1 ^ 4
        ELINE = ELINEK - ELINEE * Log(M1)
    End Function
    ''' <summary>
    ''' Returns DC = μ0/(8π) = 5E-8 times a sum of GL terms. The strip span W1 is weighted 4/W1²,
    ''' the ground span W2 and spans across the slots 1/W2², and strip-to-ground spans −4/(W1·W2).
    ''' It feeds BG and G22 in CPWPAR.
    ''' </summary>
    Function LDC(ByVal W1 As Double, ByVal W2 As Double, ByVal T As Double, ByVal S As Double) As Double
        Dim DC1, DC3, DC As Double
        DC1 = PI
        DC = 0.0000004 * DC1 / (8 * DC1)
        '
        DC3 = ((4 / (W1 ^ 2)) * GL(W1, T)) +
        ((1 / (W2 ^ 2)) * (GL(W1 + 2 * S, T) + GL(W1 + 2 * W2 + 2 * S, T) + 2 * GL(W2, T) - 2 * GL(W1 + 2 * S + W2, T))) -
        ((4 / (W1 * W2)) * (GL(W1 + W2 + S, T) - GL(W1 + S, T) + GL(S, T) - GL(S + W2, T)))
        '
        LDC = ((DC3 * DC))
    End Function
    ''' <summary>
    ''' A closed form in logs and arctangents of X/T; both X and T must be non-zero for those
    ''' ratios.
    ''' </summary>
    Private Function GL(ByVal X As Double, ByVal T As Double) As Double
        Dim F1 As Double
        F1 = PI
        GL = (((T ^ 2) / 12) - (0.5 * X ^ 2)) * Log(1.0 + (X / T) ^ 2) +
        ((X ^ 4) / (12 * T ^ 2)) * Log(1.0 + (T / X) ^ 2) -
        (2 / 3 * X * T * (Atan(X / T) + ((X / T) ^ 2) * Atan(T / X)))
        '
    End Function
    ''' <summary>
    ''' ZG_In comes from a, b and the measured permittivity. ZG_Out starts at 50 and is changed only
    ''' by cases 1–3, so case 3 with a non-positive nominal dimension keeps 50.
    ''' </summary>
    Public Function CalculateRWGImpedanceTransform(
                        ByVal FGHz As Double,
                        ByVal a As Double,
                        ByVal b As Double,
                        ByRef S_In As ComplexMatrix,
                        Optional ByVal PortNumber As Integer = 0,
                        Optional ByVal EpsR_meas As Double = 0,
                        Optional ByVal EpsI_meas As Double = 0,
                        Optional ByVal ReferanceImpedance As Integer = -1,
                        Optional ByVal a_nominal As Double = -1,
                        Optional ByVal b_nominal As Double = -1) As ComplexMatrix

        ' PortNumber=1 , only preform impedance transform on Port1
        ' PortNumber=2 , only preform impedance transform on Port2
        ' PortNumber=0 , preform impedance transform on Port1 and Port2

        ' ReferanceImpedance = -1 ,- (or any other value not 1,2,3)- Transform Referance Impedance to 50 ohm
        ' ReferanceImpedance = 1 , Transform Referance Impedance to Free Space Wave Impedance
        ' ReferanceImpedance = 2 , Transform Referance Impedance to 2E
        ' ReferanceImpedance = 3 , Transform Referance Impedance to Nominal Dimension Waveguide  RWG

        Dim S_L As New ComplexMatrix(2, 2)
        Dim S_R As New ComplexMatrix(2, 2)
        Dim S_total As New ComplexMatrix(2, 2)

        Dim ETA0 As Double = 376.73031
        ' INPUT Waveguide Impedance (Equivelent Referance Impedance )
        Dim ZG_In As Complex
        ZG_In = CalculateRWGImpedance(FGHz, a, b, EpsR_meas, EpsI_meas, True)

        ' OUTPUT Waveguide Impedance
        Dim ZG_Out As New Complex(50, 0)
        Select Case ReferanceImpedance
            Case 1
                ZG_Out = ETA0 '377 ohm free space wave impedance
            Case 2
                ZG_Out = 2 * ETA0 ' 2*ETA0 Equivelent Referance Impedance 2E 
            Case 3
                If a_nominal > 0 And b_nominal > 0 Then
                    ZG_Out = CalculateRWGImpedance(FGHz, a_nominal, b_nominal, 0, 0, True)
                End If
            Case -1, 0

        End Select

        ' The two reciprocal ratios are passed to SParams_Impedance for the input-side and
        ' output-side steps.
        Dim Rho As New Complex(0, 0)
        Rho = ZG_In / ZG_Out
        Dim Rho_R As New Complex(0, 0)
        Rho_R = ZG_Out / ZG_In

        S_L = SParams_Impedance(Rho)
        S_R = SParams_Impedance(Rho_R)

        ' PortNumber −1 or 0 cascades S_L, S_In and S_R. The values 1 and 2 add one side only. Any
        ' other value returns the S_total created at the start.
        Select Case PortNumber
            Case -1, 0
                S_total = CascadeSParams(S_L, CascadeSParams(S_In, S_R))
            Case 1
                S_total = CascadeSParams(S_L, S_In)
            Case 2
                S_total = CascadeSParams(S_In, S_R)
        End Select

        Return S_total

    End Function
    Public Function CalculateRWGImpedance(ByVal FGHz As Double, ByVal a As Double, ByVal b As Double,
                                          Optional ByVal EpsR_meas As Double = 0,
                                          Optional ByVal EpsI_meas As Double = 0,
                                          Optional ByVal IsEps As Boolean = True) As Complex

        Dim ETA0 As Double = 376.73031
        ' Beta and k are 2π over the guide and free-space wavelengths. Z_10 = 4(b/a)(k/Beta)η0, so
        ' b/a=0.5 and k/Beta=1.25 give about 941.8 ohm.
        Dim Beta As Double = 2 * PI / LambdaG_Meters(a, FGHz)
        Dim k As Double = 2 * PI / Lambda0_Meters(FGHz)


        '

        Dim kc10 As Double = PI / a
        Dim a1 As Double = (k / Beta) * ETA0
        Dim Z_10 As Double = 4 * (b / a) * a1

        Dim Z_b As New Complex(Z_10, 0)

        ' The correction applies only when either part is non-zero. With IsEps, j·k·√ε has real
        ' part −k·Im√ε and imaginary part k·Re√ε; otherwise the pair is used directly.
        If EpsR_meas <> 0 Or EpsI_meas <> 0 Then
            Dim EpsComplex As New Complex(EpsR_meas, EpsI_meas)
            If IsEps Then
                Dim EpsComplexIn As New Complex(EpsR_meas, EpsI_meas)
                EpsComplex = k * toComplex(0, 1) * modComplexFunctions.Sqrt(EpsComplexIn)
            End If

            Dim Beta_sq As Double = EpsComplex.Re
            Dim alpha_sq As Double = EpsComplex.Im
            Dim alpha As Double

            ' Z_b is multiplied by 1+(1−j)·alpha, so alpha=0 leaves Z_10 unchanged. An alpha_sq of
            ' zero makes both divisions non-finite.
            Dim MOD_alpha10_On_Beta As Double = (a + 2 * b) / a * kc10 * kc10 / (alpha_sq * alpha_sq)
            alpha = Beta_sq / alpha_sq * (1 - MOD_alpha10_On_Beta) / (1 + MOD_alpha10_On_Beta)

            Z_b = Z_b * (1 + toComplex(1, -1) * (alpha))
        End If
        Return Z_b
    End Function
    Public Function SmoothRWGAlpha(ByVal a As Double, ByVal b As Double, ByRef Eps_meas As RealMatrix, ByRef Eps_total As RealMatrix, UseMeasBeta As Boolean) As RealMatrix

        ' Column 1 is frequency in GHz, and columns 2–3 are the permittivity parts. Each measured
        ' row stores Re(j·k·√ε) and the factor (2b·kc10²+a·k²)/(β√f), where β is the guide value
        ' or, with UseMeasBeta, Im(j·k·√ε).
        Dim Alpha_ave_out_vec, BETA_TM10_AVE_vec As New RealMatrix(Eps_meas.NRows, 1, "")
        ' Calculate AVE  Alpha_ave_out and BETA_TM10_AVE_vec Vectors
        For r As Integer = 1 To Eps_meas.NRows
            Dim FGHz As Double = Eps_meas.Element(r, 1)
            Dim Beta As Double = 2 * PI / LambdaG_Meters(a, FGHz)
            Dim k As Double = 2 * PI / Lambda0_Meters(FGHz)
            Dim kc10 As Double = PI / a
            Dim EpsComplexIn As New Complex(Eps_meas.Element(r, 2), Eps_meas.Element(r, 3))
            Dim EpsComplex As Complex = k * toComplex(0, 1) * modComplexFunctions.Sqrt(EpsComplexIn)
            Alpha_ave_out_vec.Element(r, 1) = EpsComplex.Re
            Dim beta_med As Double = EpsComplex.Im
            Dim beta_tot As Double = Beta
            If UseMeasBeta Then
                beta_tot = beta_med
            End If
            BETA_TM10_AVE_vec.Element(r, 1) = (2 * b * kc10 * kc10 + a * k * k) / (beta_tot * Sqrt(FGHz))
        Next r

        ' The output copies the frequency column and puts Im(j·k·√ε) in column 3. Each row gets
        ' the factor (a·β²+(2b+a)·kc10²)/(β√f), with β chosen as above.
        Dim EpsTotal_Output As New RealMatrix(Eps_total.NRows, 3, ".complex")
        Dim EpsTotal_Output_vec As New RealMatrix(Eps_total.NRows, 1, "")
        EpsTotal_Output.Vector(1) = Eps_total.Vector(1)
        For r As Integer = 1 To Eps_total.NRows
            Dim FGHz As Double = Eps_total.Element(r, 1)
            Dim Beta As Double = 2 * PI / LambdaG_Meters(a, FGHz)
            Dim k As Double = 2 * PI / Lambda0_Meters(FGHz)
            Dim kc10 As Double = PI / a
            Dim EpsComplexIn As New Complex(Eps_total.Element(r, 2), Eps_total.Element(r, 3))
            Dim EpsComplex As Complex = k * toComplex(0, 1) * modComplexFunctions.Sqrt(EpsComplexIn)
            Dim Alpha_tm10_tot As Double = EpsComplex.Im
            Dim Beta_med As Double = Beta
            If UseMeasBeta Then
                Beta_med = Alpha_tm10_tot
            End If
            EpsTotal_Output_vec.Element(r, 1) = (a * Beta_med * Beta_med + (2 * b + a) * kc10 * kc10) / (Beta_med * Sqrt(FGHz))
            EpsTotal_Output.Element(r, 3) = Alpha_tm10_tot
        Next r

        Dim LS_Coefficients As New ComplexMatrix(1, 1)
        ' LinearFit fills the 1×1 coefficient from the measured vectors. Scaling the Eps_total
        ' factors by it gives the values written to column 2.
        Call LinearFit(LS_Coefficients, Alpha_ave_out_vec, BETA_TM10_AVE_vec)

        Dim EpsTotal_Smooth_vec As New ComplexMatrix(Eps_total.NRows, 1)
        EpsTotal_Smooth_vec = CType(EpsTotal_Output_vec, ComplexMatrix) * LS_Coefficients
        For r As Integer = 1 To Eps_total.NRows
            EpsTotal_Output.Element(r, 2) = EpsTotal_Smooth_vec.Element(r, 1).Re
        Next r

        Return EpsTotal_Output

    End Function
End Module
