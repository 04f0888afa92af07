' Solves a multiline TRL two-port calibration: from measured thru, line and reflect standards it
' finds, per frequency, error terms A, B, Cp and R for both ports and an effective permittivity.
' RunCalibration gathers and switch-corrects the standards into W in a fixed order (lines, then
' the averaged thru, then reflects) and calls Cal12tier. At each frequency Cal12tier runs Cmpbc,
' which gets the propagation estimate, B and Cp from line pairs through Cmpbc1 and Cmpeps, and
' then Cmpa, which gets A and R from the thru and reflects; Ztrans optionally renormalizes
' afterwards. The terms are then packed into two error-box S-matrices per frequency, with
' transmission signs tied to the fixture delay on the first run and to cached first-run values
' afterwards. The First flag and InitialModels carry state between successive RunCalibration calls
' on the same instance.
Imports Complex_Number_Class

<Serializable()> Partial Public Class CalEng_mTRL
    Inherits CalibrationEngine : Implements CalibrationEngine1
    '------------------------------------------------------------------------------------------------------------
    'Global variables for this class
    Dim NReflects As Integer = 0
    ''' <summary>
    ''' Counts of active reflect, thru and line standards, recounted at the start of every
    ''' RunCalibration; the thru count divides the summed thru data and length to average them.
    ''' </summary>
    Dim NThrus As Double = 0
    Dim NLines As Integer = 0
    ''' <summary>
    ''' Scaled line capacitance; a value of zero makes RunCalibration pass a reference impedance of
    ''' 0, which skips Ztrans.
    ''' </summary>
    Dim CapFromFrontPanel As Double = 0

    ''' <summary>
    ''' Minimum |Re/Im| of a propagation estimate for Cmpbc1 to let the sign of its real part decide
    ''' between eigenvalue assignments; overwritten from MechanismList1 on every run.
    ''' </summary>
    Dim Sign_tol As Double = 1.0E-03


    ''' <summary>
    ''' True until the first RunCalibration finishes; on that run signs come from the fixture delay
    ''' and results are cached, on later runs signs are aligned with the cache.
    ''' </summary>
    Private First As Boolean = True
    ''' <summary>
    ''' Standard definitions captured on an initializing run, indexed by model position; later runs
    ''' subtract them from the current definitions so only the change is injected. Resized only when
    ''' InitializeFlag is set.
    ''' </summary>
    Dim InitialModels(0) As RealMatrix

    '------------------------------------------------------------------------------------------------------------
    Public Sub Cal12tier(ByRef Freq As RealMatrix, ByRef Length As RealMatrix, ByRef Phase As RealMatrix, ByVal Lref As Double, ByVal Zref As Double, _
                      ByRef W As RealMatrix(), ByRef Gamrflat As ComplexMatrix, ByRef Eps_temp As Complex, _
                      ByRef A As ComplexMatrix, ByRef B As ComplexMatrix, ByRef Cp As ComplexMatrix, _
                      ByRef R As ComplexMatrix, ByRef Eps As ComplexMatrix, _
                      ByRef Prop As ComplexMatrix, ByRef Stdev As RealMatrix, ByVal Icomt As Integer, ByRef MechanismList1 As MechanismList, ByVal Nrefl As Integer)

        'Solve for 12term calibration parameters


        Dim I As Integer = 0
        Dim K As Integer
        Dim NEpsF As Integer = MechanismList1.EPS_NUMBER_FREQ
        Dim FTrack As Double = MechanismList1.EPS_TRACK_FREQ
        Dim E As Complex = New Complex(0, 0)
        Dim Nfreq As Integer = Freq.NRows
        ' W is used from index 1, so its last index Nline equals the number of standards; the
        ' first Nlin entries are lines plus the thru and the remaining Nrefl are reflects.
        Dim Nline As Integer = W.Count - 1
        Dim Nlin As Integer = Nline - Nrefl
        ' Only rows Nlin+1..Nline are filled, one per reflect.
        Dim Gamrestfa As ComplexMatrix = New ComplexMatrix(Nline, 1)
        ' Propagation guess j·0.2095845·f·sqrt(eps) with eps from FNEpsest; the sign flip keeps
        ' its real part nonnegative.
        Dim Eps_try As Complex = toComplex(0, 1) * (0.2095845 * Freq.Element(1, 1) * Sqrt(FNEpsest(Freq.Element(1, 1), Eps_temp)))
        If Eps_try.Re < 0 Then Eps_try = -Eps_try
        For J As Integer = 1 To Nfreq
            ' Each frequency starts from the FNEpsest guess at its own frequency.
            Eps_try = toComplex(0, 1) * (0.2095845 * Freq.Element(J, 1) * Sqrt(FNEpsest(Freq.Element(J, 1), Eps_temp)))

            ' Tracking mode: at or above FTrack, once more than NEpsF earlier rows exist, the
            ' guess is built from permittivities already solved into column 1 of Eps. J > NEpsF
            ' keeps the K loop index at 1 or more; FTrack of 0 or less disables tracking.
            If Freq.Element(J, 1) >= FTrack And J > NEpsF And J > 1 And FTrack > 0 Then
                If NEpsF <= 1 Then
                    Eps_try = toComplex(0, 1) * (0.2095845 * Freq.Element(J, 1) * Sqrt(FNEpsest(Freq.Element(J, 1), Eps.Element(J - 1, 1))))
                Else
                    Eps_try = toComplex(0, 0)
                    ' With NEpsF = 3 and J = 10, the guesses from Eps rows 7, 8 and 9 are summed
                    ' and divided by 3.
                    For K = J - NEpsF To J - 1
                        Eps_try += toComplex(0, 1) * (0.2095845 * Freq.Element(J, 1) * Sqrt(FNEpsest(Freq.Element(J, 1), Eps.Element(K, 1))))
                    Next
                    Eps_try /= NEpsF
                End If
            End If

            ' Cmpbc fills B, Cp, Eps, Prop and Stdev for row J; it must run first because the
            ' reflect translation below reads Eps(J,1).
            Cmpbc(Length, Phase, Freq, W, B, Cp, Eps_try, Eps, Prop, Stdev, Nlin, J, Icomt)

            ' Each reflect's defined coefficient is moved by a round trip over its length measured
            ' from the middle of the thru: E = exp(-γ(L_K - L_thru/2)), applied twice.
            For K = Nlin + 1 To Nline
                E = FNE(Freq.Element(J, 1), 0.5 * Length.Element(Nlin, 1), Length.Element(K, 1), Eps.Element(J, 1))
                Gamrestfa.Element(K, 1) = Gamrflat.Element(K, 1) * E * E
            Next


            ' Cmpa solves A and R at row J from the B and Cp just found; the last argument 0
            ' selects its combined two-port mode.
            Cmpa(W, Gamrestfa, A, B, Cp, R, J, Nlin, I)
            ' A nonzero Lref shifts the reference plane: both ports' A and R are multiplied by
            ' exp(-2γ·Lref).
            If Lref Then
                E = FNE(Freq.Element(J, 1), 0, Lref, Eps.Element(J, 1))
                E *= E
                A.Element(J, 1) *= E : R.Element(J, 1) *= E
                A.Element(J, 2) *= E : R.Element(J, 2) *= E
            End If

        Next

        ' Renormalization runs once after the loop, since Ztrans works through every row of Eps.
        If Zref > 0 Then
            Call Ztrans(Freq, A, B, Cp, R, Eps, 1, MechanismList1, Zref)
        End If

    End Sub
    '------------------------------------------------------------------------------------------------------------
    Public Sub Cmpeps(ByRef Gammaest As Complex, ByRef E As Complex, ByRef Eps As Complex, ByRef Gammal As Complex, ByRef Gamma As Complex, _
                       ByRef Fit As Double, ByRef Freq As Double, ByRef L As Double)

        'Estimate epsilon value from 2 thru measurements

        Dim N As Integer = 0
        ' Gammax is the expected γ·L; the logarithm's branch is chosen to lie nearest it.
        Dim Gammax As Complex = Gammaest * L
        ' N rounds the imaginary part of Gammax + Log(E) to whole turns of 2π; a value of 19.5
        ' gives CInt(3.10) = 3, so j·6π is added to -Ln(E). CInt rounds exact halves to even.
        N = CInt((Gammax + Log(E)).Im / (2 * Math.PI))
        Gammal = -Ln(E) + toComplex(0, N * 2.0 * Math.PI)
        ' Fit is the relative distance between the chosen branch and the estimate; Cmpbc1 compares
        ' these residuals to pick a hypothesis.
        Fit = Abs(Gammal - Gammax) / Abs(Gammax)
        Gamma = Gammal / L
        Dim Ezag As Complex = Gamma / (0.2095845 * Freq)
        ' eps = -(γ/(0.2095845·f))², the inverse of the j·0.2095845·f·sqrt(eps) form used for the
        ' guesses.
        Eps = -Ezag * Ezag

    End Sub
    '------------------------------------------------------------------------------------------------------------
    Public Function FNEpsest(ByVal Freq As Double, ByVal Eps_temp As Complex) As Complex

        'Estimate epsilon value from chirped thru

        Dim EPS As Complex = New Complex(0, 0)
        ' A positive real part is kept with the imaginary part falling as 1/f: (4, 2) at f = 10
        ' gives (4, 0.2). Otherwise the real part's square is set against f²: Re = -10 at f = 20
        ' gives 1 - 100/400 = 0.75, and Re = 0 gives 1.
        If Eps_temp.Re > 0 Then
            EPS = toComplex(Eps_temp.Re, Eps_temp.Im / Freq)
        Else
            EPS = toComplex(1 - (Eps_temp.Re * Eps_temp.Re) / (Freq * Freq), 0)
        End If
        FNEpsest = EPS

    End Function

    '------------------------------------------------------------------------------------------------------------
    Public Function FNE(ByVal Freq As Double, ByVal L1 As Double, ByVal L2 As Double, ByVal Eps_input As Complex) As Complex
        'Returns Exp(-2.pi.f.L.Sqrt(Eps)/c)
        FNE = Exp(-(toComplex(0, 1) * (0.2095845 * Freq * Sqrt(Eps_input))) * (L2 - L1))
    End Function

    '------------------------------------------------------------------------------------------------------------
    Public Sub Cmpbc(ByRef Length As RealMatrix, ByRef Phase As RealMatrix, ByRef Freq As RealMatrix, ByRef W As RealMatrix(), ByRef B As ComplexMatrix, _
                    ByRef Cp As ComplexMatrix, ByRef Gammaest As Complex, ByRef Eps As ComplexMatrix, ByRef Prop As ComplexMatrix, _
                    ByRef Stdev As RealMatrix, ByVal Nlin As Integer, ByVal Ifreq As Integer, ByVal Icomt As Integer)

        'Solve for Eps & B & Cp from the line standards
        Dim Nlin1 As Integer, Nlinx As Integer, Ic As Integer
        Dim D1 As Double, Deltami As Double, Deltami1 As Double, Smallest As Double, Phitmp As Double
        Dim E As Complex, Gammj As Complex, Ezag As Complex
        Dim Best As ComplexMatrix = New ComplexMatrix(1, 1), Best1 As ComplexMatrix = New ComplexMatrix(1, 1)
        Dim Nmod As Integer, Jmod As Integer, K As Integer
        ' Nlinx pairs remain once the common line Ic is left out; every *flat vector below holds
        ' one entry per pair.
        Nlinx = Nlin - 1

        'prepare for eps estimate 
        Dim E0 As Complex
        Dim B1flat As ComplexMatrix = New ComplexMatrix(Nlinx, 1), B2flat As ComplexMatrix = New ComplexMatrix(Nlinx, 1)
        Dim Cp1flat As ComplexMatrix = New ComplexMatrix(Nlinx, 1), Cp2flat As ComplexMatrix = New ComplexMatrix(Nlinx, 1)
        Dim D As RealMatrix = New RealMatrix(Nlinx, 1, ""), Weight As RealMatrix = New RealMatrix(1, Nlinx, "")
        Dim Bt As ComplexMatrix = New ComplexMatrix(Nlinx, Nlinx)
        Dim Bmatrix As ComplexMatrix = New ComplexMatrix(Nlinx, Nlinx), Cpmatrx As ComplexMatrix = New ComplexMatrix(Nlinx, Nlinx)
        Dim Gamlflat As ComplexMatrix = New ComplexMatrix(Nlinx, 1), Gamdflat As ComplexMatrix = New ComplexMatrix(Nlinx, 1)
        Dim Eflat As ComplexMatrix = New ComplexMatrix(Nlinx, 1), Delflat As ComplexMatrix = New ComplexMatrix(Nlinx, 1)
        Dim C As ComplexMatrix = New ComplexMatrix(Nlinx, 1), Bestflat As ComplexMatrix = New ComplexMatrix(Nlinx, 1)

        ' Ic becomes the line whose smallest separation |E - 1/E| to any other line is largest
        ' under the current estimate, so every pair formed with it stays as far as possible from
        ' the degenerate case E = ±1.
        Smallest = 0.0
        ' Phase(Ifreq) collects the largest asin(|E - 1/E|/2) in degrees over all ordered pairs; a
        ' separation of 2 or more sets 90, which keeps Asin within its domain.
        Phase.Element(Ifreq, 1) = 0.0
        Ic = 1
        Dim StdB As Complex, StdC As Complex
        For K = 1 To Nlin
            Deltami1 = 1.0E+33
            For Jmod = 1 To Nlin
                If Jmod <> K Then
                    E = Exp(-Gammaest * (Length.Element(Jmod, 1) - Length.Element(K, 1)))
                    Deltami = Abs(E - toComplexReal(1) / E)
                    If Deltami < Deltami1 Then Deltami1 = Deltami
                    If Deltami < 2 Then
                        Phitmp = Math.Asin(Deltami / 2) * 57.29578
                        If Phitmp > Phase.Element(Ifreq, 1) Then Phase.Element(Ifreq, 1) = Phitmp
                    Else
                        Phase.Element(Ifreq, 1) = 90.0
                    End If

                End If
            Next

            If Deltami1 > Smallest Then
                Smallest = Deltami1
                Ic = K
            End If

        Next

        ' With two lines or fewer the first line is used; a nonzero Icomt overrides either choice
        ' with the last line.
        If Nlin <= 2 Then
            Ic = 1
        End If

        If Icomt Then Ic = Nlin
        Dim E1d As Complex, Gamdfl As Complex, Gamlfl As Complex, B1fl As Complex, Cp1fl As Complex, B2fl As Complex, Cp2fl As Complex
        For Nmod = 1 To Nlin
            If Nmod <> Ic Then
                Nlin1 = Nmod : If Nmod > Ic Then Nlin1 = Nmod - 1
                ' Matrix elements are copied into locals, passed ByRef to Cmpbc1, and written back
                ' afterwards.
                E1d = New Complex(Eps.Element(Ifreq, Nlin1 + 1).Re, Eps.Element(Ifreq, Nlin1 + 1).Im)
                Gamdfl = New Complex(Gamdflat.Element(Nlin1, 1).Re, Gamdflat.Element(Nlin1, 1).Im)
                Gamlfl = New Complex(Gamlflat.Element(Nlin1, 1).Re, Gamlflat.Element(Nlin1, 1).Im)
                B1fl = New Complex(B1flat.Element(Nlin1, 1).Re, B1flat.Element(Nlin1, 1).Im)
                Cp1fl = New Complex(Cp1flat.Element(Nlin1, 1).Re, Cp1flat.Element(Nlin1, 1).Im)
                B2fl = New Complex(B2flat.Element(Nlin1, 1).Re, B2flat.Element(Nlin1, 1).Im)
                Cp2fl = New Complex(Cp2flat.Element(Nlin1, 1).Re, Cp2flat.Element(Nlin1, 1).Im)
                ' The port 1 call also solves E, the pair's permittivity and γ·ΔL; the port 2 call
                ' reuses that E, so the two calls must stay in this order.
                Call Cmpbc1(Length, Freq.Element(Ifreq, 1), Gammaest, E1d, Gamdfl, Gamlfl, W, _
                    B1fl, Cp1fl, Ifreq, Ic, Nmod, 1)
                Call Cmpbc1(Length, Freq.Element(Ifreq, 1), Gammaest, E1d, Gamdfl, Gamlfl, W, _
                    B2fl, Cp2fl, Ifreq, Ic, Nmod, 2)
                Eps.Element(Ifreq, Nlin1 + 1) = E1d
                Gamdflat.Element(Nlin1, 1) = Gamdfl
                Gamlflat.Element(Nlin1, 1) = Gamlfl
                B1flat.Element(Nlin1, 1) = B1fl
                Cp1flat.Element(Nlin1, 1) = Cp1fl
                B2flat.Element(Nlin1, 1) = B2fl
                Cp2flat.Element(Nlin1, 1) = Cp2fl
                ' D holds each pair's length difference, the regressor for the least-squares fit
                ' of γ.
                D.Element(Nlin1, 1) = Length.Element(Nmod, 1) - Length.Element(Ic, 1)
            End If

        Next

        'Estimate epsilon by least squares method

        For Nmod = 1 To Nlinx
            For Jmod = 1 To Nlinx
                ' Bt is the identity minus 1/Nlin in every element.
                Bt.Element(Nmod, Jmod) = toComplex(((-1) / Nlin), 0)
                If Nmod = Jmod Then Bt.Element(Nmod, Jmod) += toComplex(1, 0)
            Next
        Next

        ' Weight = Dᵀ·Bt, so γ = (Weight·Gamlflat)/(Weight·D) is a least-squares slope of the
        ' pairs' γ·ΔL against ΔL.
        For Nmod = 1 To Nlinx
            Weight.Element(1, Nmod) = 0.0
            For Jmod = 1 To Nlinx
                Weight.Element(1, Nmod) = Weight.Element(1, Nmod) + D.Element(Jmod, 1) * Bt.Element(Jmod, Nmod).Re
            Next
        Next
        Best = CType(Weight * D, ComplexMatrix)
        D1 = 1.0 / Best.Element(1, 1).Re
        Best1 = CType(Weight, ComplexMatrix) * Gamlflat
        Gammj = D1 * Best1.Element(1, 1)
        ' The fitted γ is written back into the caller's estimate with its imaginary part scaled
        ' by the next frequency over this one, unchanged at the last row: Im 2.0 at frequency 10
        ' becomes 2.2 for 11.
        Gammaest = New Complex(Gammj.Re, Gammj.Im * Freq.Element(Math.Min(Ifreq + 1, Freq.NRows), 1) / Freq.Element(Ifreq, 1))
        Ezag = Gammj / (0.2095845 * Freq.Element(Ifreq, 1))
        Eps.Element(Ifreq, 1) = -Ezag * Ezag
        ' Prop stores the imaginary part of γ/(0.2095845·f) and Re γ converted from nepers to
        ' decibels by 8.6858896.
        Prop.Element(Ifreq, 1) = New Complex(Ezag.Im, 8.6858896 * Gammj.Re)
        ' E0 and Eflat are recomputed from the fitted γ, so the covariance weights below use the
        ' common estimate, not each pair's own.
        E0 = Exp(-Gammj * Length.Element(Ic, 1))

        For Nmod = 1 To Nlin
            If Nmod <> Ic Then
                Nlin1 = Nmod : If Nmod > Ic Then Nlin1 = Nmod - 1
                Eflat.Element(Nlin1, 1) = Exp(-Gammj * Length.Element(Nmod, 1))
                Gamdflat.Element(Nlin1, 1) = Eflat.Element(Nlin1, 1) / E0
                Delflat.Element(Nlin1, 1) = Gamdflat.Element(Nlin1, 1) - toComplexReal(1) / Gamdflat.Element(Nlin1, 1)
            End If
        Next

        'Covariance matrices for B and Cp
        For Nmod = 1 To Nlinx
            ' Bmatrix and Cpmatrx are Hermitian: each row first copies conjugates of upper entries
            ' set while earlier rows ran, then fills its own diagonal and upper part.
            For Jmod = 1 To Nmod - 1
                Bmatrix.Element(Nmod, Jmod) = Conj(Bmatrix.Element(Jmod, Nmod))
                Cpmatrx.Element(Nmod, Jmod) = Conj(Cpmatrx.Element(Jmod, Nmod))
            Next
            ' Diagonal for pair n with G = Gamdflat(n): (|G|² + 1/|G|² + 2|E0·En|²)/|G - 1/G|² for
            ' B, and the same with 2/|E0·En|² for Cp; pairs whose G is near ±1 get large variance.
            Bmatrix.Element(Nmod, Nmod) = Abs(Gamdflat.Element(Nmod, 1)) * Abs(Gamdflat.Element(Nmod, 1))
            Bmatrix.Element(Nmod, Nmod) = Bmatrix.Element(Nmod, Nmod) + toComplexReal(1) / Bmatrix.Element(Nmod, Nmod)
            Cpmatrx.Element(Nmod, Nmod) = Bmatrix.Element(Nmod, Nmod)
            Ezag = Abs(E0) * Abs(Eflat.Element(Nmod, 1))
            Ezag *= Ezag
            Bmatrix.Element(Nmod, Nmod) = Bmatrix.Element(Nmod, Nmod) + toComplexReal(2) * Ezag
            Cpmatrx.Element(Nmod, Nmod) = Cpmatrx.Element(Nmod, Nmod) + toComplexReal(2) / Ezag
            Ezag = 1 / (Abs(Delflat.Element(Nmod, 1)) * Abs(Delflat.Element(Nmod, 1)))
            Bmatrix.Element(Nmod, Nmod) = Bmatrix.Element(Nmod, Nmod) * Ezag
            Cpmatrx.Element(Nmod, Nmod) = Cpmatrx.Element(Nmod, Nmod) * Ezag
            For Jmod = Nmod + 1 To Nlinx
                ' Off-diagonal terms follow the same pattern, using products with the conjugates
                ' of pair j in place of squared magnitudes.
                Bmatrix.Element(Nmod, Jmod) = Gamdflat.Element(Nmod, 1) * Conj(Gamdflat.Element(Jmod, 1))
                Cpmatrx.Element(Nmod, Jmod) = toComplexReal(1) / Bmatrix.Element(Nmod, Jmod)
                Ezag = Abs(E0) * Abs(E0) * Eflat.Element(Nmod, 1) * Conj(Eflat.Element(Jmod, 1))
                Bmatrix.Element(Nmod, Jmod) = Bmatrix.Element(Nmod, Jmod) + Ezag
                Cpmatrx.Element(Nmod, Jmod) = Cpmatrx.Element(Nmod, Jmod) + toComplexReal(1) / Ezag
                Ezag = toComplexReal(1) / (Delflat.Element(Nmod, 1) * Conj(Delflat.Element(Jmod, 1)))
                Bmatrix.Element(Nmod, Jmod) = Bmatrix.Element(Nmod, Jmod) * Ezag
                Cpmatrx.Element(Nmod, Jmod) = Cpmatrx.Element(Nmod, Jmod) * Ezag
            Next
        Next

        ' Weighted mean: C holds the column sums of the inverse covariance, B = (C·B1flat)/ΣC, and
        ' D1 = 1/ΣC is the combined variance, so StdB = sqrt(D1).
        Bt = Bmatrix ^ -1
        C = CSUM(Bt)
        ' Bestflat has one column, so CSUM of it puts the total of C in element (1,1).
        Bestflat.Vector(1) = C
        Best = CSUM(Bestflat)
        D1 = 1.0 / Best.Element(1, 1).Re
        Best1 = CDOT(C, B1flat)
        B.Element(Ifreq, 1) = Best1.Element(1, 1) * D1
        Best1 = CDOT(C, B2flat)
        B.Element(Ifreq, 2) = Best1.Element(1, 1) * D1
        StdB = Sqrt(D1)

        ' Cp is combined the same way with its own covariance.
        Bt = Cpmatrx ^ -1
        C = CSUM(Bt)
        Bestflat.Vector(1) = C
        Best = CSUM(Bestflat)
        D1 = (toComplex(1, 0) / Best.Element(1, 1)).Re
        Best1 = CDOT(C, Cp1flat)
        Cp.Element(Ifreq, 1) = Best1.Element(1, 1) * D1
        Best1 = CDOT(C, Cp2flat)
        Cp.Element(Ifreq, 2) = Best1.Element(1, 1) * D1
        StdC = Sqrt(D1)
        ' Stdev is the mean of the two standard deviations.
        Stdev.Element(Ifreq, 1) = 0.5 * (StdB.Re + StdC.Re)

    End Sub
    '------------------------------------------------------------------------------------------------------
    Public Sub Cmpbc1(ByRef Length As RealMatrix, ByRef Freq As Double, ByRef Gammaest As Complex, ByRef Eps As Complex, ByRef E As Complex, _
                       ByRef Gammal As Complex, ByRef W As RealMatrix(), ByRef B As Complex, ByRef Cp As Complex, _
                       ByVal Ifreq As Integer, ByVal I As Integer, ByVal J As Integer, ByVal Iport As Integer)


        'Calculates reflection and transmission parameters of an arbitrary mod longer than standard 0, relative to standard 0

        Dim Port1 As Integer, Port2 As Integer
        Dim DSMatrx As Complex, DSMatrx1 As Complex

        Dim MSMatrx As ComplexMatrix = New ComplexMatrix(2, 2)

        'Switch ports
        If Iport = 1 Then
            ' For port 2 the indices swap, so the same formulas yield port 2 terms.
            Port1 = 1
            Port2 = 2
        Else
            Port1 = 2
            Port2 = 1
        End If

        'Get S11 nad S22 of arbitrary mod and fixed mod
        DSMatrx = W(I).SMatrix(Ifreq).Element(Port1, Port1) * W(I).SMatrix(Ifreq).Element(Port2, Port2) - W(I).SMatrix(Ifreq).Element(Port1, Port2) * W(I).SMatrix(Ifreq).Element(Port2, Port1)
        DSMatrx1 = W(J).SMatrix(Ifreq).Element(Port1, Port1) * W(J).SMatrix(Ifreq).Element(Port2, Port2) - W(J).SMatrix(Ifreq).Element(Port1, Port2) * W(J).SMatrix(Ifreq).Element(Port2, Port1)
        ' MSMatrx combines the two lines' S-parameters; its entries set up the quadratic for the
        ' reflection roots, and, after scaling, its eigenvalues drive the propagation estimate.
        MSMatrx.Element(1, 1) = W(J).SMatrix(Ifreq).Element(Port1, Port1) * W(I).SMatrix(Ifreq).Element(Port2, Port2) - DSMatrx1
        MSMatrx.Element(2, 2) = W(I).SMatrix(Ifreq).Element(Port1, Port1) * W(J).SMatrix(Ifreq).Element(Port2, Port2) - DSMatrx
        MSMatrx.Element(1, 2) = W(I).SMatrix(Ifreq).Element(Port1, Port1) * DSMatrx1 - W(J).SMatrix(Ifreq).Element(Port1, Port1) * DSMatrx
        MSMatrx.Element(2, 1) = W(I).SMatrix(Ifreq).Element(Port2, Port2) - W(J).SMatrix(Ifreq).Element(Port2, Port2)

        'Get ET*GammaA*Delta2/S21m2*S21m1*DeltaT and GammaT value
        'Solve GammaT*GammaA*ET^2+(S11A-S22A)GammaT-S21m2*S21m1*DeltaT/Delta2=0
        Dim DeltaC As Complex = MSMatrx.Element(1, 1) - MSMatrx.Element(2, 2), DeltaT As Complex = Sqrt(DeltaC * DeltaC + 4 * MSMatrx.Element(1, 2) * MSMatrx.Element(2, 1))
        ' DeltaC and DeltaT give the quadratic M12·x² + DeltaC·x - M21 = 0, whose discriminant
        ' root is DeltaT; GammaA and GammaT1 are its two roots.
        Dim GammaA As Complex, GammaT As Complex, GammaA1 As Complex, GammaT1 As Complex

        ' With M12 = 0 the quadratic is linear, leaving one finite root, and 1.797E+308 marks the
        ' infinite one; with M21 = 0 a root is 0.
        If Abs(MSMatrx.Element(1, 2)) = 0 Then
            GammaA = MSMatrx.Element(2, 1) / DeltaC
            GammaT1 = toComplex(1.797E+308, 0)
        End If
        If Abs(MSMatrx.Element(2, 1)) = 0 And Abs(MSMatrx.Element(1, 2)) <> 0 Then
            GammaA = 0.0
            GammaT1 = -DeltaC / MSMatrx.Element(1, 2)
        End If
        If Abs(MSMatrx.Element(2, 1)) <> 0 And Abs(MSMatrx.Element(1, 2)) <> 0 Then
            ' Each root has two algebraically equal forms; the branch divides by, or multiplies
            ' by, whichever of DeltaC ± DeltaT is larger, avoiding cancellation between nearly
            ' equal numbers.
            If Abs(DeltaC + DeltaT) < Abs(DeltaC - DeltaT) Then
                GammaA = (-DeltaC + DeltaT) / (2 * MSMatrx.Element(1, 2))
                GammaT1 = 2 * MSMatrx.Element(2, 1) / (DeltaC - DeltaT)
            Else
                GammaA = 2 * MSMatrx.Element(2, 1) / (DeltaC + DeltaT)
                GammaT1 = (-DeltaC - DeltaT) / (2 * MSMatrx.Element(1, 2))
            End If

        End If

        ' GammaT and GammaA1 are the roots' reciprocals, with 1.797E+308 when a root is 0.
        If Abs(GammaA) = 0 Then
            GammaT = toComplex(1.797E+308, 0)
        Else
            GammaT = toComplexReal(1) / GammaA
        End If

        If Abs(GammaT1) = 0 Then
            GammaA1 = toComplex(1.797E+308, 0)
        Else
            GammaA1 = toComplexReal(1) / GammaT1
        End If

        Dim NrN As Integer
        Dim D0i As Double = 0, D0j As Double = 0, D1i As Double = 0, D1j As Double = 0

        MSMatrx /= (W(J).SMatrix(Ifreq).Element(Port2, Port1) * W(I).SMatrix(Ifreq).Element(Port1, Port2))
        DeltaT /= (W(J).SMatrix(Ifreq).Element(Port2, Port1) * W(I).SMatrix(Ifreq).Element(Port1, Port2))

        ' Only port 1 estimates propagation; for port 2, E is the value passed in from the port 1
        ' call.
        If Iport = 1 Then
            Dim Eps0 As Complex, Eps1 As Complex, Eps2 As Complex, Eps3 As Complex, Eps4 As Complex
            Dim Gammal1 As Complex, Gammal2 As Complex
            Dim Gam1 As Complex, Gam2 As Complex, Gam3 As Complex, Gam4 As Complex
            Dim GammaS As Complex = W(J).SMatrix(Ifreq).Element(2, 1) / W(I).SMatrix(Ifreq).Element(2, 1)

            Call Cmpeps(Gammaest, GammaS, Eps0, Gammal1, Gam1, D0i, Freq, Length.Element(J, 1) - Length.Element(I, 1))

            'Solve the ET and S21m2/S21m1 relation
            'ET*GammaA*Delta2/S21m2*S21m1*DeltaT
            Dim a12A1 As Complex = (MSMatrx.Element(1, 1) + MSMatrx.Element(2, 2) + DeltaT) / 2
            Dim a21A1 As Complex = (MSMatrx.Element(1, 1) + MSMatrx.Element(2, 2) - DeltaT) / 2
            ' Each estimate averages one eigenvalue with the reciprocal of the other, so the two
            ' agree when the eigenvalues are reciprocal.
            Dim Gam11E1 As Complex = 0.5 * (a12A1 + toComplexReal(1) / a21A1)
            Dim Gam22E1 As Complex = 0.5 * (a21A1 + toComplexReal(1) / a12A1)
            ' Hypothesis A: Gam11E1 belongs to length L_J - L_I and Gam22E1 to the opposite
            ' length; D0i and D0j are their residuals.
            Call Cmpeps(Gammaest, Gam11E1, Eps1, Gammal1, Gam1, D0i, Freq, Length.Element(J, 1) - Length.Element(I, 1))
            Call Cmpeps(Gammaest, Gam22E1, Eps2, Gammal2, Gam2, D0j, Freq, Length.Element(I, 1) - Length.Element(J, 1))

            'we can make ET1 = (ET1+ET2)/2
            Dim EpsA As Complex = 0.5 * (Eps1 + Eps2)
            ' Must be taken before the next calls overwrite Gammal1 and Gammal2; subtracting
            ' averages two estimates of γ·(L_J - L_I).
            Dim GammalA As Complex = 0.5 * (Gammal1 - Gammal2)

            ' Hypothesis B swaps the lengths; D1i and D1j are its residuals.
            Call Cmpeps(Gammaest, Gam11E1, Eps3, Gammal1, Gam3, D1i, Freq, Length.Element(I, 1) - Length.Element(J, 1))
            Call Cmpeps(Gammaest, Gam22E1, Eps4, Gammal2, Gam4, D1j, Freq, Length.Element(J, 1) - Length.Element(I, 1))

            Dim EpsB As Complex = 0.5 * (Eps3 + Eps4)
            Dim GammalB As Complex = 0.5 * (Gammal2 - Gammal1)

            ' NrN = 1 picks A and -1 picks B. A hypothesis wins outright when its residual sum is
            ' under a tenth of the other's, e.g. 0.01 against 0.5.
            NrN = 0
            If (D0i + D0j < (0.1 * (D1i + D1j))) Then NrN = 1
            If (D1i + D1j) < (0.1 * (D0i + D0j)) Then NrN = -1
            If NrN = 0 Then
                ' Otherwise, if A's two real parts agree within 10% and are not negligible against
                ' the imaginary part by Sign_tol, the sign of Gam1's real part decides, provided
                ' that hypothesis's residual sum is under 0.2.
                If Abs(Gam1.Re - Gam2.Re) < (0.1 * Abs(Gam1.Re + Gam2.Re)) Then
                    If Abs(Gam1.Re / Gam1.Im) > Sign_tol Then
                        If Gam1.Re > 0 Then
                            If (D0i + D0j) < 0.2 Then NrN = 1
                        Else
                            If (D1i + D1j) < 0.2 Then NrN = -1
                        End If
                    End If
                End If
            End If

            ' Last resort: the smaller residual sum wins, ties going to B.
            If NrN = 0 Then
                If D0i + D0j < D1i + D1j Then
                    NrN = 1
                Else
                    NrN = -1
                End If
            End If

            ' Only E, Eps and Gammal of the chosen hypothesis reach the caller.
            If NrN = 1 Then
                E = Gam11E1
                Eps = EpsA : Gammal = GammalA
            Else
                E = Gam22E1
                Eps = EpsB : Gammal = GammalB
            End If

        End If

        ' B and Cp from E and the scaled MSMatrx; a zero denominator leaves the incoming value.
        If Abs(E - MSMatrx.Element(2, 2)) > 0 Then Cp = MSMatrx.Element(2, 1) / (E - MSMatrx.Element(2, 2))
        If Abs(toComplexReal(1) / E - MSMatrx.Element(1, 1)) > 0 Then B = MSMatrx.Element(1, 2) / (toComplexReal(1) / E - MSMatrx.Element(1, 1))

        ' The final B and Cp are always one of the two root assignments, (1/GammaT1, GammaA) or
        ' (1/GammaA, GammaT1); the values above only pick the closer one by summed distance, and
        ' 1.797E+308 rules out an assignment with an infinite root.
        Dim D0 As Double = 1.797E+308, D1 As Double = 1.797E+308
        If Abs(GammaT1) = 0 Or Abs(GammaA - toComplex(1.797E+308, 0)) = 0 Then
            D0 = 1.797E+308
        Else
            D0 = Abs(GammaA1 - B) + Abs(GammaA - Cp)
        End If
        If Abs(GammaA) = 0 Or GammaT1.Equals(toComplex(1.797E+308, 0)) Then
            D1 = 1.797E+308
        Else
            D1 = Abs(GammaT - B) + Abs(GammaT1 - Cp)
        End If

        ' Ties go to the second assignment.
        If D0 < D1 Then
            B = GammaA1
            Cp = GammaA
        Else
            B = GammaT
            Cp = GammaT1
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------
    Public Sub Cmpa(ByRef W As RealMatrix(), ByRef Gamrest As ComplexMatrix, ByRef A As ComplexMatrix, ByRef B As ComplexMatrix, _
                    ByRef Cp As ComplexMatrix, ByRef R As ComplexMatrix, ByVal I As Integer, ByVal Nline As Integer, ByVal Itsd As Integer)

        'Calculate A from A=Gamr-Gam1/Exp(-2.gam1.L) , gam1=gam2   
        Dim E As Complex, Det As Complex, D As Complex, A1 As Complex, D1 As Complex, A2 As Complex
        Dim D2 As Complex
        Dim Nmod As Integer = W.Count - 1
        ' Here Nline indexes the thru in W; Det is its S-matrix determinant at row I.
        Det = (W(Nline).SMatrix(I).Element(1, 1) * W(Nline).SMatrix(I).Element(2, 2) - W(Nline).SMatrix(I).Element(1, 2) * W(Nline).SMatrix(I).Element(2, 1))

        ' A zero D is replaced by 1 so the divisions below stay finite.
        D = 1 - W(Nline).SMatrix(I).Element(1, 1) * Cp.Element(I, 1) - W(Nline).SMatrix(I).Element(2, 2) * Cp.Element(I, 2) + Det * Cp.Element(I, 1) * Cp.Element(I, 2)
        If Abs(D) = 0 Then D = toComplexReal(1)
        R.Element(I, 1) = W(Nline).SMatrix(I).Element(1, 2) / D
        R.Element(I, 2) = W(Nline).SMatrix(I).Element(2, 1) / D
        ' A1 is the product of the two ports' A terms implied by the thru and the known B and Cp.
        A1 = ((B.Element(I, 1) * B.Element(I, 2)) - (B.Element(I, 1) * W(Nline).SMatrix(I).Element(2, 2)) - (B.Element(I, 2) * W(Nline).SMatrix(I).Element(1, 1)) + Det) / (-D)
        E = 0
        ' Each reflect's measurement corrected by port 1 and by port 2 B and Cp gives D1 and D2;
        ' as the same reflect sits on both ports, D1/D2 estimates A(1)/A(2), and the ratios are
        ' averaged.
        For K As Integer = Nline + 1 To Nmod
            D1 = (W(K).SMatrix(I).Element(1, 1) - B.Element(I, 1)) / (1 - (W(K).SMatrix(I).Element(1, 1) * Cp.Element(I, 1)))
            D2 = (W(K).SMatrix(I).Element(2, 2) - B.Element(I, 2)) / (1 - (W(K).SMatrix(I).Element(2, 2) * Cp.Element(I, 2)))
            ' A2 keeps the first reflect's port 1 value for the sign check below.
            If K = Nline + 1 Then A2 = D1
            E += (D1 / D2)
        Next

        ' RunCalibration requires a reflect, so the divisor, the reflect count, is at least 1; two
        ' reflects with ratios 2 and 4 give E = 3.
        E /= Nmod - Nline


        If Itsd = 0 Then 'Either mode
            ' sqrt(product × ratio) gives A(1) up to sign; RatA, the first reflect seen through
            ' this A, is compared with its translated defined coefficient, and A(1) is negated
            ' when their unit phasors lie more than 1.4159 apart.
            A.Element(I, 1) = Sqrt(A1 * E) ' Geometric mean
            If Abs(A.Element(I, 1)) Then
                Dim RatA As Complex = A2 / A.Element(I, 1)
                If Abs(Gamrest.Element(Nline + 1, 1) / Abs(Gamrest.Element(Nline + 1, 1)) - RatA / Abs(RatA)) > 1.4159 Then A.Element(I, 1) = -A.Element(I, 1)
            End If
            ' A(2) then follows from the averaged ratio.
            A.Element(I, 2) = A.Element(I, 1) / E

        ElseIf Itsd = 1 Then ' Port 1
            ' Single-port modes take one A from one port's reflect value against the first
            ' reflect's coefficient and the other from the product; D1 and D2 hold the final loop
            ' pass's values.
            A.Element(I, 1) = D1 / Gamrest.Element(Nline + 1, 1)
            A.Element(I, 2) = A1 / A.Element(I, 1)

        Else 'Port 2
            A.Element(I, 2) = D2 / Gamrest.Element(Nline + 1, 1)
            A.Element(I, 1) = A1 / A.Element(I, 2)

        End If


    End Sub
    '------------------------------------------------------------------------------------------------------------
    Public Sub Ztrans(ByRef Freq As RealMatrix, ByRef A As ComplexMatrix, ByRef B As ComplexMatrix, ByRef Cp As ComplexMatrix, ByRef R As ComplexMatrix, _
                       ByRef Eps As ComplexMatrix, ByVal Dir As Integer, ByRef MechanismList1 As MechanismList, ByVal Zref As Double)

        'Transform A, B, Cp to new reference impedance
        'This is done by changing S11, S22 for a fine increment and then recalculating A, B, Cp
        'Sign indicates direction, + indicates from Z0 to Zo, - indicates Zo to Z0

        Dim D As Complex, Propa As Complex, Index As Integer

        ' M1 holds one port's terms, Q the impedance-step matrix, M their product.
        Dim M1 As ComplexMatrix = New ComplexMatrix(2, 2), M As ComplexMatrix = New ComplexMatrix(2, 2), Q As ComplexMatrix = New ComplexMatrix(2, 2)
        Dim Nfreq As Integer = Freq.NRows
        Dim D1 As Complex, D2 As Complex, A2 As Complex
        Dim Dis As Double = 0.0299792458
        For Ifreq As Integer = 1 To Nfreq
            ' CAP is rebuilt each row with zero loss, so the factor (1 - j·0) leaves it unchanged.
            Dim CAP As Complex = MechanismList1.TLCapacitance * 10 ^ 10
            Dim Loss As Double = 0.0
            CAP = CAP * New Complex(1, -Loss)


            ' Propa is the line impedance implied by sqrt(eps), CAP and Dis; D is the reflection
            ' coefficient of the step to Zref, negated for Dir = -1. Propa = 60 and Zref = 50 give
            ' D = 10/110 ≈ 0.0909.
            Propa = Sqrt(Eps.Element(Ifreq, 1)) / (CAP * Dis)
            D = ((Dir * (Propa - Zref))) / (Propa + Zref)

            ' Q is [[1, -D], [-D, 1]] scaled by 1/sqrt(1 - D²).
            D1 = toComplexReal(1) / Sqrt(toComplexReal(1) - D * D)

            Q.Element(1, 1) = D1 : Q.Element(2, 2) = D1
            Q.Element(1, 2) = -D * D1 : Q.Element(2, 1) = -D * D1

            ' R is first converted to R·(1 - B·Cp)/A with the old terms, converted back with the
            ' new ones after the transform, and rescaled by the normalizers D2 and A2; the nonzero
            ' test skips the first conversion when A(1) is 0.
            If Abs(A.Element(Ifreq, 1)) Then
                R.Element(Ifreq, 1) = R.Element(Ifreq, 1) * (toComplexReal(1) - B.Element(Ifreq, 2) * Cp.Element(Ifreq, 2)) / A.Element(Ifreq, 1)
                R.Element(Ifreq, 2) = R.Element(Ifreq, 2) * (toComplexReal(1) - B.Element(Ifreq, 1) * Cp.Element(Ifreq, 1)) / A.Element(Ifreq, 2)
            End If

            For Index = 1 To 2
                ' Each port forms M1 = [[A, B], [A·Cp, 1]]; after M = M1·Q, A and B are read
                ' relative to M(2,2) and Cp relative to M(1,1), restoring that normalized form.
                M1.Element(1, 1) = A.Element(Ifreq, Index) : M1.Element(1, 2) = B.Element(Ifreq, Index)
                M1.Element(2, 1) = A.Element(Ifreq, Index) * Cp.Element(Ifreq, Index) : M1.Element(2, 2) = toComplexReal(1)

                M = M1 * Q
                A.Element(Ifreq, Index) = M.Element(1, 1) / M.Element(2, 2)
                B.Element(Ifreq, Index) = M.Element(1, 2) / M.Element(2, 2)
                Cp.Element(Ifreq, Index) = M.Element(2, 1) / M.Element(1, 1)
                ' Keeps the M(2,2) normalizers of both ports for rescaling R.
                If Index = 1 Then D2 = M.Element(2, 2)
                If Index = 2 Then A2 = M.Element(2, 2)
            Next

            R.Element(Ifreq, 1) = R.Element(Ifreq, 1) * A.Element(Ifreq, 1) / (toComplexReal(1) - B.Element(Ifreq, 2) * Cp.Element(Ifreq, 2))
            R.Element(Ifreq, 2) = R.Element(Ifreq, 2) * A.Element(Ifreq, 2) / (toComplexReal(1) - B.Element(Ifreq, 1) * Cp.Element(Ifreq, 1))

            R.Element(Ifreq, 1) = R.Element(Ifreq, 1) * D2 / A2
            R.Element(Ifreq, 2) = R.Element(Ifreq, 2) * A2 / D2

        Next


    End Sub

    '------------------------------------------------------------------------------------------------------------
    Public Sub Cmpsadapt(ByRef A As ComplexMatrix, ByRef B As ComplexMatrix, ByRef Cp As ComplexMatrix, ByRef R As ComplexMatrix, _
                         ByRef S As ComplexMatrix(), ByRef Freq As RealMatrix, ByRef Lfixture As RealMatrix, ByVal Caltype As Integer)

        'Port impedance renormalization
        Dim Nfreq As Integer = A.NRows

        ' Ratio3 and Ratio4 carry the previous row's transmission terms for sign continuity;
        ' Ratio1 stays 1.
        Dim Ratio As Complex, Ratio1 As Complex = New Complex(1, 0) : Dim Ratio2 As Complex = New Complex(1, 0)
        Dim Ratio3 As Complex = New Complex(1, 0), Ratio4 As Complex = New Complex(1, 0)

        Dim Ireal As Integer = 0
        For Ifreq As Integer = 1 To Nfreq

            ' Row 1 holds port 1's B, transmission sqrt(A(1 - B·Cp)) and -Cp·A; row 2 holds port
            ' 2's in mirrored column order.
            S(Ifreq).Element(1, 1) = B.Element(Ifreq, 1)
            S(Ifreq).Element(1, 3) = -1 * Cp.Element(Ifreq, 1) * A.Element(Ifreq, 1)
            S(Ifreq).Element(1, 2) = Sqrt(A.Element(Ifreq, 1) * (1 - B.Element(Ifreq, 1) * Cp.Element(Ifreq, 1)))

            ' The square root's sign flips when S12 lies more than 90° from Ratio3 times the
            ' fixture phasor FNE with eps = 1.
            Ratio = FNE(Freq.Element(Ifreq, 1), 0, Lfixture.Element(1, 1), 1)
            If (S(Ifreq).Element(1, 2) / (Ratio3 * (Ratio / Ratio1))).Re < 0 Then S(Ifreq).Element(1, 2) = -1 * S(Ifreq).Element(1, 2)
            ' Ireal records the first row whose sign came out negative, except in second-tier
            ' modes with zero fixture length on that port.
            If (Caltype = 2 Or Caltype = 3) And Lfixture.Element(1, 1) = 0 Then
                'do not need to do sign initialization here, do it in 2nd tier instead
            ElseIf S(Ifreq).Element(1, 2).Re < 0 And Ireal = 0 Then
                Ireal = 1
            End If
            Ratio3 = Ratio
            ' A zero real part keeps the fixture phasor as the next reference.
            If S(Ifreq).Element(1, 2).Re <> 0 Then Ratio3 = S(Ifreq).Element(1, 2)
            S(Ifreq).Element(2, 1) = -1 * A.Element(Ifreq, 2) * Cp.Element(Ifreq, 2)
            S(Ifreq).Element(2, 3) = B.Element(Ifreq, 2)

            S(Ifreq).Element(2, 2) = Sqrt(A.Element(Ifreq, 2) * (1 - B.Element(Ifreq, 2) * Cp.Element(Ifreq, 2)))
            Ratio = FNE(Freq.Element(Ifreq, 1), 0, Lfixture.Element(2, 1), 1)
            ' Ratio4 cancels in Ratio4·(Ratio/Ratio4), so port 2 is checked against the fixture
            ' phasor alone.
            If (S(Ifreq).Element(2, 2) / (Ratio4 * (Ratio / Ratio4))).Re < 0 Then S(Ifreq).Element(2, 2) = -1 * S(Ifreq).Element(2, 2)
            If (Caltype = 2 Or Caltype = 3) And Lfixture.Element(2, 1) = 0 Then
                'do not need to do sign initialization here, do it in 2nd tier instead
            ElseIf (S(Ifreq).Element(2, 2) / (Ratio)).Re < 0 And Ireal = 0 Then
                Ireal = 1
            End If
            If Abs(S(Ifreq).Element(2, 2)) Then Ratio4 = S(Ifreq).Element(2, 2)

            ' In second-tier modes with both fixture lengths set, a ratio with nonzero real part
            ' beeps and sets Ireal to -1.
            If (Caltype = 2 Or Caltype = 3) Then
                If Lfixture.Element(1, 1) <> 0 And Lfixture.Element(2, 1) <> 0 Then
                    Ratio = (1 - B.Element(Ifreq, 2) * Cp.Element(Ifreq, 2)) * R.Element(Ifreq, 2) * S(Ifreq).Element(1, 2) / (A.Element(Ifreq, 1) * S(Ifreq).Element(2, 2))
                    If Ratio.Re = 0 Then
                    Else
                        Beep()
                        Ireal = -1
                    End If
                End If
            End If
        Next

    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------


    'complex version of DOT (V.T*V)
    Function CDOT(ByRef V1 As ComplexMatrix, ByRef V2 As ComplexMatrix) As ComplexMatrix
        ' Sums products without conjugation; a size mismatch only shows a message box, and the
        ' loop still runs over V1's rows.
        Dim Sum As Complex = New Complex(0, 0)
        If V1.NRows <> V2.NRows Then MsgBox("V1.NRows<>V2.NRows !", MsgBoxStyle.Critical, "CalEng_mTRL:CDOT")
        If V1.NCols <> 1 Then MsgBox("V1.cols <> 1  !", MsgBoxStyle.Critical, "CalEng_mTRL:CDOT")
        If V2.NCols <> 1 Then MsgBox("V2.cols <> 1  !", MsgBoxStyle.Critical, "CalEng_mTRL:CDOT")

        For I As Integer = 1 To V1.NRows
            Sum += V1.Element(I, 1) * V2.Element(I, 1)
        Next
        CDOT = New ComplexMatrix(1, 1)
        CDOT.Element(1, 1) = Sum
    End Function

    ''' <summary>
    ''' Returns column sums as a column of NRows entries; for a one-column matrix only element (1,1)
    ''' is set, holding the total.
    ''' </summary>
    Function CSUM(ByRef Matrix As ComplexMatrix) As ComplexMatrix
        'calculate the sum of each column of a Matrix, return a column

        CSUM = New ComplexMatrix(Matrix.NRows, 1)
        Dim S As Complex
        For J As Integer = 1 To Matrix.NCols
            S = New Complex(0, 0)
            For I As Integer = 1 To Matrix.NRows
                S += Matrix.Element(I, J)
            Next
            CSUM.Element(J, 1) = S
        Next

    End Function

    '-------------------------------------------------------------------------------------------------------------------

#Region "CalEng_Interface"

    Public Shared ReadOnly Property Description() As String()
        Get
            Description = {"This eEngine is based on the Multiline TRL Calibration as implemented MultiCal, which was written by Alan Brook, Peter Hale and others.",
                          "",
                           "Allowed standard types:",
                           "",
                           "Thru - This two-port standard is usually the shortest line standard available. The initial reference plane is set at the center of the Thru by the symmetric Reflect standard.",
                           "",
                           "Line - Lines standards are generally of the same type as the Thru line but longer.",
                           "",
                           "Reflect - This standard consists of two symmetric one-port calibration standards with high reflection coefficients. They always come in pairs, with identical one-port standards on ports 1 and 2.",
                           "",
                           "Translated by Maria Stone and Ivan Frost. Interface by Peter Hale"}
        End Get
    End Property
    ''' <summary>
    ''' These names must match the Case labels in RunCalibration exactly; LengthNeeded is parallel
    ''' to this list, five entries each.
    ''' </summary>
    Public Shared ReadOnly Property StandardTypes() As String()
        Get
            StandardTypes = {"Thru", "Line (gamma unknown)", "Reflect (S11=S22)", "Isolation standard", "Switch terms"}
        End Get
    End Property
    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            LengthNeeded = {True, True, True, False, False}
        End Get
    End Property

    Public Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            MenuNeeded = False
        End Get
    End Property

    Public Shared ReadOnly Property WillForceValues() As Boolean
        Get
            WillForceValues = False
        End Get
    End Property
    Public Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            AlgorithmIsMultiport = False
        End Get
    End Property
    Public Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            AlgorithIsWaveRepresentation = False
        End Get
    End Property
    Public Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            AlgorithmIsOneport = False
        End Get
    End Property


    Public Sub CloseEngine() Implements CalibrationEngine1.CloseEngine
        'Does nothing
    End Sub
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList) Implements CalibrationEngine1.InitializeMenu

    End Sub


    '------------------------------------------------------------------------------------------------------------
    Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList) Implements CalibrationEngine1.RunCalibration

        Dim Lfix As RealMatrix
        Dim Gamrflat As ComplexMatrix, Eps_temp As Complex
        Dim I As Integer = 0

        ' An initializing run resizes InitialModels to the model count; the loop below fills it by
        ' model position.
        If MechanismList1.InitializeFlag Then ReDim InitialModels(myCalibrationModels.Count)

        ' Smeas is replaced by each standard's measured S-parameters in the loop below.
        Dim Smeas As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        Smeas.Vector(1) = MechanismList1.FrequencyList

        Smeas.InitializeAsSParams()
        Dim Length As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
        Dim S21Matrix As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")

        ' count # standards
        NReflects = 0
        ' Ignored models are skipped; isolation and switch-term entries are matched but not
        ' counted.
        NThrus = 0
        NLines = 0
        For I = 1 To myCalibrationModels.Count
            If myIgnoreCalibrationModels(I - 1) = False Then
                Select Case myCalibrationStdTypes(I - 1)
                    Case "Reflect (S11=S22)"
                        NReflects = NReflects + 1
                    Case "Thru"
                        NThrus = NThrus + 1
                    Case "Line (gamma unknown)"
                        NLines = NLines + 1
                    Case "Isolation standard"

                    Case "Switch terms"

                End Select
            End If
        Next


        '*********************************************************************************************************************************************
        'The original code was transfered only for all reflect standards  haven't tested yet for cases where Lt=0, Lr=0 (aka min-2 layout)
        If NReflects = 0 Or NThrus = 0 Or NLines = 0 Then
            ' Each kind is needed: Cmpa averages over reflects and Cmpbc needs the thru plus at
            ' least one line to form a pair.
            MechanismList1.FatalError = True
            MechanismList1.ErrorReport = "Error: Need at least one thru, one line, and one reflect standard."
            Return
        End If

        ' calculate total number of std measurements
        Dim Nstd As Integer = NLines + 1 + NReflects

        Dim W(Nstd) As RealMatrix, We(Nstd) As RealMatrix
        ' Only the thru slot is preallocated, because every thru is summed into it.
        W(NLines + 1) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        We(NLines + 1) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")

        Lfix = New RealMatrix(Nstd, 1, "")
        Gamrflat = New ComplexMatrix(Nstd, 1)
        Dim AddReflect As Integer = 0
        Dim AddThru As Integer = 0
        For Kcal As Integer = 1 To myCalibrationModels.Count
            If myIgnoreCalibrationModels(Kcal - 1) = False Then
                Dim SwitchCorrectedS As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                Select Case myCalibrationStdTypes(Kcal - 1)
                    Case "Reflect (S11=S22)", "Thru", "Line (gamma unknown)"
                        Smeas = myCalibrationMeasurements(Kcal - 1).getSParams(MechanismList1)
                        Smeas.DataType = ".s2p"
                        ' Initializing run: the definition is stored and the data only
                        ' switch-corrected. Later runs calibrate the data, add the change in the
                        ' standard's definition since then and uncalibrate, so the changed
                        ' definition shows in the measurement before it is solved again.
                        If MechanismList1.InitializeFlag Then
                            InitialModels(Kcal - 1) = Me.EquivalentDefinition(myCalibrationModels(Kcal - 1), MechanismList1, -1, -1)
                            SwitchCorrectedS = Smeas.SwitchTermCorrection(Smeas, MechanismList1)
                        Else
                            Smeas.Calibrate(MechanismList1, InternalCrosstalkModel)
                            Smeas += Me.EquivalentDefinition(myCalibrationModels(Kcal - 1), MechanismList1, -1, -1) - InitialModels(Kcal - 1)
                            Smeas.Vector(1) = MechanismList1.FrequencyList
                            Smeas.DataType = ".s2p"
                            Smeas.UnCalibrate(MechanismList1, InternalCrosstalkModel)

                            SwitchCorrectedS = Smeas.SwitchTermCorrection(Smeas, MechanismList1)
                        End If


                End Select
                Select Case myCalibrationStdTypes(Kcal - 1)
                    Case "Reflect (S11=S22)"
                        AddReflect = AddReflect + 1
                        W(NLines + 1 + AddReflect) = SwitchCorrectedS
                        We(NLines + 1 + AddReflect) = Me.EquivalentDefinition(myCalibrationModels(Kcal - 1), MechanismList1, -1, -1)
                        ' A reflect's defined coefficient comes from row 1 of its definition, the
                        ' first frequency, with columns 2 and 3 as real and imaginary parts.
                        Gamrflat.Element(NLines + 1 + AddReflect, 1) = toComplex(We(NLines + 1 + AddReflect).Element(1, 2), We(NLines + 1 + AddReflect).Element(1, 3))
                        ' Lengths are scaled by 100 before use.
                        Lfix.Element(NLines + 1 + AddReflect, 1) = (myCalibrationLengths(Kcal - 1).MechanismValue(MechanismList1) * 100)
                    Case "Thru"
                        ' Thru data, definitions and lengths are summed here and divided by NThrus
                        ' after the loop.
                        W(NLines + 1) += SwitchCorrectedS
                        We(NLines + 1) += Me.EquivalentDefinition(myCalibrationModels(Kcal - 1), MechanismList1, -1, -1)

                        Lfix.Element(NLines + 1, 1) += (myCalibrationLengths(Kcal - 1).MechanismValue(MechanismList1) * 100)
                    Case "Line (gamma unknown)"
                        AddThru = AddThru + 1
                        W(AddThru) = SwitchCorrectedS
                        We(AddThru) = Me.EquivalentDefinition(myCalibrationModels(Kcal - 1), MechanismList1, -1, -1)
                        Lfix.Element(AddThru, 1) = (myCalibrationLengths(Kcal - 1).MechanismValue(MechanismList1) * 100)
                End Select
            End If
        Next


        W(NLines + 1).DataType = ".s2p"
        We(NLines + 1).DataType = ".s2p"
        ' Columns 2-9 are averaged; column 1, the frequency, is rewritten from the list. Two thrus
        ' of length 0.001 give Lfix = (0.1 + 0.1)/2 = 0.1.
        For Ifreq As Integer = 1 To MechanismList1.FrequencyList.NRows
            For Index As Integer = 2 To 9
                W(NLines + 1).Element(Ifreq, Index) = W(NLines + 1).Element(Ifreq, Index) / NThrus
                We(NLines + 1).Element(Ifreq, Index) = We(NLines + 1).Element(Ifreq, Index) / NThrus
            Next
        Next
        Lfix.Element(NLines + 1, 1) = Lfix.Element(NLines + 1, 1) / NThrus
        W(NLines + 1).Vector(1) = MechanismList1.FrequencyList
        We(NLines + 1).Vector(1) = MechanismList1.FrequencyList

        'Initializing ...
        '
        Dim A As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 2)
        ' Starting values: A and R of 1, B and Cp of 0.
        A.Fill(toComplexReal(1))
        Dim B As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 2)
        B.Fill(toComplexReal(0))
        Dim R As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 2)
        R.Fill(toComplexReal(1))
        Dim Cp As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 2)
        Cp.Fill(toComplexReal(0))
        Dim stdev As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
        Dim Zeff As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
        Dim Stdeveff As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
        ' FIT receives permittivities, column 1 the fitted value and later columns one per line
        ' pair; Cal12tier takes it as Eps, stdev as Phase and Zeff as Prop.
        Dim FIT As New ComplexMatrix(MechanismList1.FrequencyList.NRows, NLines + 1)

        CapFromFrontPanel = MechanismList1.TLCapacitance
        CapFromFrontPanel *= 10 ^ 10


        Sign_tol = MechanismList1.SIGN_TOL
        Eps_temp = New Complex(MechanismList1.EpsEffR, MechanismList1.EpsEffI)

        Dim Lrefset As Double = MechanismList1.ReferencePlaneTranslation
        Dim Zrefset As Double = 50
        ' A zero capacitance makes Zrefset 0, which skips Ztrans in Cal12tier.
        If CapFromFrontPanel = 0 Then Zrefset = 0
        Call Cal12tier(MechanismList1.FrequencyList, Lfix, stdev, Lrefset, Zrefset, W, Gamrflat, Eps_temp, A, B, Cp, R, FIT, Zeff, Stdeveff, 0, MechanismList1, NReflects)

        Dim NeedsSecondAdapt As Integer = 0
        ' Second-tier mode passes 2 to Cmpsadapt as Caltype.
        If MechanismList1.SecondtierCalibration Then NeedsSecondAdapt = 2

        Dim Lfixture As New RealMatrix(2, 1, "")
        Lfixture.Element(1, 1) = MechanismList1.FixtureLength1
        Lfixture.Element(2, 1) = MechanismList1.FixtureLength2

        Dim S(MechanismList1.FrequencyList.NRows) As ComplexMatrix

        For Ifreq As Integer = 1 To MechanismList1.FrequencyList.NRows
            S(Ifreq) = New ComplexMatrix(2, 3)
        Next

        Call Cmpsadapt(A, B, Cp, R, S, MechanismList1.FrequencyList, Lfixture, NeedsSecondAdapt)
        Dim InvertS As ComplexMatrix, JumpS As ComplexMatrix

        For Ifreq As Integer = 1 To MechanismList1.FrequencyList.NRows
            'get inverse S parameters and renormalized inverse S parameters
            InvertS = New ComplexMatrix(2, 2)
            ' InvertS is port 1's box with equal transmission terms sqrt(A1(1 - B1·Cp1)); JumpS is
            ' port 2's.
            InvertS.Element(1, 1) = B.Element(Ifreq, 1) : InvertS.Element(2, 2) = -Cp.Element(Ifreq, 1) * A.Element(Ifreq, 1)
            InvertS.Element(2, 1) = Sqrt(A.Element(Ifreq, 1) * (toComplexReal(1) - B.Element(Ifreq, 1) * Cp.Element(Ifreq, 1)))
            InvertS.Element(1, 2) = InvertS.Element(2, 1)

            'Renormalize S by reversing and reversing the ports
            JumpS = New ComplexMatrix(2, 2)
            JumpS.Element(1, 1) = B.Element(Ifreq, 2) : JumpS.Element(2, 2) = -Cp.Element(Ifreq, 2) * A.Element(Ifreq, 2)

            ' Two estimates of the same factor; opposite signs are reported, and their average
            ' scales port 2's transmission.
            Dim InferedS12 As Complex = R.Element(Ifreq, 1) * (toComplexReal(1) - B.Element(Ifreq, 2) * Cp.Element(Ifreq, 2)) / A.Element(Ifreq, 1)
            Dim InvertedS21 As Complex = A.Element(Ifreq, 2) / (R.Element(Ifreq, 2) * (toComplexReal(1) - B.Element(Ifreq, 1) * Cp.Element(Ifreq, 1)))

            If (InferedS12 / InvertedS21).Re() < 0 Then
                MechanismList1.ErrorReport = "Sign discrepancy in r1/r2 at " & MechanismList1.FrequencyList.Element(Ifreq, 1).ToString & " GHz!"
            End If

            Dim S21TimesUnknownTerms As Complex = 0.5 * (InferedS12 + InvertedS21)

            JumpS.Element(2, 1) = S21TimesUnknownTerms * InvertS.Element(2, 1)
            ' (A2 + S11·S22)/S21 = A2(1 - B2·Cp2)/S21, so S12·S21 equals A2(1 - B2·Cp2).
            JumpS.Element(1, 2) = (A.Element(Ifreq, 2) + JumpS.Element(1, 1) * JumpS.Element(2, 2)) / JumpS.Element(2, 1)

            'sign initialization: the phase threshold is defined as -2*pi*L*fo.

            Dim temp_phase As Double
            ' First run in second-tier mode: the sign is set by the delay -2π·f·L/c, f scaled by
            ' 10^9 and L by 0.01. If (Arg(S21) - phase)/π rounds to an odd integer both boxes
            ' flip; Arg 2.9 with phase -0.2 gives 0.99, rounded 1, so they flip.
            If First Then
                If MechanismList1.SecondtierCalibration Then
                    temp_phase = -2 * Math.PI * MechanismList1.FrequencyList.Element(Ifreq, 1) * 10 ^ 9 * Lfixture.Element(1, 1) * 0.01 / 299792458.0
                    If Math.Abs(CLng((Arg(InvertS.Element(2, 1)) - temp_phase) / Math.PI)) Mod 2 = 1 Then
                        InvertS.Element(1, 2) = -InvertS.Element(1, 2) : InvertS.Element(2, 1) = -InvertS.Element(2, 1)
                        JumpS.Element(1, 2) = -JumpS.Element(1, 2) : JumpS.Element(2, 1) = -JumpS.Element(2, 1)
                    End If

                    temp_phase = -2 * Math.PI * MechanismList1.FrequencyList.Element(Ifreq, 1) * 10 ^ 9 * Lfixture.Element(2, 1) * 0.01 / 299792458.0
                    ' Port 2's terms are only checked against the delay, not flipped.
                    If (JumpS.Element(1, 2) / Exp(toComplex(0, temp_phase))).Re < 0 Then
                        MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(1,2) at " & MechanismList1.FrequencyList.Element(Ifreq, 1).ToString & " GHz!"
                    End If

                    If (JumpS.Element(2, 1) / Exp(toComplex(0, temp_phase))).Re < 0 Then
                        MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(2,1) at " & MechanismList1.FrequencyList.Element(Ifreq, 1).ToString & " GHz!"
                    End If


                End If
            Else
                ' Later runs align port 1's transmission sign with the solution cached on the
                ' first run, flipping both boxes together; port 2 mismatches are only reported,
                ' and ErrorReport keeps just the last message.
                Dim CashedS12 As Complex = New Complex(MechanismList1.PreSolution_Cashed.Element(Ifreq, 6), MechanismList1.PreSolution_Cashed.Element(Ifreq, 7))
                Dim CashedJumpS12 As Complex = New Complex(MechanismList1.PreSolution_Cashed.Element(Ifreq, 16), MechanismList1.PreSolution_Cashed.Element(Ifreq, 17))
                Dim CashedJumpS21 As Complex = New Complex(MechanismList1.PreSolution_Cashed.Element(Ifreq, 28), MechanismList1.PreSolution_Cashed.Element(Ifreq, 29))
                If (InvertS.Element(1, 2) / CashedS12).Re() < 0 Then
                    InvertS.Element(1, 2) = -InvertS.Element(1, 2) : InvertS.Element(2, 1) = -InvertS.Element(2, 1)
                    JumpS.Element(1, 2) = -JumpS.Element(1, 2) : JumpS.Element(2, 1) = -JumpS.Element(2, 1)
                End If
                If (JumpS.Element(1, 2) / CashedJumpS12).Re < 0 Then
                    MechanismList1.ErrorReport = "Sign discrepancy in preturbed S2(1,2) at " & MechanismList1.FrequencyList.Element(Ifreq, 1).ToString & " GHz!"
                End If

                If (JumpS.Element(2, 1) / CashedJumpS21).Re < 0 Then
                    MechanismList1.ErrorReport = "Sign discrepancy in preturbed S2(2,1) at " & MechanismList1.FrequencyList.Element(Ifreq, 1).ToString & " GHz!"
                End If
            End If


            ' The boxes sit on ports 1-3 and 2-4 of a four-port matrix per frequency.
            Dim Sresult As New ComplexMatrix(4, 4)
            Sresult.Element(1, 1) = InvertS.Element(1, 1) : Sresult.Element(3, 3) = InvertS.Element(2, 2)
            Sresult.Element(1, 3) = InvertS.Element(2, 1) : Sresult.Element(3, 1) = InvertS.Element(2, 1)
            Sresult.Element(2, 2) = JumpS.Element(1, 1) : Sresult.Element(4, 4) = JumpS.Element(2, 2)
            Sresult.Element(2, 4) = JumpS.Element(1, 2) : Sresult.Element(4, 2) = JumpS.Element(2, 1)

            S21Matrix.SMatrix(Ifreq) = Sresult

        Next

        S21Matrix.Vector(1) = MechanismList1.FrequencyList
        MechanismList1.PreSolution = S21Matrix

        ' store values
        Dim EpsMatrix As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, "")
        ' The stored effective permittivity is FIT column 1, the least-squares value from Cmpbc.
        EpsMatrix.Vector(1) = MechanismList1.FrequencyList
        EpsMatrix.Vector(2) = FIT.VectorRealPart(1)
        EpsMatrix.Vector(3) = FIT.VectorImagPart(1)
        MechanismList1.EpsEff = EpsMatrix

        ' save cashed values after run (save an initial run for later use)
        If First Then MechanismList1.StoreValuesToCash()

        ' Cleared after caching, so every later run aligns its signs with the cache.
        First = False
    End Sub
#End Region

End Class
