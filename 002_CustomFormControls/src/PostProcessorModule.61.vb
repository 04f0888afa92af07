' Computes, for each frequency, a receiver-calibrated field value and a one-port reflection for a
' three-port coupler that is fed by a source, with an antenna chain on one coupler port and a
' receiver chain on another. The inputs arrive as eight S-parameter or spectrum tables in
' MechValues. Each is checked for file type and column count, and the adapter tables are cascaded
' with the antenna and receiver terminations. Any failed check sets ErrorReport and FatalError on
' the mechanism list and returns early. Three pull-down selections held by the class pick the
' coupler port order, which receiver gamma columns are used, and the source column and output
' shape.
Imports Complex_Number_Class

Partial Public Module PostProcessorModule
    Partial Public Class Post_ReceiverCalibratesRadiatingSource

        ''' <summary>
        ''' MechValues is read by position: 0 antenna adapter, 1 receiver adapter, 2 coupler, 3
        ''' antenna, 4 receiver spectrum, 5 receiver gamma, 6 receiver response spectrum, 7 source.
        ''' Each is fetched through getSParams and cast to RealMatrix, so each slot must yield one.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' i1, i2 and i3 are the coupler ports driven by the source, facing the antenna chain
            ' and facing the receiver chain. Any selection outside 1 to 5 keeps the order 1, 2, 3.
            Dim i1 As Integer = 1
            Dim i2 As Integer = 2
            Dim i3 As Integer = 3
            ' Each case is one of the five other permutations. For example, selection 3 gives i1 =
            ' 2, i2 = 3, i3 = 1, so the source is on coupler port 2, the antenna chain on port 3
            ' and the receiver chain on port 1.
            Select Case myPullDownSelection3
                Case 1
                    i1 = 1
                    i2 = 3
                    i3 = 2
                Case 2
                    i1 = 2
                    i2 = 1
                    i3 = 3
                Case 3
                    i1 = 2
                    i2 = 3
                    i3 = 1
                Case 4
                    i1 = 3
                    i2 = 1
                    i3 = 2
                Case 5
                    i1 = 3
                    i2 = 2
                    i3 = 1
            End Select

            ' An all-ones column with one row per frequency, returned in place of a result
            ' whenever an input check fails.
            Dim LNorm As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            For i As Integer = 1 To LNorm.NRows
                LNorm.Element(i, 1) = 1.0
            Next

            Dim LSource As Complex_Number_Class.RealMatrix
            ' The coupler must be a three-port table; only its DataType is checked here, not its
            ' column count.
            LSource = DirectCast(MechValues(2).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            If LSource.DataType <> ".s3p" Then
                MechanismList1.ErrorReport = "Coupler S-paraemters must be .s3p file type."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If

            Dim GammaAntenna As Complex_Number_Class.RealMatrix
            GammaAntenna = DirectCast(MechValues(3).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            ' Nine columns are frequency plus four real/imaginary pairs, the layout of a two-port
            ' table.
            If GammaAntenna.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the antenna S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            ElseIf GammaAntenna.DataType <> ".s2p" Then
                MechanismList1.ErrorReport = "The antenna S-Parameters must have type .s2p."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If

            Dim LAntenna As Complex_Number_Class.RealMatrix
            LAntenna = DirectCast(MechValues(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            If LAntenna.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the antenna adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            ElseIf LAntenna.DataType <> ".s2p" Then
                MechanismList1.ErrorReport = "The antenna adapter S-Parameters must have type .s2p."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If
            Dim LAntennaFixtureLoss As Complex_Number_Class.RealMatrix
            ' Cascading the adapter with the antenna gives one two-port whose
            ' SMatrix(i).Element(1,1) is used below as the termination on coupler port i2.
            LAntennaFixtureLoss = LAntenna.CascadeSParameters(GammaAntenna)

            Dim LRcvrAdapter As Complex_Number_Class.RealMatrix
            LRcvrAdapter = DirectCast(MechValues(1).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            If LRcvrAdapter.NCols <> 9 Then
                MechanismList1.ErrorReport = "The number of columns in the receiver adapter S-Parameters must be 9."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            ElseIf LRcvrAdapter.DataType <> ".s2p" Then
                MechanismList1.ErrorReport = "The receiver adapter S-Parameters must have type .s2p."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If

            Dim ReceiverSpectrum As Complex_Number_Class.RealMatrix
            ReceiverSpectrum = DirectCast(MechValues(4).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            If ReceiverSpectrum.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the receiver spectrum must be 3."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If


            Dim RcvrSReldB As Complex_Number_Class.RealMatrix
            ' A built-up two-port for the receiver. Column 1 is frequency, columns 2 and 3 receive
            ' the receiver gamma, and columns 4 and 5 receive the response spectrum, which is the
            ' S21 slot in two-port column order. Columns 6 to 9 are not written here.
            RcvrSReldB = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")

            Dim Rcvr_ResponseSpectrum As Complex_Number_Class.RealMatrix
            Rcvr_ResponseSpectrum = DirectCast(MechValues(6).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            If Rcvr_ResponseSpectrum.NCols <> 3 Then
                MechanismList1.ErrorReport = "The number of columns in the receiver response spectrum must be 3."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(LNorm)
            End If

            Dim RcvrGamma As Complex_Number_Class.RealMatrix
            RcvrGamma = DirectCast(MechValues(5).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            RcvrSReldB.Vector(1) = MechanismList1.FrequencyList
            RcvrSReldB.Vector(4) = Rcvr_ResponseSpectrum.Vector(2)
            RcvrSReldB.Vector(5) = Rcvr_ResponseSpectrum.Vector(3)
            ' Selection -1 or 0 takes the first complex pair of a two-port gamma table, 1 takes
            ' its last pair (columns 8 and 9), and 2 takes the only pair of a one-port table; any
            ' other value ends with an error. The column-count failures in this block return the
            ' receiver spectrum rather than LNorm.
            Select Case myPullDownSelection2
                Case -1, 0
                    If RcvrGamma.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return PostProcessorModule.ToArray(ReceiverSpectrum)
                    Else
                        RcvrSReldB.Vector(2) = RcvrGamma.Vector(2)
                        RcvrSReldB.Vector(3) = RcvrGamma.Vector(3)
                    End If
                Case 1
                    If RcvrGamma.NCols <> 9 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s2p file must be 9."
                        MechanismList1.FatalError = True
                        Return PostProcessorModule.ToArray(ReceiverSpectrum)
                    Else
                        RcvrSReldB.Vector(2) = RcvrGamma.Vector(8)
                        RcvrSReldB.Vector(3) = RcvrGamma.Vector(9)
                    End If
                Case 2
                    If RcvrGamma.NCols <> 3 Then
                        MechanismList1.ErrorReport = "The number of columns in the receiver gamma .s1p file must be 3."
                        MechanismList1.FatalError = True
                        Return PostProcessorModule.ToArray(ReceiverSpectrum)
                    Else
                        RcvrSReldB.Vector(2) = RcvrGamma.Vector(2)
                        RcvrSReldB.Vector(3) = RcvrGamma.Vector(3)
                    End If
                Case Else
                    MechanismList1.ErrorReport = "The second pull-down selection is not valid."
                    MechanismList1.FatalError = True
                    Return PostProcessorModule.ToArray(LNorm)
            End Select

            'cascade RcvrAdapter with Rcvr Gamma file
            Dim LRcvrFixtureLoss As Complex_Number_Class.RealMatrix
            ' The result's Element(1,1) is used as the termination of coupler port i3, and its
            ' Element(2,1) scales Gamma_DUT into VAntOut below.
            LRcvrFixtureLoss = LRcvrAdapter.CascadeSParameters(RcvrSReldB)


            Dim VS As Complex_Number_Class.ComplexMatrix
            VS = New Complex_Number_Class.ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim S_Source As Complex_Number_Class.RealMatrix
            S_Source = DirectCast(MechValues(7).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            ' Selections 1 and 3 take the source's first complex pair (column 2), and 2 takes
            ' column 8. Values -1, 0 and any other leave VS as constructed; VS is read only in the
            ' matrix solve below.
            Select Case myPullDownSelection1
                Case 1
                    VS.Vector(1) = S_Source.ComplexVector(2)
                Case 2
                    VS.Vector(1) = S_Source.ComplexVector(8)
                Case 3
                    VS.Vector(1) = S_Source.ComplexVector(2)
                Case -1, 0

            End Select

            Dim Efield As Complex_Number_Class.RealMatrix
            ' Three columns: frequency, then the real and imaginary parts of AbsoluteGain times
            ' the receiver voltage.
            Efield = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Efield.Vector(1) = MechanismList1.FrequencyList

            Dim RcvrSParams As Complex_Number_Class.RealMatrix
            ' Filled per frequency with S22 + S21·v of the antenna fixture, where v comes from the
            ' three-port solve in the loop.
            RcvrSParams = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".s1p")
            RcvrSParams.Vector(1) = MechanismList1.FrequencyList

            Dim Gamma_DUT As New Complex_Number_Class.Complex
            Dim VainRcvr As New Complex_Number_Class.Complex
            Dim VAntIn As New Complex_Number_Class.Complex
            Dim VAntOut As New Complex_Number_Class.Complex
            Dim GammaPrimeR As New Complex_Number_Class.Complex
            Dim Z As New Complex_Number_Class.Complex
            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Z = 1 − S(i2,i2)·ΓA, with ΓA the antenna-chain S11, is the shared denominator
                ' for the bounce between coupler port i2 and the antenna chain. Gamma_r,
                ' GammaPrimeR and VainRcvr all divide by it before Gamma_DUT = Gamma_r /
                ' GammaPrimeR is formed.
                Z = modComplexFunctions.toComplexReal(1.0) - _
                        LSource.SMatrix(i).Element(i2, i2) * LAntennaFixtureLoss.SMatrix(i).Element(1, 1)
                'equation for Gamma_r
                Dim Gamma_r As Complex_Number_Class.Complex = LSource.SMatrix(i).Element(i3, i1) + _
                        LSource.SMatrix(i).Element(i3, i2) * LAntennaFixtureLoss.SMatrix(i).Element(1, 1) * _
                        LSource.SMatrix(i).Element(i2, i1) / Z
                'eqatino for GammaPrimeR

                GammaPrimeR = modComplexFunctions.toComplexReal(1.0) - _
                        LSource.SMatrix(i).Element(i3, i3) * LRcvrFixtureLoss.SMatrix(i).Element(1, 1) - _
                        LSource.SMatrix(i).Element(i3, i2) * LAntennaFixtureLoss.SMatrix(i).Element(1, 1) * _
                        LSource.SMatrix(i).Element(i2, i3) * LRcvrFixtureLoss.SMatrix(i).Element(1, 1) / Z
                'equation for GammaDUT
                Gamma_DUT = Gamma_r / GammaPrimeR
                'equation for VaInRcvr
                VainRcvr = (LSource.SMatrix(i).Element(i2, i1) + _
                        LSource.SMatrix(i).Element(i2, i3) * _
                        LRcvrFixtureLoss.SMatrix(i).Element(1, 1) * Gamma_DUT) / Z
                ' VAntIn scales the coupler wave toward the antenna by the antenna fixture S21,
                ' and VAntOut scales Gamma_DUT by the receiver fixture S21. Their ratio is the
                ' gain that turns receiver voltage into antenna voltage.
                VAntIn = LAntennaFixtureLoss.SMatrix(i).Element(2, 1) * VainRcvr
                VAntOut = LRcvrFixtureLoss.SMatrix(i).Element(2, 1) * Gamma_DUT
                'get AbsoluteGain
                Dim AbsoluteGain As Complex_Number_Class.Complex
                AbsoluteGain = VAntIn / VAntOut

                ' The receiver spectrum holds the measured voltage as real part in column 2 and
                ' imaginary part in column 3 for each frequency row, so its rows must cover
                ' FrequencyList.
                Dim VRcr As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(ReceiverSpectrum.Element(i, 2), ReceiverSpectrum.Element(i, 3))


                Dim EfieldResult As Complex_Number_Class.Complex
                EfieldResult = AbsoluteGain * VRcr 'gain of rcvr * rcvr voltage = antenna voltage

                ' Only the real and imaginary parts are written; frequency already fills column 1.
                Efield.Element(i, 2) = EfieldResult.Re
                Efield.Element(i, 3) = EfieldResult.Im

                'calculate RcvrSParams
                Dim ConvertSLong As New Complex_Number_Class.ComplexMatrix(3, 3)
                Dim VcrOutNoPreamp As New Complex_Number_Class.ComplexMatrix(3, 1)
                Dim VCRInNoPreamp As New Complex_Number_Class.ComplexMatrix(3, 1)
                ' ConvertSLong becomes I − S·diag(VS, ΓA, ΓR) in the permuted port order. Columns
                ' i1, i2 and i3 of the coupler matrix are each scaled by minus the termination on
                ' that port.
                ConvertSLong.Vector(i1) = -VS.Element(i, 1) * LSource.SMatrix(i).Vector(i1)
                ConvertSLong.Vector(i2) = -LAntennaFixtureLoss.SMatrix(i).Element(1, 1) * LSource.SMatrix(i).Vector(i2)
                ConvertSLong.Vector(i3) = -LRcvrFixtureLoss.SMatrix(i).Element(1, 1) * LSource.SMatrix(i).Vector(i3)
                ' Adding 1 to the diagonal after the column writes completes the identity term;
                ' done before them, the column assignments would overwrite it.
                ConvertSLong.Element(1, 1) = 1.0 + ConvertSLong.Element(1, 1)
                ConvertSLong.Element(2, 2) = 1.0 + ConvertSLong.Element(2, 2)
                ConvertSLong.Element(3, 3) = 1.0 + ConvertSLong.Element(3, 3)
                ' Excitation vector: coupler column i2 scaled by the antenna fixture S12.
                VcrOutNoPreamp = LAntennaFixtureLoss.SMatrix(i).Element(1, 2) * LSource.SMatrix(i).Vector(i2)
                ' Solving (I - S·Γ)·v = b gives the port waves. Element i2 is the wave at the
                ' antenna-side port.
                VCRInNoPreamp = (ConvertSLong ^ -1) * VcrOutNoPreamp
                ' Only the wave at the antenna-side port is kept. VAntIn is then reused as S22 +
                ' S21·v of the antenna fixture, replacing the gain numerator from earlier in the
                ' loop.
                VainRcvr = VCRInNoPreamp.Element(i2, 1)
                VAntIn = LAntennaFixtureLoss.SMatrix(i).Element(2, 2) + _
                        LAntennaFixtureLoss.SMatrix(i).Element(2, 1) * VainRcvr
                ' These fill the one-port table that is returned beside Efield.
                RcvrSParams.Element(i, 2) = VAntIn.Re
                RcvrSParams.Element(i, 3) = VAntIn.Im

            Next i

            ' Selections 1 to 3 return both tables as a two-element array; 0 or below returns
            ' Efield alone, converted by ToArray.
            If Me.myPullDownSelection1 <= 0 Then
                Return PostProcessorModule.ToArray(Efield)
            Else
                Return New Object() {Efield, RcvrSParams}
            End If
        End Function
    End Class


End Module
