''' <summary>
''' Renormalizes a matched 50 Ω thru at 2 GHz by driving the form's three buttons with prepared
''' files. It requires the written file to hold the same row, because a zero-length matched thru
''' keeps S11 = S22 = 0 and S21 = S12 = 1 in any common reference impedance.
''' </summary>
Public Class ImpedanceNormalizerTests
    <Fact>
    Public Sub AMatchedThruStaysAMatchedThruInANewReferenceImpedance()
        Dim dir = Path.Combine(Path.GetTempPath(), "Renorm" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim thru = Path.Combine(dir, "Thru.s2p")
        ' The row is frequency 2, then S11, S21, S12 and S22 as real/imaginary pairs.
        File.WriteAllLines(thru, {"# GHz S RI R 50", "2 0 0 1 0 1 0 0 0"})
        Dim gamma = Path.Combine(dir, "Gamma.txt")
        File.WriteAllLines(gamma, {"1 0.2 0.1", "3 0.2 0.1"})
        Environment.CurrentDirectory = dir
        Dim form As New Global.ImpedanceNormalizer.ImpedanceNormalizer()
        DialogAnswers.Click(form, "BrowseButton", {thru})
        DialogAnswers.Click(form, "Button1", {gamma})
        DialogAnswers.Click(form, "RenormalizeButton", {})
        Dim A As New RealMatrix(1, 1)
        Read(A, Path.Combine(dir, "Thru_renormalized.s2p"))
        Dim expected = {2, 0, 0, 1, 0, 1, 0, 0, 0}
        For c = 1 To 9
            Assert.True(Math.Abs(expected(c - 1) - A(1, c)) < 0.000000001, $"column {c}: {A(1, c)}")
        Next
    End Sub
End Class
