' Computes an equation-of-state measurement. getRealMatrix reads 28 inputs from its mechanism
' objects by fixed position, passes them and a cached frequency matrix to SolveEOS, and returns
' the result through ToArray. The Frequencies field persists between calls. It is built only on
' the first call, which is also the only call that passes bypass as True.
Imports Complex_Number_Class

Partial Public Module PostProcessorModule
#Region "Equation of State"

    Partial Public Class Post_EOS
        Implements System.ICloneable


        ' The following holds the internal state for multiple calls of 'DoMeasurement'.

        Dim Frequencies As RealMatrix        ' Enables the measurement output to be displayed right away.

#Region "Eval Function"

        ''' <summary>
        ''' MechValues is an Object array, so getSParams and MechanismValue are late-bound and
        ''' resolved at run time. Each slot must hold an object that supports the call its line
        ''' makes, and slots are matched to SolveEOS parameters purely by position.
        ''' MultipleModelInput is not read.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim RealMatrixOut As New RealMatrix(1, 1)
            Dim bypass As Boolean = False

            ' myFirst gates the one-time setup. Once it is cleared, later calls reuse Frequencies
            ' and keep bypass False.
            If myFirst Then
                myFirst = False
                bypass = True

                ' Frequencies comes only from the first call's MechanismList1, so a different
                ' FrequencyList on a later call is not picked up.
                Frequencies = modComplexFunctions.Stack(New RealMatrix(1, 1), MechanismList1.FrequencyList)       ' Add a blank to enable the measurement output to be displayed right away.
            End If

            ' Matrix inputs come from getSParams and scalar inputs from MechanismValue, and the
            ' two kinds are interleaved. For example, slot 13 is a matrix, while slots 23, 26 and
            ' 27 are scalars.
            Dim S21_EF1_I As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim S21_V_V As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim PreampGain_dB As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim Detuning As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim DriveAmp As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim MagAtten As Double = MechValues(5).MechanismValue(MechanismList1)
            Dim Ind_Sig_Phase As Double = MechValues(6).MechanismValue(MechanismList1)
            Dim Z_Carrier As Double = MechValues(7).MechanismValue(MechanismList1)
            Dim Offset_Carrier As Double = MechValues(8).MechanismValue(MechanismList1)
            Dim Carrier_Phase As Double = MechValues(9).MechanismValue(MechanismList1)
            Dim BiasCurAcc_PhasorArg As Double = MechValues(10).MechanismValue(MechanismList1)
            Dim BiasCurAcc_PhasorMag As Double = MechValues(11).MechanismValue(MechanismList1)
            Dim dc_Bias_Curr As Double = MechValues(12).MechanismValue(MechanismList1)
            Dim S12 As RealMatrix = MechValues(13).getSParams(MechanismList1)
            Dim S11_G_D As RealMatrix = MechValues(14).getSParams(MechanismList1)
            Dim S11_D_G As RealMatrix = MechValues(15).getSParams(MechanismList1)
            Dim S22_G_D As RealMatrix = MechValues(16).getSParams(MechanismList1)
            Dim S22_D_G As RealMatrix = MechValues(17).getSParams(MechanismList1)
            Dim S22_D1_D2 As RealMatrix = MechValues(18).getSParams(MechanismList1)
            Dim S22_D2_D1 As RealMatrix = MechValues(19).getSParams(MechanismList1)
            Dim S_GD_D As RealMatrix = MechValues(20).getSParams(MechanismList1)
            Dim S_DG_G As RealMatrix = MechValues(21).getSParams(MechanismList1)
            Dim S_DG_D As RealMatrix = MechValues(22).getSParams(MechanismList1)
            Dim Prefactor_V As Double = MechValues(23).MechanismValue(MechanismList1)
            Dim S_DG_DG As RealMatrix = MechValues(24).getSParams(MechanismList1)
            Dim S_GD_DG As RealMatrix = MechValues(25).getSParams(MechanismList1)
            Dim Ceq As Double = MechValues(26).MechanismValue(MechanismList1)
            ' Index 27 is the highest one read, so MechValues needs at least 28 entries or an
            ' IndexOutOfRangeException is raised before SolveEOS runs.
            Dim CD_eq_prefactor As Double = MechValues(27).MechanismValue(MechanismList1)

            ' Perform the measurement
            Return ToArray(SolveEOS(S21_EF1_I, S21_V_V, PreampGain_dB, Detuning, DriveAmp, MagAtten, _
                          Ind_Sig_Phase, Z_Carrier, Offset_Carrier, Carrier_Phase, BiasCurAcc_PhasorArg, _
                          BiasCurAcc_PhasorMag, dc_Bias_Curr, Frequencies, S12, _
                          S11_G_D, S11_D_G, S22_G_D, S22_D_G, S22_D1_D2, S22_D2_D1, S_GD_D, S_DG_G, _
                          S_DG_D, Prefactor_V, S_DG_DG, S_GD_DG, Ceq, CD_eq_prefactor, bypass))
        End Function

#End Region


    End Class

#End Region

End Module
