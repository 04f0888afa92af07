' Transforms the impedance of two-port S-parameters for a rectangular waveguide, using a measured
' effective dielectric constant at each frequency. getRealMatrix reads the width and height from
' MechValues(0) and (1), the effective dielectric constant from MechValues(2) and the S-parameters
' from MultipleModelInput(0). It checks their shapes, then passes each frequency row to
' ModelModule.CalculateRWGImpedanceTransform along with the two pull-down selections.
Imports System.Math
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequenceCall
Imports Agilent.SA.Vsa.VariableControl
Imports Agilent.SA.Vsa.FunctionDef
Imports Microsoft.VisualBasic

Partial Public Module PostProcessorModule
    Partial Public Class Post_RWBImpedanceNormalization_withEpsEff
        Implements System.ICloneable

        ''' <summary>
        ''' Returns the transformed S-parameters through toArray. If either input has the wrong
        ''' shape, it sets ErrorReport and returns the unmodified S-parameters.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim a_nominal As Double, b_nominal As Double

            a_nominal = CDbl(MechValues(0).MechanismValue(MechanismList1))
            b_nominal = CDbl(MechValues(1).MechanismValue(MechanismList1))
            ' Only on an initializing call are the current dimensions stored in the instance
            ' fields. Every later call passes both the current values and these stored values to
            ' the transform.
            If MechanismList1.InitializeFlag Then
                Me.a_nominal = a_nominal
                Me.b_nominal = b_nominal
            End If


            Dim EffectiveDielectricConstantWithPhase As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            EffectiveDielectricConstantWithPhase = DirectCast(MechValues(2).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            Dim MeasuredDataBeforeCorrection As Complex_Number_Class.RealMatrix = DirectCast(MultipleModelInput(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)

            ' The effective dielectric constant must have three columns (frequency, real,
            ' imaginary). The S-parameters must have nine columns for a 2×2 matrix.
            If EffectiveDielectricConstantWithPhase.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielctric constant does not have three columns."
                Return toArray(MeasuredDataBeforeCorrection)
            ElseIf MeasuredDataBeforeCorrection.NCols <> 9 Then
                MechanismList1.ErrorReport = "The corrected data was not a 2x2 scattering-parameter matrix"
                Return toArray(MeasuredDataBeforeCorrection)
            End If
            Dim imped As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            ' The frequency column must be filled before the loop, because the loop reads
            ' imped.Element(n, 1) as the frequency for row n.
            imped.Vector(1) = MechanismList1.FrequencyList

            For n = 1 To imped.NRows
                Dim EpsEffRe As Double = EffectiveDielectricConstantWithPhase.Element(n, 2)
                Dim EpsEffIm As Double = EffectiveDielectricConstantWithPhase.Element(n, 3)
                ' Column 2 of the effective dielectric constant supplies the real part and column
                ' 3 the imaginary part. Row n of both inputs must exist for every row of the
                ' frequency list.
                imped.SMatrix(n) = ModelModule.CalculateRWGImpedanceTransform(imped.Element(n, 1), a_nominal, b_nominal, MeasuredDataBeforeCorrection.SMatrix(n), myPullDownSelection1, EpsEffRe, EpsEffIm, myPullDownSelection2, Me.a_nominal, Me.b_nominal)
            Next
            Return toArray(imped)
        End Function
    End Class
End Module
