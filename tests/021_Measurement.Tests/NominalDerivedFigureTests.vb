Imports System.Numerics
Imports ZedGraph

Partial Public Class MeasurementTests
    <Fact>
    Public Sub NominalSolutionOfMasonsUnilateralGainIsPlotted()
        Dim M = Loaded()
        Pick(M, 4, 3, 0) ' U, real part, Nominal Solution
        ' The curve's points follow the file's frequencies, so point f - 1 belongs to f GHz.
        Dim c = Ctl(Of ZedGraphControl)(M, "ZedGraphControl1").GraphPane.CurveList("Nominal solution")
        For f = 1 To 3
            ' U = |S21/S12 - 1|² / (2 k |S21/S12| - 2 Re(S21/S12)) of the nominal file's two-port.
            Dim S11 As New Complex(0.1, 0.05), S21 As New Complex(0.9 - 0.02 * f, -0.1), S12 As New Complex(0.9, -0.1), S22 As New Complex(0.12, 0.04)
            ' k is the Rollett stability factor of the same S-parameters, which U needs in its
            ' denominator.
            Dim k = (1 - S11.Magnitude ^ 2 - S22.Magnitude ^ 2 + (S11 * S22 - S12 * S21).Magnitude ^ 2) / (2 * (S12 * S21).Magnitude)
            Dim r = S21 / S12
            Near((r - 1).Magnitude ^ 2 / (2 * k * r.Magnitude - 2 * r.Real), c.Points(f - 1).Y, 0.000001)
        Next
        M.Close()
    End Sub
End Class
