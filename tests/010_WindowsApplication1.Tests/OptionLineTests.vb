Partial Public Class ConvertDataTests
    <Fact>
    Public Sub SwitchTermsFromAThruInMHzMagnitudeAngleReadBackAsWritten()
        Dim thru = Path.Combine(Dir, "RawThru.s2p")
        ' 1000 MHz is 1 GHz; S21 is 0.9 at 0°, and S12 is 0.5 at 90°, that is 0.5j, which GR below
        ' divides by.
        File.WriteAllLines(thru, {"# MHz S MA R 50", "1000 0 0 0.9 0 0.5 90 0 0"})
        Dim a12 = Make("RawThA12.s1p", "1 0.2 0.3")
        Dim a21 = Make("RawThA21.s1p", "1 -0.4 0.1")
        Dim outFile = Path.Combine(Dir, "GRawThru.s2p")
        DialogAnswers.Click(New WindowsApplication1.ConvertData(), "Button2", {thru, a12, a21, outFile})
        ' The output's option line must be GHz RI whatever the input used.
        Assert.Equal("# GHz S RI R 50", File.ReadAllLines(outFile).First(Function(l) l.StartsWith("#")))
        Dim A = Load(outFile)
        Dim GR = New Complex(0.2, 0.3) / New Complex(0, 0.5)
        Near(1, A(1, 1))
        Near(GR.Re, A(1, 2)) : Near(GR.Im, A(1, 3))
    End Sub
End Class
