' Holds one RealMatrix in a newly allocated matrix filled from the source. It hands out either
' another freshly filled copy or the stored matrix cascaded with a given S-parameter table, and
' Clone builds a new container from the stored matrix.
Imports Complex_Number_Class


<Serializable()> _
    Public Class RealMatrixContainer
    Implements ICloneable


    Private myRealMatrix As RealMatrix

    Public Sub New(ByVal RealMatrix1 As RealMatrix)
        myRealMatrix = New RealMatrix(RealMatrix1.NRows, RealMatrix1.NCols, RealMatrix1.DataType)
        myRealMatrix.Fill(RealMatrix1)
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New RealMatrixContainer(Me.myRealMatrix)
    End Function
    ''' <summary>
    ''' Cascades the stored matrix, as the first network, with SParamsIn.
    ''' </summary>
    Public Function getSParams(ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix)
        Return Me.myRealMatrix.CascadeSParameters(SParamsIn)

    End Function
    Public Function getSParams(ByVal MechanismList1 As MechanismList)

        Dim RealMatrix0 As New RealMatrix(Me.myRealMatrix.NRows, myRealMatrix.NCols, myRealMatrix.DataType)
        RealMatrix0.Fill(Me.myRealMatrix)
        Return RealMatrix0

    End Function

End Class
