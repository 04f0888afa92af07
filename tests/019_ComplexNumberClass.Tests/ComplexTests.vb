''' <summary>
''' Shared assertion helpers used by the other test classes: Near compares a number, or a
''' ComplexMatrix element by element, to within 1e-9 by default, and M2 builds a 2x2 matrix row by
''' row. The tests here exercise the complex arithmetic the calibration code relies on. They cover
''' the square root of a negative real, matrix inversion, conversion between S, T, Z and Y
''' parameters, and cascading of two-ports, both as bare matrices and row by row on a RealMatrix.
''' </summary>
Public Class ComplexTests
    Friend Shared Sub Near(expected As Double, actual As Double, Optional tol As Double = 1.0E-9)
        ' Passes when the difference is at most tol; the message shows both values.
        Assert.True(Math.Abs(expected - actual) <= tol, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>
    ''' Shapes are checked first, then the real and imaginary parts of each entry, each within tol.
    ''' </summary>
    Friend Shared Sub Near(expected As ComplexMatrix, actual As ComplexMatrix, Optional tol As Double = 1.0E-9)
        Assert.Equal(expected.NRows, actual.NRows)
        Assert.Equal(expected.NCols, actual.NCols)
        For r = 1 To expected.NRows
            For c = 1 To expected.NCols
                Near(expected.Re(r, c), actual.Re(r, c), tol)
                Near(expected.Im(r, c), actual.Im(r, c), tol)
            Next
        Next
    End Sub

    ' A 2x2 matrix given row by row.
    Friend Shared Function M2(a11 As Complex, a12 As Complex, a21 As Complex, a22 As Complex) As ComplexMatrix
        ' Indices start at 1.
        Dim M As New ComplexMatrix(2, 2)
        M(1, 1) = a11 : M(1, 2) = a12 : M(2, 1) = a21 : M(2, 2) = a22
        Return M
    End Function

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
        ' A times its inverse must give the identity to within 1e-9.
        Dim I As ComplexMatrix = A * A ^ -1
        For r = 1 To 3
            For c = 1 To 3
                Near(If(r = c, 1, 0), I.Re(r, c))
                Near(0, I.Im(r, c))
            Next
        Next
    End Sub

    <Fact>
    Public Sub TransmissionParametersCascadeLikeCascadeSParams()
        Dim A = M2(New Complex(0.2, 0.1), New Complex(0.6, -0.3), New Complex(0.7, -0.2), New Complex(-0.1, 0.05))
        Dim B = M2(New Complex(-0.3, 0.2), New Complex(0.5, 0.4), New Complex(0.45, 0.35), New Complex(0.15, -0.25))
        ' Converting S to T and back must return the same matrix.
        Near(A, SFromT(TFromS(A)))
        ' Network A followed by network B: T = T_A * T_B.
        Near(SFromT(TFromS(A) * TFromS(B)), CascadeSParams(A, B))
    End Sub

    <Fact>
    Public Sub ImpedanceAndAdmittanceOfKnownTwoPorts()
        ' A shunt admittance of 1 (normalized) has S11 = -1/3, S21 = 2/3 and Z = [[1, 1], [1, 1]].
        Dim Shunt = M2(-1 / 3, 2 / 3, 2 / 3, -1 / 3)
        ' Z of the shunt network is all ones.
        Near(M2(1, 1, 1, 1), ZFromS(Shunt))
        Near(Shunt, SFromZ(M2(1, 1, 1, 1)))
        ' A series impedance of 1 has S11 = 1/3, S21 = 2/3 and Y = [[1, -1], [-1, 1]].
        Dim Series = M2(1 / 3, 2 / 3, 2 / 3, 1 / 3)
        ' Y of the series network is [[1, -1], [-1, 1]].
        Near(M2(1, -1, -1, 1), YFromS(Series))
        Near(Series, SFromY(M2(1, -1, -1, 1)))
        ' Z and Y of the same complex network are inverses.
        Dim S = M2(New Complex(0.2, 0.1), New Complex(0.6, -0.3), New Complex(0.6, -0.3), New Complex(-0.1, 0.05))
        ' On this reciprocal network (S12 = S21), Z inverted must equal Y.
        Near(ZFromS(S) ^ -1, YFromS(S))
    End Sub

    <Fact>
    Public Sub RealMatrixCascadesRowByRow()
        Dim A As New RealMatrix(2, 9, ".s2p")
        Dim B As New RealMatrix(2, 9, ".s2p")
        For i = 1 To 2
            A(i, 1) = i : B(i, 1) = i
            A.SMatrix(i) = M2(New Complex(0.1 * i, 0.1), New Complex(0.6, -0.3), New Complex(0.7, -0.2 * i), New Complex(-0.1, 0.05))
            B.SMatrix(i) = M2(New Complex(-0.3, 0.2), New Complex(0.5, 0.1 * i), New Complex(0.45, 0.35), New Complex(0.15 * i, -0.25))
        Next
        ' Each frequency row of A is cascaded with the same row of B.
        Dim C As RealMatrix = A.CascadeSParameters(B)
        ' The result stays a two-port.
        Assert.Equal(2, C.NPorts)
        For i = 1 To 2
            Near(i, C(i, 1))
            Near(CascadeSParams(A.SMatrix(i), B.SMatrix(i)), C.SMatrix(i))
        Next
    End Sub
End Class
