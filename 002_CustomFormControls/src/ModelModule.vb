' Builds the model object chosen by three saved selection indices in an XML model document, and
' supplies the microwave helper math for two-port and rectangular-waveguide calculations. myModel
' only reads the document and constructs objects; it calls none of the helpers. The helpers keep
' no shared state and return results either as a 2x2 ComplexMatrix or through ByRef arguments.
' LambdaG_Meters builds on Lambda0_Meters, and both RoundCorners and HeightOffset_Hunter depend on
' LambdaG_Meters, so lengths go in metres and frequencies in GHz throughout.
Imports Complex_Number_Class

Partial Module ModelModule


    'Create the model selected in the model document
    Public Function myModel(ByVal Doc As Xml.XmlDocument, ByVal DLLPath As String) As Object
        ' Reads the SelectedIndex attributes of the ModelGroup, ModelOrigin and ModelType nodes
        ' under /Model/Controls, then dispatches on group, then origin, then type. All three nodes
        ' must exist, because GetAttribute is called on the SelectSingleNode result with no check;
        ' a missing attribute gives an empty string, which Val turns into 0.
        Dim nRoot As Xml.XmlElement
        nRoot = Doc.DocumentElement
        Dim xmlPerm As Xml.XmlElement
        Dim ModelGroup As Integer
        Dim ModelOrigin As Integer
        Dim ModelType As Integer

        xmlPerm = nRoot.SelectSingleNode("/Model/Controls/ModelGroup")
        ModelGroup = Val(xmlPerm.GetAttribute("SelectedIndex"))

        xmlPerm = nRoot.SelectSingleNode("/Model/Controls/ModelOrigin")
        ModelOrigin = Val(xmlPerm.GetAttribute("SelectedIndex"))

        xmlPerm = nRoot.SelectSingleNode("/Model/Controls/ModelType")
        ModelType = Val(xmlPerm.GetAttribute("SelectedIndex"))

        ' Any combination that reaches a MsgBox still returns this RWG_Height instance, so the
        ' caller cannot tell from the returned object alone that the selection was invalid.
        myModel = New RWG_Height()

        Select Case ModelGroup
            Case 0
                ' Origin -1 and 0 are accepted alike in every group. This group has no Else
                ' branch, so any other origin returns the default model without showing a message.
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Generic
                    Select Case ModelType
                        ' Type indices are positional and are stored in documents as numbers, so
                        ' inserting a Case in the middle of any list changes which class every
                        ' later stored index builds; for example, ModelType 9 here yields
                        ' Generic_TransmissionLine.
                        Case 0
                            myModel = New Generic_Short()
                        Case 1
                            myModel = New Generic_Open()
                        Case 2
                            myModel = New Generic_Load()
                        Case 3
                            myModel = New Generic_Thru()
                        Case 4
                            myModel = New Generic_Identity()
                        Case 5
                            myModel = New Generic_AirLine()
                        Case 6
                            myModel = New Generic_ShuntC()
                        Case 7
                            myModel = New Generic_SeriesL()
                        Case 8
                            myModel = New Generic_ImpedanceTransform()
                        Case 9
                            myModel = New Generic_TransmissionLine()
                        Case 10
                            myModel = New Generic_HPReflect_Elsavex()
                        Case 11
                            myModel = New Generic_SeriesC()
                        Case 12
                            myModel = New Generic_ShuntL()
                        Case 13
                            myModel = New Generic_ShuntLC()
                        Case 14
                            myModel = New Generic_SeriesLC()
                        Case 15
                            myModel = New Generic_Attenuator()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select

                End If
            Case 1
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Coaxial
                    Select Case ModelType
                        Case 0
                            myModel = New Coaxial_TransmissionLine()
                        Case 1
                            myModel = New Coaxial_fingers()
                        Case 2
                            myModel = New Coaxial_gap()
                        Case 3
                            myModel = New Coaxial_TransmissionLine_With_Gaps()
                        Case 4
                            myModel = New Coaxial_Short()
                        Case 5
                            myModel = New Coaxial_Step()
                        Case 6
                            myModel = New Coaxial_Short_With_Gap_Gardaren()
                        Case 7
                            myModel = New Coaxial_TransmissionLine_With_Gaps2()
                        Case 8
                            myModel = New Coaxial_SlidingLoad()

                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 2

                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Rectangular Wave Guide
                    Select Case ModelType
                        Case 0
                            myModel = New RWG_Height()
                        Case 1
                            myModel = New RWG_Width()
                        Case 2
                            myModel = New RWG_HeightOffset()
                        Case 3
                            myModel = New RWG_WidthOffset()
                        Case 4
                            myModel = New RWG_WidthHeightOffset()
                        Case 5
                            myModel = New RWG_AngleOffset()
                        Case 6
                            myModel = New RWG_Offset()
                        Case 7
                            myModel = New RWG_Match()
                        Case 8
                            myModel = New RWG_BurrsMatch()
                        Case 9
                            myModel = New RWG_Open()
                        Case 10
                            myModel = New RWG_BurrsOpen()
                        Case 11
                            myModel = New RWG_PinError()
                        Case 12
                            myModel = New RWG_RoundCorner()
                        Case 13
                            myModel = New RWG_RoundedOffset()
                        Case 14
                            myModel = New RWG_TwoPinCorrelatedOffset()
                        Case 15
                            myModel = New RWG_RingCenteredCorrelatedOffset()
                        Case 16
                            myModel = New RWG_ImpedanceNormalization()

                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 3
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Microstrip
                    Select Case ModelType
                        Case 0
                            ' Type 0 in both the Microstrip and Coplanar groups reuses
                            ' Generic_TransmissionLine, so that class can be reached from three
                            ' group and type pairs.
                            myModel = New Generic_TransmissionLine()
                        Case 1
                            myModel = New Microstrip_ProbePlacement()
                        Case 2
                            myModel = New Microstrip_TransmissionLine()
                        Case 3
                            myModel = New Microstrip_Open()
                        Case 4

                            myModel = New Microstrip_Via_Short()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 4

                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Coplanar Wave Guide
                    Select Case ModelType
                        Case 0
                            myModel = New Generic_TransmissionLine()
                        Case 1
                            myModel = New CPW_TransmissionLine()
                        Case 2
                            myModel = New CPW_TransmissionLineRad0()
                        Case 3
                            myModel = New CPW_TransmissionLineRad1()
                        Case 4
                            myModel = New CPW_TransmissionLineRad2()
                        Case 5
                            myModel = New CPW_ProbePlacement()
                        Case 6
                            myModel = New CPW_Short()

                        Case 7
                            myModel = New CPW_Open()

                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If

            Case 5
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Misc
                    Select Case ModelType
                        Case 0
                            myModel = New Dummy()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 6
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Coupling Parameters
                    Select Case ModelType
                        Case 0
                            myModel = New Coupling_Y_Parameter()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 7
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Antenna - Spacing
                    Select Case ModelType
                        Case 0
                            myModel = New Antenna_Separation()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 8
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Noise
                    Select Case ModelType
                        Case 0
                            myModel = New Noise_White()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 9
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'Operator
                    Select Case ModelType
                        Case 0
                            myModel = New Operator_Invert()
                        Case 1
                            myModel = New Operator_Reverse()
                        Case 2
                            myModel = New Operator_Calibrate_TwoTier()
                        Case 3
                            myModel = New Operator_UnCalibrate_TwoTier()
                        Case 4
                            myModel = New Operator_Calibrate_Conventional()
                        Case 5
                            myModel = New Operator_UnCalibrate_Conventional()
                        Case Else
                            MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                    End Select
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If
            Case 10
                If (ModelOrigin = -1) OrElse (ModelOrigin = 0) Then 'User
                    ' User models are requested by a class name built from the one-based type
                    ' number: ModelType 0 asks for "UserDLL.UserDLL1" and ModelType 2 for
                    ' "UserDLL.UserDLL3", looked up in the file at DLLPath. Whatever
                    ' GetObjectInDLL returns replaces the default, and ModelType has no range
                    ' check here.
                    myModel = GetObjectInDLL("UserDLL.UserDLL" & (ModelType + 1).ToString, DLLPath)
                Else
                    MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")
                End If

            Case Else
                ' Any group index outside 0..10 lands here.
                MsgBox("Internal error: Model group " & ModelGroup.ToString & " Model orgin: " & ModelOrigin.ToString & " Model type: " & ModelType.ToString & " does not exist!", vbOKOnly + vbExclamation, "Model-type selection error")

        End Select

    End Function


    ''
    ' Return the 2x2 complex S parameters of a shunt admittance
    Private Function SParams_B_Y0(ByVal B_Y0 As Double) As ComplexMatrix
        'Normalized B_Y0===>(B/Y0)
        Dim tempS As New ComplexMatrix(2, 2)
        ' Lossless shunt susceptance b = B/Y0 across a matched line: S11 = S22 = -jb/(2+jb) and
        ' S21 = S12 = 2/(2+jb). With b = 0 this gives S11 = 0 and S21 = 1, so the discontinuity is
        ' invisible. With b = 2 it gives S11 = -0.5-0.5j and S21 = 0.5-0.5j, whose squared
        ' magnitudes sum to 1.
        tempS.Element(1, 1) = toComplex(0, -B_Y0) / toComplex(2, B_Y0)
        tempS.Element(2, 2) = tempS.Element(1, 1)
        tempS.Element(2, 1) = toComplexReal(2.0) / toComplex(2.0, B_Y0)
        tempS.Element(1, 2) = tempS.Element(2, 1)
        SParams_B_Y0 = tempS
    End Function


    ''' <summary>
    ''' Two-port for a step from the reference impedance to the normalized impedance Z_Z0. Port 1
    ''' sees Γ = (z-1)/(z+1), and the transmission follows from Γ so that the matrix stays
    ''' symmetric.
    ''' </summary>
    Public Function SParams_Impedance(ByVal Z_Z0 As Complex) As ComplexMatrix
        Dim ReflectionCoeff As New Complex
        ' For z = 2, Γ = 1/3, and for z = 1, Γ = 0, which makes the matrix a perfect thru.
        ReflectionCoeff = (Z_Z0 - toComplex(1.0#, 0.0#)) / (Z_Z0 + toComplex(1.0#, 0.0#))
        Dim Result As New ComplexMatrix(2, 2)
        Result.Element(1, 1) = ReflectionCoeff
        ' Port 2 looks at the same step from the other side, so its reflection has the opposite
        ' sign: -1/3 for z = 2.
        Result.Element(2, 2) = -Result.Element(1, 1)
        ' Transmission is the square root of 1-Γ², so |S11|² + |S21|² = 1 for real Γ. For z = 2
        ' this is sqrt(8/9), about 0.943.
        Result.Element(2, 1) = Sqrt(1.0# - ReflectionCoeff * ReflectionCoeff)
        Result.Element(1, 2) = Result.Element(2, 1)
        SParams_Impedance = Result
    End Function


    ''' <summary>
    ''' Guide wavelength λg = λ0/sqrt(1-(λ0/2a)²), with the cutoff set by 2a. For a = 0.02286 m at
    ''' 10 GHz, λ0/2a ≈ 0.6557, so λg ≈ 0.03971 m. At or below cutoff (λ0 ≥ 2a), the root is of zero
    ''' or a negative number, and the result is infinity or NaN.
    ''' </summary>
    Private Function LambdaG_Meters(ByVal a As Double, ByVal FGHz As Double) As Double
        Dim result As Double
        result = (Lambda0_Meters(FGHz)) / Math.Sqrt(1 - (Lambda0_Meters(FGHz) / (2 * a)) ^ 2)
        LambdaG_Meters = result
    End Function

    ''' <summary>
    ''' Free-space wavelength in metres: the speed of light in m/s divided by the frequency
    ''' converted from GHz to Hz. For example, 10 GHz gives about 0.02998 m, and FGHz = 0 yields
    ''' infinity.
    ''' </summary>
    Private Function Lambda0_Meters(ByVal FGHz As Double) As Double
        Dim result As Double
        Dim Freq As Double
        Dim temp As Double
        Dim c As Double

        c = 2.99792458E+08
        temp = 1.0E+9
        Freq = FGHz * temp
        result = c / Freq
        Lambda0_Meters = result
    End Function

    ''' <summary>
    ''' Returns three corrections for a guide of size a by b whose corners are rounded by the r
    ''' argument: a normalized impedance, a bulk susceptance and an effective guide wavelength, all
    ''' through ByRef. With r = 0 they reduce to Z = 1, B = 0 and λg_eff = LambdaG_Meters(a, FGHz),
    ''' so a square guide passes through unchanged.
    ''' </summary>
    Private Sub RoundCorners(ByRef Z_Z0_effective As Double, ByRef B_Y0_effective As Double, ByRef LambdaG_effective As Double, ByVal r As Double, ByVal a As Double, ByVal b As Double, ByVal FGHz As Double)

        '{*********************************************************************************************************************}
        '{   Comment:         Create round-corner-rectangular-container                                                       }
        '{   Log:      06.10.2003  Log and Header were added, Modified                                                         }
        '{   Ref:             Round-Corner Partial Reflection Coefficient (Reference 36)                                      }
        '{                    Round-Corner Phase Delay (Reference 36,37)                                                      }
        '{                    Round-Corner Bulk Susceptance Normalized to Y0 (Reference 36).                                  }
        '{*********************************************************************************************************************}
        Dim R1 As Double
        ' d_Temp holds (λg/a)² · r²/(ab) · (4-π)/8. The quantity r²(4-π) is the area cut away by
        ' four quarter-circle corners of radius r, so r²(4-π)/(ab) is that area as a fraction of
        ' the a·b cross-section.
        Dim d_Temp As Double


        '(*
        ' Elias A. Hunter
        ' Waveguide Handbook
        ' IEE Electromagnetic Waves Series 38
        ' Formulas on  Page 405
        '*)

        d_Temp = Math.Pow((LambdaG_Meters(a, FGHz) / a), 2) * (r ^ 2 / (a * b)) * ((4 - Math.PI) / 8)

        ' For d = 0.01 the impedance is about 1.0202, and d approaching 1 drives the denominator
        ' to zero.
        Z_Z0_effective = (1.0# + d_Temp) / (1.0# - d_Temp)


        ' R1 replaces 2a in the cutoff term. It is 2a shrunk by the removed-area fraction, so the
        ' next line is the LambdaG_Meters formula with a smaller effective width, which gives a
        ' longer guide wavelength.
        R1 = 2 * a * (1 - r * r * (4 - Math.PI) / (a * b))
        LambdaG_effective = Lambda0_Meters(FGHz) / Math.Sqrt(1 - (Lambda0_Meters(FGHz) / R1) ^ 2)
        ' The bulk susceptance is negative, scales with λg/a and with the area fraction to the
        ' power 1.3, and is exactly 0 when r = 0.
        B_Y0_effective = -0.305 * (LambdaG_Meters(a, FGHz) / a) * Math.Pow(((r * r) / (a * b)), 1.3)

    End Sub
    ''' <summary>
    ''' Attenuation constant of the lowest mode from conductor loss, returned in alpha: Rs(2b·kc² +
    ''' a·k²)/(a·b·β·k·η0), with β = sqrt(k²-kc²). The result is in nepers per metre when a and b
    ''' are in metres. Below cutoff (k &lt; kc), the square root yields NaN.
    ''' </summary>
    Private Sub GAMMA_Loss(ByRef alpha As Double, ByVal Loss_Val As Double, ByVal a_Ideal As Double, ByVal b_Ideal As Double, ByVal FGHz As Double)
        Dim sigma As Double
        Dim mu_Const As Double
        Dim eps_Const As Double
        Dim freq As Double
        Dim alpha_c As Double
        Dim alpha_d As Double
        Dim imp_0 As Double
        Dim kc As Double

        sigma = 58000000
        ' Free-space permeability and permittivity in SI units, so imp_0 below comes out near
        ' 376.7 Ω.
        mu_Const = (4 * Math.PI * 1.0E-07)
        eps_Const = 8.854187817E-12
        freq = FGHz * 1.0E+09 '(* convert GHz to Hz    *)

        ' alpha_c is the surface resistance sqrt(ωμ0·Loss_Val/(2σ)). Loss_Val divides the
        ' conductivity, so Loss_Val = 2 raises the final alpha by √2. The next lines set alpha_d
        ' to ω·sqrt(μ0ε0), the free-space wavenumber k, and kc to π/a_Ideal.
        alpha_c = Math.Sqrt(((2.0# * Math.PI) * freq * mu_Const) / (2.0# * sigma / Loss_Val))

        '(* Attenuation due to losses in conductor *)
        alpha_d = 2.0# * Math.PI * freq * Math.Sqrt(mu_Const * eps_Const)

        '(*Dielectric Attenuation *)
        imp_0 = Math.Sqrt(mu_Const / eps_Const)

        '(*Impedance intrinsic   *)
        kc = (Math.PI / a_Ideal)
        ' The formula is split over two assignments: this one divides the surface resistance by
        ' a·b·β·k·η0, and the next multiplies by 2b·kc² + a·k². Both lines must stay together and
        ' in this order.
        alpha = alpha_c / ((a_Ideal * b_Ideal) * Math.Sqrt(alpha_d * alpha_d - kc * kc) * alpha_d * imp_0)

        'Hunter's formula
        alpha = alpha * ((2.0# * b_Ideal * kc * kc) + (a_Ideal * alpha_d * alpha_d))
    End Sub

    '***************************************************************************************************

    Private Sub WidthOffset_Hunter(ByRef B_Y0_effective As Double, ByVal a_Offset As Double, ByVal a_Ideal As Double, ByVal b_Ideal As Double, ByVal FGHz As Double)

        ' Curve-fit susceptance for a width offset, returned in B_Y0_effective. C =
        ' 10^(A·log10|Δa/a| + B) = 10^B · |Δa/a|^A, where A and B are cubics in x = a/λ0 - 0.7.
        ' Callers must note that the argument order (a_Offset, a_Ideal, b_Ideal) differs from
        ' HeightOffset_Hunter's (b_Offset, b_Ideal, a_Ideal).
        Dim a As Double()
        Dim b As Double()
        Dim i As Integer
        Dim Lambda_naught As Double
        Dim LambdaRatio As Double
        Dim d As Double
        Dim delta_A_Over_A As Double
        Dim fitvalA As Double
        Dim FitvalB As Double
        Dim CorrectionValue As Double
        ReDim a(3)
        ReDim b(3)

        '(************************************************************************************************************************************************)
        '(*Now compute correction factor, based on curve fit (PLOT 2D processor #4 has the plots and error metric analysis)                             *)
        '(*Hunter's Curve fit Correction                                                                                                                 *)
        '(*See page 447 - #6.12 Hunters Waveguide Handbook for originals of these coefficients                                                 *)
        '(************************************************************************************************************************************************)
        Lambda_naught = Lambda0_Meters(FGHz)
        ' The fit variable uses the free-space wavelength; the height fit below uses the guide
        ' wavelength instead.
        LambdaRatio = a_Ideal / Lambda_naught
        'Shift parameter - Optimize this to get the right (good) answer
        d = 0.7
        delta_A_Over_A = modComplexFunctions.Abs(a_Offset / a_Ideal)
        ' Entry i of each array multiplies x^i in the loop below, so a(0) and b(0) are the
        ' constant terms.
        a(0) = 1.75
        a(1) = -0.332
        a(2) = -2.71
        a(3) = -3.57
        b(0) = 0.635
        b(1) = -1.562
        b(2) = 0.44
        b(3) = -7.63
        'Calculate the correction factor
        B_Y0_effective = 0
        If (a_Offset <> 0.0#) Then
            fitvalA = 0
            FitvalB = 0
            For i = 0 To 3
                ' Example: for a = 0.02286 m at 10 GHz, x ≈ 0.0625, giving A ≈ 1.718 and B ≈
                ' 0.537.
                fitvalA = fitvalA + a(i) * (LambdaRatio - d) ^ i
                FitvalB = FitvalB + b(i) * (LambdaRatio - d) ^ i
            Next
            ' Continuing the example with Δa/a = 0.01, the exponent is about 1.718·(-2) + 0.537 ≈
            ' -2.898, so C ≈ 0.00126.
            CorrectionValue = 10 ^ ((fitvalA * Math.Log10(delta_A_Over_A)) + FitvalB)
            ' In the example, B/Y0 = -2C/sqrt(1-C²) ≈ -0.00253. A C of 1 or more makes the root
            ' zero or negative, giving infinity or NaN.
            B_Y0_effective = (-2.0# * (CorrectionValue) / Math.Sqrt(1 - (CorrectionValue) * (CorrectionValue)))

        End If
    End Sub
    '***************************************************************************************************


    Private Sub HeightOffset_Hunter(ByRef B_Y0_effective As Double, ByVal b_Offset As Double, ByVal b_Ideal As Double, ByVal a_Ideal As Double, ByVal FGHz As Double)
        ' Same fit structure as WidthOffset_Hunter, but x = b/λg - 0.3, with λg from
        ' LambdaG_Meters on the broad dimension, and the resulting susceptance is positive.
        Dim a As Double()
        Dim b As Double()
        Dim i As Integer
        Dim Lambda_guide As Double
        Dim LambdaRatio As Double
        Dim d As Double
        Dim delta_A_Over_A As Double
        Dim fitvalA As Double
        Dim FitvalB As Double
        Dim CorrectionValue As Double
        ReDim a(3)
        ReDim b(3)

        '(************************************************************************************************************************************************)
        '(*Now compute correction factor, based on curve fit (PLOT 2D processor #4 has the plots and error metric analysis)                             *)
        '(*Hunter's Curve fit Correction                                                                                                                 *)
        '(*See page 447 - #6.12 Hunters Waveguide Handbook for originals of these coefficients                                                 *)
        '(************************************************************************************************************************************************)
        Lambda_guide = LambdaG_Meters(a_Ideal, FGHz)
        ' Example: a = 0.02286 m and b = 0.01016 m at 10 GHz give λg ≈ 0.03971 m and x ≈ -0.0441,
        ' so A ≈ 1.822 and B ≈ 0.199.
        LambdaRatio = b_Ideal / Lambda_guide
        'Shift parameter - Optimize this to get the right (good) answer
        d = 0.3
        delta_A_Over_A = modComplexFunctions.Abs(b_Offset / b_Ideal)
        ' With a(3) = 0, the exponent fit A is only quadratic in x.
        a(0) = 1.833
        a(1) = 0.276
        a(2) = 0.73
        a(3) = 0

        b(0) = 0.293
        b(1) = 2.133
        b(2) = 0.78
        b(3) = 19.69

        'Calculate the correction factor
        B_Y0_effective = 0
        ' The zero-offset guard again keeps log10 away from 0.
        If (b_Offset <> 0.0#) Then
            fitvalA = 0
            FitvalB = 0
            For i = 0 To 3
                fitvalA = fitvalA + a(i) * (LambdaRatio - d) ^ i
                FitvalB = FitvalB + b(i) * (LambdaRatio - d) ^ i
            Next
            ' With Δb/b = 0.01 in the example, the exponent is about 1.822·(-2) + 0.199 ≈ -3.446,
            ' so C ≈ 0.000358.
            CorrectionValue = 10 ^ (fitvalA * Math.Log10(delta_A_Over_A) + FitvalB)
            ' This gives about +0.000717 in the example, the opposite sign to the width-offset
            ' result for the same form of C.
            B_Y0_effective = 2.0 * (CorrectionValue) / Math.Sqrt(1 - (CorrectionValue) * (CorrectionValue))
        End If
    End Sub


End Module
