Imports Complex_Number_Class
Imports MathNet.Numerics.LinearAlgebra

Public Module AnalysisModule
    ''' <summary>
    ''' Principal components of a set of results. Element 0 of Results is the nominal result;
    ''' elements FirstIndex and up are the perturbed results (SubtractNominal True) or already their
    ''' deviations from the nominal (SubtractNominal False). Every element of the matrices takes part.
    ''' The returned array holds the nominal at 0 and, from 1 on, one matrix per principal component
    ''' (largest first), scaled so that the sum of their outer products equals that of the
    ''' deviations: they stand for the same covariance with no more vectors than it needs. With
    ''' AddNominal True each component is returned added to the nominal, like a perturbed result.
    ''' </summary>
    Public Function PCA(ByVal Results() As RealMatrix, ByVal FirstIndex As Integer, ByVal SubtractNominal As Boolean, ByVal AddNominal As Boolean) As RealMatrix()
        Dim Nominal As RealMatrix = Results(0)
        Dim NRows As Integer = Nominal.NRows
        Dim NCols As Integer = Nominal.NCols
        Dim NElements As Integer = NRows * NCols
        Dim NSamples As Integer = Results.Length - FirstIndex
        Dim Output(0) As RealMatrix
        Output(0) = New RealMatrix(NRows, NCols, Nominal.DataType)
        Output(0).Fill(Nominal)
        If NSamples <= 0 Then Return Output

        ' One row per deviation.
        Dim D As Matrix(Of Double) = Matrix(Of Double).Build.Dense(NSamples, NElements)
        For s As Integer = 0 To NSamples - 1
            Dim R As RealMatrix = Results(FirstIndex + s)
            For i As Integer = 1 To NRows
                For j As Integer = 1 To NCols
                    Dim v As Double = R(i, j)
                    If SubtractNominal Then v -= Nominal(i, j)
                    D(s, (i - 1) * NCols + (j - 1)) = v
                Next
            Next
        Next
        ' Eigenvectors w of D D^T give the components D^T w, whose lengths are the singular values.
        Dim Gram As Matrix(Of Double) = D * D.Transpose()
        Dim Evd = Gram.Evd(Symmetricity.Symmetric)
        Dim Order As New List(Of Integer)
        For k As Integer = 0 To NSamples - 1
            Order.Add(k)
        Next
        Order.Sort(Function(a, b) Evd.EigenValues(b).Real.CompareTo(Evd.EigenValues(a).Real))
        Dim Largest As Double = Math.Max(Evd.EigenValues(Order(0)).Real, 0.0)
        For Each k As Integer In Order
            Dim Lambda As Double = Evd.EigenValues(k).Real
            If Lambda <= Largest * 0.000000000001 OrElse Lambda <= 0.0 Then Exit For
            Dim Component As Vector(Of Double) = D.TransposeThisAndMultiply(Evd.EigenVectors.Column(k))
            Dim C As New RealMatrix(NRows, NCols, Nominal.DataType)
            For i As Integer = 1 To NRows
                For j As Integer = 1 To NCols
                    C(i, j) = Component((i - 1) * NCols + (j - 1))
                    If AddNominal Then C(i, j) += Nominal(i, j)
                Next
            Next
            ReDim Preserve Output(Output.Length)
            Output(Output.Length - 1) = C
        Next
        Return Output
    End Function
End Module
