' Post-processor step whose getRealMatrix builds a new nine-column .s2p matrix, fills it from the
' first input with Fill and returns it through ToArray. An input without nine columns sets
' ErrorReport and FatalError on the MechanismList, and the matrix is still built and returned.
Partial Public Module PostProcessorModule
  Partial Public Class Post_SParamErrors
        Implements ICloneable
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim SParams, SParamErrors As Complex_Number_Class.RealMatrix

            SParams = MechValues(0).getSParams(MechanismList1)
            If SParams.NCols <> 9 Then
                MechanismList1.ErrorReport = "The input was not a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
            End If
            SParamErrors = New Complex_Number_Class.RealMatrix(SParams.NRows, 9, "")
            SParamErrors.DataType = ".s2p"
            SParamErrors.Fill(SParams)

            Return ToArray(SParamErrors)

        End Function
    End Class
End Module
