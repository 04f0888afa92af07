Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Agilent.SA.Vsa
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports Complex_Number_Class.modComplexFunctions
Imports Agilent.SA.Vsa.VsaException
Imports CustomFormControls.ModelModule

Partial Public Module PostProcessorModule

#Region " Post_EpsilonRfomCPW_Telvidor "

    Partial Public Class Post_EpsilonRfomCPW_Telvidor
        Implements System.ICloneable

        ' Convert from de-embedded CPW measurement to substrate epsilon.

        ''' <summary>
        ''' Inputs are read by position: 0 to 4 are W, S, WG, t0 and KAPPA, and 5 is a table
        ''' with Re and Im of the effective permittivity in columns 2 and 3. The output columns
        ''' are frequency, ER, and then TANDE or the imaginary permittivity.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' Note: MultipleModelInput() is used for calculating multipole output for all except S-parameter and Time data.

            Dim W As Double = MechValues(0).MechanismValue(MechanismList1)
            ' width.
            Dim S As Double = MechValues(1).MechanismValue(MechanismList1)
            ' spacing.
            Dim t0 As Double = MechValues(3).MechanismValue(MechanismList1)
            ' Metal thickness.
            Dim WG As Double = MechValues(2).MechanismValue(MechanismList1)
            ' Width of the ground plane.
            Dim KAPPA As Double = MechValues(4).MechanismValue(MechanismList1)
            ' Conductivity of metal.
            Dim AllSubstrateMaterialParameters As Complex_Number_Class.RealMatrix = MechValues(5).getSParams(MechanismList1)
            ' Effective dielecric constant.
            Dim Results As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Results.Vector(1) = MechanismList1.FrequencyList
            Dim EReff As Double
            Dim EReffIm As Double
            Dim TANDE As Double
            Dim ER As Double
            Dim ADDLOSS = 1.1 * 10 ^ 2
            Dim IER As Integer
            Dim R As Double
            Dim LIND As Double
            Dim CAP As Double
            Dim GCOND As Double
            Dim EREFF1 As Double
            Dim BETA As Double
            Dim ALPHA As Double
            Dim ADBMM As Double
            Dim ZW As Complex_Number_Class.Complex
            Dim GAM1 As Complex_Number_Class.Complex
            Dim f1 As Double
            Dim f As Double

            ' With the wrong column count, only the frequency column is filled.
            If AllSubstrateMaterialParameters.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielectric constant does not have three columns."
                Return ToArray(Results)
            End If

            ' Table rows are read by the frequency index, with no interpolation. The
            ' permittivity table must therefore have at least as many rows, in the same order.
            For FrequencyCount As Integer = 1 To MechanismList1.FrequencyList.NRows
                f1 = MechanismList1.FrequencyList.Element(FrequencyCount, 1)
                EReff = AllSubstrateMaterialParameters.Element(FrequencyCount, 2)
                EReffIm = AllSubstrateMaterialParameters.Element(FrequencyCount, 3)
                ' Frequency values are multiplied by 1E9, so the list must be in GHz; INVH93
                ' takes hertz.
                f = f1 * 10 ^ 9
                ' Passed as HS. A value above 1.0E+20 gives an infinitely thick substrate and
                ' passes checks 108 and 51.
                ADDLOSS = 1.1 * 10 ^ 20
                IER = 0
                ZW = 0.0#
                ' ER is ByRef and is checked against 1 before INVH93 overwrites it, so the
                ' seed must be at least 1. ER and TANDE are reset every point, or the previous
                ' point's results would come back in as inputs.
                ER = 1.01
                TANDE = 0.01
                ' The propagation constant is j·2πf/c·sqrt(EReff + j·EReffIm). At 10 GHz with
                ' EReff = 6.5 and no loss, this gives about 209.6·2.55 ≈ 534 rad/m. A negative
                ' EReffIm gives a positive real part (attenuation).
                GAM1 = toComplex(0, 1) * 2 * System.Math.PI * f / 299792458.0 * Complex_Number_Class.modComplexFunctions.Sqrt(New Complex_Number_Class.Complex(EReff, EReffIm))
                ' With W exactly zero, INVH93 is not called, IER stays 0 and the seed values
                ' are written for this point.
                If W <> 0 Then
                    ' Geometry and KAPPA go in unscaled, so the inputs must already be in
                    ' metres and siemens per metre.
                    Call INVH93(W, S, t0, WG, ADDLOSS, ER, KAPPA, TANDE, f, IER, R, LIND, CAP, GCOND, EREFF1, BETA, ALPHA, ADBMM, ZW, GAM1)
                End If
                ' IER from 1 to 100 is a warning and the results are still computed. Above
                ' 100, INVH93 returned early and the seeds 1.01 and 0.01 are what gets written
                ' below.
                If IER > 0 Then
                    Call CPWPAR_Error(IER, MechanismList1)
                End If
                ' Check that the substrate epsilon has to be normalized
                If myPullDownSelection1 = 1 Then
                    ' Selection 1 writes ER and TANDE, and leaves rows with zero EReff
                    ' unwritten. Any other selection writes −TANDE·ER in column 3; for ER =
                    ' 11.7 and TANDE = 0.002 that is −0.0234.
                    If EReff <> 0 Then
                        Results.Element(FrequencyCount, 2) = ER
                        Results.Element(FrequencyCount, 3) = TANDE
                    End If
                Else
                    Results.Element(FrequencyCount, 2) = ER
                    Results.Element(FrequencyCount, 3) = -TANDE * ER
                End If
            Next FrequencyCount

            Return ToArray(Results)
        End Function
        ''' <summary>
        ''' Computes the series R and LIND from geometry and conductivity, then turns the shunt
        ''' admittance implied by GAM1 into ER and TANDE. ZW, BETA, EREFF, ALPHA and ADBMM are
        ''' assigned only on the zero-frequency path.
        ''' </summary>
        Private Sub INVH93( _
      ByVal W As Double, _
      ByVal S As Double, _
      ByVal T As Double, _
      ByVal WG As Double, _
      ByVal HS As Double, _
      ByRef ER As Double, _
      ByVal KAPPA As Double, _
      ByRef TANDE As Double, _
      ByVal F As Double, _
      ByRef IER As Integer, _
      ByRef R As Double, _
      ByRef LIND As Double, _
      ByRef CAP As Double, _
      ByRef GCOND As Double, _
      ByRef EREFF As Double, _
      ByRef BETA As Double, _
      ByRef ALPHA As Double, _
      ByRef ADBMM As Double, _
      ByRef ZW As Complex_Number_Class.Complex, _
      ByRef GAM1 As Complex_Number_Class.Complex)
            'ROUTINE INVH93 ,VERSION 11.12.94 ,HEINRICH EPSILON CPW MODEL
            '
            ' All Distances in meters:
            '       W,S,T   is the cross sectional CPW geometry
            '       WG      is the width of ground plane
            '       HS      is the substrate thickness
            ' Dielectric constant of the substrate:
            '       ER      relative dielectric constant
            '       TANDE   loss tangent
            ' Conductor
            '       KAPPA   conductivity in [Siemens/m]
            ' Frequency:
            '       F       in Hertz
            '       GAM1    propagation constant of the line
            ' Output
            '       ER, TANDE            computed from GAM1
            '       R, LIND, CAP, GCOND  line parameters per unit length
            '       IER     is an error code:
            '                101 <= W =< 0
            '                102 <= S =< 0
            '                103 <= WG =< 0
            '                104 <= T =< 0 if KAPPA SMALLER THEN DB NUMBER
            '                105 <= KAPPA =< 0
            '                106 <=ER<1
            '                107 <= F<0
            '                108 <= HS =< 0.012 * W
            '                201 <= WG =< W
            '                202 <= T >= 4.5 * W
            '                 1   <= IER <= 100  warning
            '                50 FREQUENCY TOO HIGH FOR W+2*S
            '                51 HS TOO THIN FOR THIS W AND S ==> CONDUCTOR BACK SIDE PROBLEM
            '                 52 F NOT SET ==> GCOND WILL BE WRONG
            Dim W1, s22 As Double
            Dim PI As Double = Math.PI
            Dim OMEMAX, STRO0, STRO1, den, STRO0Q, STRO1Q, STRO2Q, DENQ, ELL0, EL11, ELL2, ELLT, ELL2S, ELL1, ELLD As Double
            Dim SIG1(6) As Double
            Dim TT, rr, fi, btz, betg, L0, L1, CGG1, CGR1, CGR2, CG4, CG3, LINDIC, TS1, a4, a5, TS2, TG01, TG1, TG5, TG6, TG03, TG02, TG4, TG2, ALFA0, ALFA1 As Double
            Dim V2(4) As Double
            Dim V1(4) As Double
            Dim X1(2) As Double
            Dim X2(2) As Double
            Dim DD, DD2, LINDIC1, LINDIC2, LINDTR As Double
            Dim SK(4) As Double
            Dim ALFL0, ALFL1 As Double
            Dim XW(2) As Double
            Dim PP(5) As Double
            Dim PERFECT As Boolean
            Dim MINI As Double = 1.0E-60
            Dim EPS As Double = 0.0000000000000001 'C (10 E-16)
            Dim EPS0 As Double = 8.85418E-12
            ' ABC is the vacuum permeability, 4π·1E-7 H/m.
            Dim ABC As Double = 4.0E-7 * PI
            Dim OME As Double = 2 * PI * F
            ' Later checks overwrite earlier ones, so only the last failing rule's code is
            ' reported. For example, W and S both zero report 102.
            IER = 0
            If W <= MINI Then IER = 101
            If S <= MINI Then IER = 102
            If WG <= MINI Then IER = 103
            ' Conductivity above 1.0E+20 counts as a perfect conductor. Thickness may then be
            ' zero, R becomes 0 and LIND is only TG01.
            PERFECT = KAPPA > 1.0E+20
            If PERFECT Then
                If T < 0 Then IER = 104
            Else
                If T <= MINI Then IER = 104
            End If
            If KAPPA <= MINI Then IER = 105
            If ER < 1.0 Then IER = 106
            If F < 0 Then IER = 107
            If HS < 0.012 * W Or HS <= MINI Then IER = 108
            ' Any code above 100 skips everything below. ER, TANDE and all other ByRef outputs
            ' then keep the values the caller passed in.
            If IER <= 100 Then
                If WG <= W Then IER = 201
                If T >= 4.5 * W Then IER = 202
                ' Warnings 50, 51 and 52 are set after this test and let the computation run.
                ' They overwrite one another, so 52 wins over 51 and 51 over 50.
                If IER <= 100 Then
                    ' OMEMAX is the angular frequency at which W + 2·S is one tenth of a
                    ' wavelength in a medium of ER. ER here is the value passed in (the
                    ' caller's seed 1.01), not the extracted one. With ER = 1.01 and W + 2·S =
                    ' 100 µm, the limit is about 1.87E12 rad/s (about 298 GHz).
                    OMEMAX = 0.2 * PI / (Math.Sqrt(ABC * EPS0 * ER) * (W + 2 * S))
                    If OME > OMEMAX Then IER = 50
                    If HS < W + 2 * S Then IER = 51
                    If F < MINI Then IER = 52
                    W1 = 0.5 * W
                    s22 = W1 + S
                    STRO0 = W / (W + 2 * S)
                    STRO1 = W / (W + 2 * S) * Math.Sqrt((1 - ((W + 2 * S) / (W + 2 * S + 2 * WG)) ^ 2) / (1 - (W / (W + 2 * S + 2 * WG)) ^ 2))
                    ' This is STRO1 with the ground width replaced by 1.5·W, since W + 2·S +
                    ' 2·1.5·W = 4·W + 2·S. It pairs with the LDC call below that also uses
                    ' 1.5·W.
                    Dim STRO2 As Double = W / (W + 2 * S) * Math.Sqrt((1 - ((W + 2 * S) / (4 * W + 2 * S)) ^ 2) / (1 - (W / (4 * W + 2 * S)) ^ 2))
                    STRO0Q = STRO0 * STRO0
                    STRO1Q = STRO1 * STRO1
                    STRO2Q = STRO2 * STRO2
                    ' ELINK and ELINE are given squared moduli. Each ratio pairs an argument m
                    ' with its complement 1 − m.
                    EL11 = ModelModule.ELINK(STRO1Q) / ModelModule.ELINK(1 - STRO1Q)
                    ELL2 = ModelModule.ELINK(STRO2Q) / ModelModule.ELINK(1 - STRO2Q)
                    ELL1 = ModelModule.ELINK(1 - STRO0Q)
                    ELL2S = ModelModule.ELINE(1 - STRO0Q)
                    'Compute thickness corrections
                    If HS > 1.0E+20 Then
                        TS1 = 0
                        a4 = 0
                        a5 = 0
                        TS2 = 0
                    Else
                        betg = 0.5 * PI * s22 / HS
                        ' Guards the limit where betg tends to zero. There den becomes 0/0,
                        ' and the divisions by Tanh(betg) and Sinh(betg)^2 blow up.
                        If betg * betg < EPS Then
                            TS1 = 0
                            a4 = 0
                            a5 = 0
                            TS2 = 0
                        Else
                            btz = 0.5 * PI * W1 / HS
                            den = Math.Tanh(btz) / Math.Tanh(betg)
                            DENQ = den * den
                            ELLT = ModelModule.ELINK(DENQ) / ModelModule.ELINK(1 - DENQ)
                            ELL0 = ModelModule.ELINK(STRO0Q) / ModelModule.ELINK(1 - STRO0Q)
                            ELLD = ModelModule.ELINK(1 - DENQ)
                            TS1 = 0.5 * (ELLT - ELL0)
                            L0 = 1.0 / (STRO0 * (1.0 - STRO0Q) * ELL1 ^ 2)
                            L1 = 1.0 / (den * (1.0 - DENQ) * ELLD ^ 2)
                            a4 = 0.25 * PI / s22 * (betg * L1 / (Math.Cosh(btz) ^ 2 * Math.Tanh(betg)) - L0)
                            a5 = 0.25 * PI / s22 * (betg * L1 * Math.Tanh(btz) / Math.Sinh(betg) ^ 2 - W1 / s22 * L0)
                            TS2 = 0.25 * PI / HS * L1 * (btz / (Math.Cosh(btz) ^ 2 * Math.Tanh(betg)) - betg * Math.Tanh(btz) / Math.Sinh(betg) ^ 2)
                        End If
                    End If
                    ' This branch is reachable only for a perfect conductor, since otherwise T
                    ' <= MINI has already failed with 104. CG3 and CG4 are unused on that
                    ' path.
                    If T < MINI Then
                        LINDIC = EL11
                        CGR1 = LINDIC + TS1
                        CGG1 = CGR1
                        CGR2 = CGR1 + ELL2 - EL11
                        CG3 = 1.0E+30
                        CG4 = 1.0E+30
                    Else
                        ' fi equals S / (W + S), because s22 − W1 = S and s22 + W1 = W + S.
                        ' For W = 10 µm and S = 5 µm, fi = 1/3.
                        fi = (s22 - W1) / (s22 + W1)
                        rr = 0.5 * S
                        Dim C12 As Double = 0.5 * T
                        SIG1(0) = 0.5 * s22 / (W1 * ELL1 ^ 2)
                        SIG1(1) = 1.0 + Math.Log(8 * PI * W1 / (W1 + s22)) + W1 / (W1 + s22) * Math.Log(s22 / W1)
                        SIG1(2) = SIG1(1) - 2 * W1 / s22 * ELL1 ^ 2
                        SIG1(3) = 2 * s22 ^ 2 / (W1 * (W1 + s22)) * ELL2S / ELL1
                        SIG1(4) = fi * (Math.Log(8 * PI * W1 / (W1 + s22)) + W1 / s22)
                        SIG1(5) = fi * Math.Log(3.0)
                        SIG1(6) = fi * Math.Log(24 * PI * s22 * (W1 + s22) / (s22 - W1) ^ 2) - s22 / (W1 + s22) * Math.Log(s22 / W1)
                        ' TT is half the thickness over the slot width. The thin-conductor
                        ' branch holds while C12 <= rr, that is T <= S.
                        TT = C12 / S
                        If C12 <= rr Then
                            LINDIC = EL11 + SIG1(0) * (TT * (SIG1(1) - Math.Log(2 * TT)) + TT ^ 2 * (1 - 1.5 * SIG1(2) + SIG1(2) * Math.Log(2 * TT)))
                        Else
                            LINDIC = EL11 + SIG1(0) / 8 * (SIG1(2) + 2) + TT
                        End If
                        CGR1 = LINDIC + TS1
                        Dim TFULL As Double = T
                        TT = TFULL / S
                        ' This test compares the full thickness with S/2. The thin/thick
                        ' switch for CGG1 is therefore at T <= S/2, not T <= S as for LINDIC.
                        If TFULL <= rr Then
                            CGG1 = EL11 + SIG1(0) * (TT * (SIG1(1) - Math.Log(2 * TT)) + TT ^ 2 * (1 - 1.5 * SIG1(2) + SIG1(2) * Math.Log(2 * TT)))
                        Else
                            CGG1 = EL11 + SIG1(0) / 8 * (SIG1(2) + 2) + TT
                        End If
                        CGR2 = CGR1 + ELL2 - EL11
                        TT = C12 / S
                        If C12 <= rr Then
                            CG3 = SIG1(0) / S * (1 / (s22 + W1) * (PI * s22 + s22 * Math.Log(8 * PI * W1 / (W1 + s22)) - (s22 - W1) * Math.Log(fi) - s22 * Math.Log(2 * TT)) + TT * (SIG1(1) * SIG1(3) - SIG1(2) - s22 / W1 * SIG1(4) + SIG1(5) + (-SIG1(3) + SIG1(2) + s22 / W1 - 1 - SIG1(5)) * Math.Log(2 * TT)) + TT ^ 2 * (SIG1(3) * (1 - 1.5 * SIG1(1)) + 1.5 * SIG1(1) - 2 * SIG1(2) + 1 + 1.5 * s22 / W1 * SIG1(4) - s22 / W1 * fi + (2 * SIG1(2) + SIG1(1) * (SIG1(3) - 1) - s22 / W1 * SIG1(4)) * Math.Log(2 * TT)))
                            CG4 = SIG1(0) / S * (1 / (s22 + W1) * (PI * W1 + W1 * Math.Log(8 * PI * s22 / (s22 - W1)) + s22 * Math.Log(fi) - W1 * Math.Log(2 * TT)) + TT * (W1 / s22 * SIG1(1) * SIG1(3) + (1 - W1 / s22) * SIG1(1) - SIG1(2) - SIG1(4) - SIG1(5) + (-W1 / s22 * SIG1(3) + SIG1(2) + W1 / s22 - 1 + SIG1(5)) * Math.Log(2 * TT)) + TT ^ 2 * (W1 / s22 * SIG1(3) * (1 - 1.5 * SIG1(1)) + 1.5 * W1 / s22 * SIG1(1) - 2 * SIG1(2) + 2 - W1 / s22 + 1.5 * SIG1(4) - fi + (2 * SIG1(2) + W1 / s22 * SIG1(1) * (SIG1(3) - 1) - SIG1(4)) * Math.Log(2 * TT)))
                        Else
                            CG3 = 0.5 / S + TT / S + SIG1(0) / S * (PI * s22 / (W1 + s22) + 0.5 * SIG1(6) + 0.125 * (-SIG1(1) + SIG1(3) * (SIG1(1) + 2) - s22 / W1 * SIG1(4) - 2 * (W1 ^ 2 + s22 ^ 2) / (W1 * (W1 + s22))))
                            CG4 = 0.5 / S + TT / S + SIG1(0) / S * (PI * W1 / (W1 + s22) - 0.5 * SIG1(6) + 0.125 * (-W1 / s22 * SIG1(1) + W1 / s22 * SIG1(3) * (SIG1(1) + 2) - SIG1(4) - 2 * (W1 ^ 2 + s22 ^ 2) / (s22 * (W1 + s22))))
                        End If
                        ' Both edge terms are scaled by 1 − 0.1·(W1/s22)^2; for example,
                        ' W1/s22 = 0.5 gives 0.975.
                        CG3 = (CG3 + a4) * (1 - 0.1 * (W1 / s22) ^ 2)
                        CG4 = (CG4 + a5 + TS2) * (1 - 0.1 * (W1 / s22) ^ 2)
                    End If
                    TG01 = 0.25 * ABC / CGR1
                    TG1 = 0.25 * ABC * (1 / CGR1 - 1 / LINDIC)
                    If PERFECT Then
                        R = 0
                        LIND = TG01
                    Else
                        ' These are the corner frequencies in rad/s for the centre strip (X1)
                        ' and the grounds (X2). For KAPPA = 4.1E7 S/m, T = 1 µm and W = 10 µm,
                        ' X1(1) ≈ 1.55E10 rad/s (about 2.5 GHz) and X1(2) ≈ 1.88E11 rad/s
                        ' (about 30 GHz). X1(2)/X1(1) = (W+T)²/(W·T) is always at least 4.
                        X1(1) = 8 / (ABC * KAPPA * T * W)
                        X1(2) = 8 * ((W + T) / (W * T)) ^ 2 / (ABC * KAPPA)
                        X2(1) = 2 / (ABC * KAPPA * T * WG)
                        X2(2) = 2 * ((2 * WG + T) / (WG * T)) ^ 2 / (ABC * KAPPA)
                        ' This is the DC resistance per metre of the centre strip. TG02 is
                        ' half of one ground's value, because the two grounds are in parallel.
                        TG03 = 1 / (KAPPA * W * T)
                        TG4 = Math.Sqrt(X1(2) * ABC / (2 * KAPPA)) * CG3 / (4 * CGR1 ^ 2)
                        ' ALFA0 satisfies TG03 = TG4·(X1(1)/X1(2))^ALFA0. The middle power law
                        ' therefore runs from the DC strip resistance at X1(1) to the
                        ' high-frequency term at X1(2).
                        ALFA0 = Math.Log(TG03 / TG4) / Math.Log(X1(1) / X1(2))
                        TG02 = 0.5 / (KAPPA * WG * T)
                        TG2 = Math.Sqrt(X2(2) * ABC / (2 * KAPPA)) * CG4 / (4 * CGR1 ^ 2)
                        ALFA1 = Math.Log(TG02 / TG2) / Math.Log(X2(1) / X2(2))
                        DD = (X1(1) / X1(2)) ^ 2
                        ' V2(1) = V2(2) + DD·V2(3) and V2(2)·DD + V2(3) = V2(4) make TG5
                        ' continuous at X1(1) and X1(2). V1 does the same for TG6 at X2(1) and
                        ' X2(2). Changing one coefficient without the others opens a step in
                        ' R.
                        V2(4) = (DD * ALFA0 + 0.25 * (0.5 - ALFA0) * (4 - ALFA0 * (1 - DD ^ 2))) / (4 - ALFA0 - 0.25 * (0.5 - ALFA0) * (4 - ALFA0 * (1 - DD ^ 2)))
                        V2(3) = 0.25 * (0.5 - ALFA0) * (1 + V2(4))
                        V2(2) = (V2(4) - V2(3)) / DD
                        V2(1) = V2(2) + DD * V2(3)

                        DD2 = (X2(1) / X2(2)) ^ 2
                        V1(4) = (DD2 * ALFA1 + 0.25 * (0.5 - ALFA1) * (4 - ALFA1 * (1 - DD2 ^ 2))) / (4 - ALFA1 - 0.25 * (0.5 - ALFA1) * (4 - ALFA1 * (1 - DD2 ^ 2)))
                        V1(3) = 0.25 * (0.5 - ALFA1) * (1 + V1(4))
                        V1(2) = (V1(4) - V1(3)) / DD2
                        V1(1) = V1(2) + DD2 * V1(3)

                        If OME <= X1(1) Then
                            TG5 = TG03 * (1 + V2(1) * (OME / X1(1)) ^ 2)
                        ElseIf OME <= X1(2) Then
                            TG5 = TG4 * (OME / X1(2)) ^ ALFA0 * (1 + V2(2) * (X1(1) / OME) ^ 2 + V2(3) * (OME / X1(2)) ^ 2)
                        Else
                            TG5 = Math.Sqrt(OME * ABC / (2 * KAPPA)) * CG3 / (4 * CGR1 ^ 2) * (1 + V2(4) * (X1(2) / OME) ^ 2)
                        End If

                        If OME <= X2(1) Then
                            TG6 = TG02 * (1 + V1(1) * (OME / X2(1)) ^ 2)
                        ElseIf OME <= X2(2) Then
                            TG6 = TG2 * (OME / X2(2)) ^ ALFA1 * (1 + V1(2) * (X2(1) / OME) ^ 2 + V1(3) * (OME / X2(2)) ^ 2)
                        Else
                            TG6 = Math.Sqrt(OME * ABC / (2 * KAPPA)) * CG4 / (4 * CGR1 ^ 2) * (1 + V1(4) * (X2(2) / OME) ^ 2)
                        End If
                        R = TG5 + TG6
                        ' These are the inductance corner frequencies in rad/s. XW(0) < XW(1)
                        ' needs WG > W, and XW(1) < XW(2) needs T < 4.5·W. Checks 201 and 202
                        ' are exactly these limits, so they keep the LIND branches in order.
                        XW(0) = 4 / (ABC * KAPPA * T * WG)
                        XW(1) = 4 / (ABC * KAPPA * T * W)
                        XW(2) = 18 / (ABC * KAPPA * T ^ 2)
                        LINDIC1 = ModelModule.LDC(W, WG, T, S) + TG1
                        LINDIC2 = ModelModule.LDC(W, 1.5 * W, T, S) + TG1 - ABC / (4 * CGR2)
                        LINDTR = Math.Sqrt(ABC / (2 * XW(2) * KAPPA)) * (CG3 + CG4) / (4 * CGR1 ^ 2)
                        ALFL0 = Math.Log((LINDIC1 - TG01) / LINDIC2) / Math.Log(XW(0) / XW(1))
                        ALFL1 = Math.Log(LINDIC2 / LINDTR) / Math.Log(XW(1) / XW(2))
                        SK(1) = (XW(0) / XW(1)) ^ 4 * ALFL0 / (4 - ALFL0)
                        SK(2) = (XW(0) / XW(1)) ^ 2 * ALFL0 / (4 - ALFL0)
                        SK(3) = (XW(1) / XW(2)) ^ 3 * (ALFL1 - 0.5) / (ALFL1 + 2.5)
                        SK(4) = XW(1) / XW(2) * (ALFL1 + 0.5) / (ALFL1 + 2.5)
                        PP(3) = ((ALFL1 - ALFL0) * (1 + SK(1)) * (1 - SK(4)) + 4 * SK(2) + SK(4) * (1 - 3 * SK(1))) / ((ALFL0 - ALFL1) * (1 + SK(1)) * (1 - SK(3)) + 4 - SK(3) * (1 - 3 * SK(1)))
                        PP(2) = ((1 - SK(3)) * PP(3) - SK(2) - SK(4)) / (1 + SK(1))
                        PP(4) = -XW(2) / XW(1) * (SK(4) + SK(3) * PP(3))
                        PP(5) = (XW(1) / XW(2)) ^ 2 * PP(3) + PP(4)
                        PP(1) = ALFL0 / (4 - ALFL0) + SK(2) * PP(2)
                        PP(0) = (1 - TG01 / LINDIC1) * (PP(1) + (XW(0) / XW(1)) ^ 2 * PP(2))
                        ' The PP coefficients make LIND continuous at XW(0), XW(1) and XW(2).
                        ' ALFL0 and ALFL1 make the power laws meet LINDIC1 − TG01, LINDIC2 and
                        ' LINDTR at the corners.
                        If OME <= XW(0) Then
                            LIND = LINDIC1 * (1 + PP(0) * (OME / XW(0)) ^ 2)
                        ElseIf OME <= XW(1) Then
                            LIND = TG01 + LINDIC2 * (OME / XW(1)) ^ ALFL0 * (1 + PP(1) * (XW(0) / OME) ^ 2 + PP(2) * (OME / XW(1)) ^ 2)
                        ElseIf OME <= XW(2) Then
                            LIND = TG01 + LINDTR * (OME / XW(2)) ^ ALFL1 * (1 + PP(3) * (XW(1) / OME) ^ 2 + PP(4) * (OME / XW(2)))
                        Else
                            LIND = TG01 + Math.Sqrt(ABC / (2 * OME * KAPPA)) * (CG4 + CG3) / (4 * CGR1 ^ 2) * (1 + PP(5) * (XW(2) / OME))
                        End If
                    End If
                    ' Zero frequency ends here, before the divisions by OME, with IER already
                    ' 52. GCOND and CAP keep their incoming values.
                    If F < MINI Then
                        ZW = 0.0#
                        BETA = 0
                        EREFF = 0
                        ALPHA = 0
                        ADBMM = 0
                        ER = 0
                        TANDE = 0
                        Exit Sub
                    End If
                    ' GAM1 squared equals (R + jωL)(G + jωC). Dividing it by the series
                    ' impedance R + jω·LIND leaves the shunt admittance G + jωC, so its real
                    ' part is the conductance per metre.
                    GCOND = (GAM1 * GAM1 / (toComplex(0, 1) * OME * LIND + R)).Re
                    ' This is the same admittance divided by OME, so its imaginary part is the
                    ' capacitance per metre. OME is nonzero here because F below MINI has
                    ' already exited.
                    CAP = (GAM1 * GAM1 / ((toComplex(0, 1) * OME * LIND + R) * OME)).Im
                    Dim ELLN As Double = EL11 + 2 * TS1
                    ' Inverts CAP = 2·EPS0·(CGG1 + ER·ELLN), where only the ELLN term scales
                    ' with ER. For example, CGG1 = 1, ELLN = 1 and CAP = 26·EPS0 give ER = 12.
                    ER = (CAP - 2 * EPS0 * CGG1) / (2 * EPS0 * ELLN)
                    ' Uses the ER just computed, so it must stay after the previous line. The
                    ' denominator is only the substrate share of OME·CAP.
                    TANDE = GCOND / (2 * OME * EPS0 * ER * ELLN)
                End If
            End If
        End Sub

    End Class

    <Serializable()> Public Class Post_TanD_From_Epsilon
        Implements System.ICloneable

        ''' <summary>
        ''' −1 means no selection has been made yet.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        ' The integer specifies which selection was made.
        Private myTextBoxContents As String = ""
        ' Text box contens.
        Public Function Clone() As Object Implements ICloneable.Clone
            ' This returns the representation (specifically, the inner workings) of 
            '  the mechanism, used for creating lists of mechanisms.

            ' All fields are value types or immutable strings, so a shallow copy is a full copy.
            Return Me.MemberwiseClone()

        End Function 'Clone

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Input 0 supplies the frequency list.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
                ' If the tool initially assigns the frequency list, one of the inputs should be returned
                '  here.  For example, the "setFrequencyList" tool returns "0" since the frequency list is
                '  initilly set by the frequency list in the "setFrequencyList" tool.
            End Get
        End Property

        ''' <summary>
        ''' −1 means that no input supplies a time list.
        ''' </summary>
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
                ' If the tool initially assigns the time list, one of the inputs should be returned
                '  here.  For example, the "setFrequencyList" tool returns "0" since the time list is
                '  initilly set by the time list in the "setFrequencyList" tool.
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
                ' The "getMultipleMeasurements" property returns the names of multiple measurements
                '  seperated by ";"s.  For example, the "de-embed" tool returns 
                '  "Uncorrected transistor measurement;Corrected open measurement (.s2p or .meas);Corrected short measurement (.s2p or .meas);Corrected pad measurement (.s2p or .meas)"
                '  in order to allow for multiple "set..." tools which use corrected measurements as inputs.
                '  If there are no multiple measurements, "" should be returned.
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
                ' This property returns text to put in a text box that has no read back.
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
                ' This property sets the contents of a text box that is given by "getTextBoxDescription".
                '  This allows values in script to be given initial values, and the values will be
                '  written back to script before saving the text.
            End Set
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return (New Boolean() {False, False, False})
                ' This property determines which subsequent selections should be reset after a selection
                '  is made on the dialog window.  This is usefull when future selections need to be
                '  reinitizlied after a first change.
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return (New String() {"Material relative dielectric constant (.meas or .complex)"})
                ' This property returns the names of the inputs to the mechanism.
                '  The "setFrequencyList" property returns "0", this property could return 
                '  "Frequency list for all models" as the first name.
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".meas_archive", ".sumofparameters_archive"}
                ' This function tells the file extensions which are available for the possible inputs.
                '  The list can be manipulated, but should contain 8 entries.
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return (New String() {"Convert complex epsilon to Re(eps), tan delta", "Convert Re(eps), tan delta to complex epsilon"})
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return (Nothing)
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return (Nothing)
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' value must hold at least three entries.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return (New String() {"This post processor converts complex relative dielectric constant of a material to relative diectric constant and tan delta.", _
                "Conversion can be performed in either direction. Tan delta is placed in imaginary part.", _
                                        Nothing, _
            "Written by Jordan Avery."})
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Convert between relative dielectric constant formats."
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return (Nothing)
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return (Nothing)
            End Get
        End Property
        ''' <summary>
        ''' Under selection 1, column 3 becomes −ERim·ERe; otherwise it becomes −ERim/ERe. These
        ''' are inverses: ERe = 4 with ERim = −0.08 gives 0.02, and 4 with 0.02 gives −0.08.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' Note: MultipleModelInput() is used for calculating multipole output for all except S-parameter and Time data.

            Dim AllSubstrateMaterialParameters As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            ' Effective dielecric constant.
            Dim Results As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Results.Vector(1) = MechanismList1.FrequencyList

            If AllSubstrateMaterialParameters.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielctric constant does not have three columns."
                Return ToArray(Results)
            End If

            For FrequencyCount As Integer = 1 To MechanismList1.FrequencyList.NRows
                Dim f As Double = MechanismList1.FrequencyList.Element(FrequencyCount, 1)
                Dim ERe As Double = AllSubstrateMaterialParameters.Element(FrequencyCount, 2)
                Dim ERim As Double = AllSubstrateMaterialParameters.Element(FrequencyCount, 3)

                ' Check that the substrate epsilon can be normalized
                If myPullDownSelection1 <> 1 Then
                    ' Rows with a zero real part are left unwritten so that there is no
                    ' division by zero.
                    If ERe <> 0 Then
                        Results.Element(FrequencyCount, 2) = ERe
                        Results.Element(FrequencyCount, 3) = -ERim / ERe
                    End If
                Else
                    Results.Element(FrequencyCount, 2) = ERe
                    Results.Element(FrequencyCount, 3) = -ERim * ERe
                End If
            Next FrequencyCount

            Return ToArray(Results)
        End Function

    End Class

#End Region

#Region " Post_IBM_Open_Short "

    <Serializable()> Partial Public Class Post_IBM_Open_Short
        Implements System.ICloneable

        ' This tool converts from a de-embedded measurement to inductor S or Y parameters
        ',  accounting for the IBM model's paralelled current source.

        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        ' The integer specifies which selection was made.
        Private myTextBoxContents As String = ""
        ' Text box contens.

        Public Function Clone() As Object Implements ICloneable.Clone
            ' This returns the representation (specifically, the inner workings) of 
            '  the mechanism, used for creating lists of mechanisms.

            ' Create the output stream.
            Dim o As New MemoryStream()

            ' Create a formatter to interpret what to do.
            Dim mySerializer As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            ' Serialize the object into the stream.
            mySerializer.Serialize(o, Me)

            ' Set the position to the beginning of the stream to prepare for the return trip.
            o.Seek(0, SeekOrigin.Begin)

            ' Return the cloned object.
            Return mySerializer.Deserialize(o)

        End Function 'Clone
        ' Note that the form has no changes.

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean

            Get
                Return False
                ' If this is "True", then one model made from multiple elements can be calculated in one measurement.

            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Corrected transistor measurement"
                ' This is the title of the complete measurement that can be corrected for the mechanism.
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
                ' This property returns text to put in a text box that has no read back.
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            ' This property sets the contents of a text box that is given by "getTextBoxDescription".
            '  This allows values in script to be given initial values, and the values will be
            '  written back to script before saving the text.
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            ' This property determines which subsequent selections should be reset after a selection
            '  is made on the dialog window.  This is usefull when future selections need to be
            '  reinitizlied after a first change.
            Get
                Return (New Boolean() {False, False, False})
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            ' This property returns the names of the inputs to the mechanism.
            Get
                Return (New String() {"Corrected open measurement (.s2p or .meas)", "Corrected short measurement (.s2p or .meas)", "Corrected pad measurement (.s2p or .meas)"})
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return (New String() {".s2p", ".meas", ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive"})
                ' This function tells the file extensions which are available for the possible inputs.
                '  The list can be manipulated, but should contain 8 entries.
            End Get
        End Property

    End Class

#End Region

End Module
