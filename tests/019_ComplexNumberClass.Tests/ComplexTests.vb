Public Class ComplexTests
    Private Shared Sub Near(expected As Double, actual As Double, Optional tol As Double = 1.0E-9)
        Assert.True(Math.Abs(expected - actual) <= tol, $"expected {expected}, got {actual}")
    End Sub

    <Fact>
    Public Sub SqrtOfNegativeRealIsImaginary()
        Dim z As Complex = Sqrt(-4.0)
        Near(0, z.Re)
        Near(2, z.Im)
    End Sub

    <Fact>
    Public Sub MatrixTimesItsInverseIsIdentity()
        Dim A As New ComplexMatrix(3, 3)
        A(1, 1) = New Complex(2, 1) : A(1, 2) = 1 : A(1, 3) = New Complex(0, -1)
        A(2, 1) = 3 : A(2, 2) = New Complex(1, 1) : A(2, 3) = 2
        A(3, 1) = New Complex(0, 2) : A(3, 2) = -1 : A(3, 3) = 4
        Dim I As ComplexMatrix = A * A ^ -1
        For r = 1 To 3
            For c = 1 To 3
                Near(If(r = c, 1, 0), I.Re(r, c))
                Near(0, I.Im(r, c))
            Next
        Next
    End Sub
End Class
