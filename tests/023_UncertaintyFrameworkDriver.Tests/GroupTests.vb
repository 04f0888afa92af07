' One post processor of each of the noise, scope and antenna groups, run from a .post menu saved
' by the Post Processor form through FrameworkDriver.CalculatePostProcessorResult.
Public Class GroupTests

    Private Shared Function C(ByVal re As Double, ByVal im As Double) As Complex
        Return modComplexFunctions.toComplex(re, im)
    End Function

    <Fact>
    Public Sub NoiseAddsTheGeneratorValueToEveryRealAndImaginaryPartOfTheMeasurement()
        Dim d As String = NewDir("noise")
        Dim Gen As String = Param(Path.Combine(d, "Noise.parameter"), 0.25, 0.1)
        Dim Meas As String = WriteMatrix(Path.Combine(d, "m.s2p"), 2, 9, Function(r, c) 0.1 * r + 0.01 * c)
        ' Noise, "Add noise to existing measurements and models.": real and imaginary parts, all pairs.
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "noise.post"), 4, 0, {Gen, Meas}, Pull1:=0)
        CType(Doc.DocumentElement.SelectSingleNode("Controls/ComboBox2"), XmlElement).SetAttribute("SelectedIndex", "1")
        ' The program runs this post processor on one thread only.
        CType(Doc.DocumentElement.SelectSingleNode("MenuStripItems/RunCalculationsInParallel"), XmlElement).SetAttribute("Checked", "False")
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "noise", 2)
        ' The nominal result is the measurement; the sensitivity result adds the generator's value
        ' moved by one standard deviation to every part.
        Dim Nominal As RealMatrix = ReadMatrix(Path.Combine(Results, "noise_0.s2p"))
        Dim Sensitivity As RealMatrix = ReadMatrix(Path.Combine(Results, "Covariance", "noise_1.s2p"))
        For r As Integer = 1 To 2
            Assert.True(Near(r, Nominal(r, 1)) And Near(r, Sensitivity(r, 1)))
            For col As Integer = 2 To 9
                Assert.True(Near(0.1 * r + 0.01 * col, Nominal(r, col)), $"row {r} col {col}: {Nominal(r, col)}")
                Assert.True(Near(0.1 * r + 0.01 * col + 0.35, Sensitivity(r, col)), $"row {r} col {col}: {Sensitivity(r, col)}")
            Next
        Next
        ' Each Monte-Carlo element, in each simulation, gets its own draw.
        Dim MC1 As RealMatrix = ReadMatrix(Path.Combine(Results, "MonteCarlo", "noise_1.s2p"))
        Dim MC2 As RealMatrix = ReadMatrix(Path.Combine(Results, "MonteCarlo", "noise_2.s2p"))
        Assert.NotEqual(MC1(1, 2) - (0.1 + 0.02), MC1(1, 3) - (0.1 + 0.03))
        Assert.NotEqual(MC1(1, 2), MC2(1, 2))
    End Sub

    <Fact>
    Public Sub ScopeEosNormalizationScalesEachWaveformToUnitEnergy()
        Dim d As String = NewDir("eos")
        Dim V As String = WriteMatrix(Path.Combine(d, "v.complex"), 3, 5, Function(r, c) If(c < 4, r + 0.5 * c, -r))
        ' Scope, "Normalize EOS frequency measurement to total power in pulse".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "eos.post"), 5, 4, {}, Multiple:={V})
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "eos", 0)
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, "v", "eos_0.complex"))
        ' Sum of squares of each waveform times the 1 GHz step (in Hz).
        Dim N1 As Double = Math.Sqrt(Enumerable.Range(1, 3).Sum(Function(r) (r + 1.0) ^ 2 + (r + 1.5) ^ 2) * 1000000000.0)
        Dim N2 As Double = Math.Sqrt(Enumerable.Range(1, 3).Sum(Function(r) 2.0 * r * r) * 1000000000.0)
        For r As Integer = 1 To 3
            Assert.True(Near(r, M(r, 1)))
            Assert.True(Near((r + 1.0) / N1, M(r, 2)) And Near((r + 1.5) / N1, M(r, 3)), $"row {r}: {M(r, 2)} {M(r, 3)}")
            Assert.True(Near(-r / N2, M(r, 4)) And Near(-r / N2, M(r, 5)), $"row {r}: {M(r, 4)} {M(r, 5)}")
        Next
    End Sub

    <Fact>
    Public Sub AntennaComplexChannelResponseDividesTheMeanTransmissionByTheReference()
        Dim d As String = NewDir("pathloss")
        ' S21 in columns 4-5, S12 in columns 6-7.
        Dim Ref As String = WriteMatrix(Path.Combine(d, "ref.s2p"), 2, 9, Function(r, col) If(col = 4, 1.0 * r, If(col = 6, 3.0 * r, If(col = 5, 0.5, 0.0))))
        Dim Chan As String = WriteMatrix(Path.Combine(d, "chan.s2p"), 2, 9, Function(r, col) If(col = 4 Or col = 6, 0.2, If(col = 5, -0.1 * r, If(col = 7, 0.3, 0.0))))
        ' Antenna, "Path-loss calculation", complex channel response, no filter.
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "pl.post"), 6, 0, {Ref}, Multiple:={Chan}, Pull1:=0)
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "pl", 0)
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, "chan", "pl_0.complex"))
        For r As Integer = 1 To 2
            Dim H As Complex = C(0.2, (0.3 - 0.1 * r) / 2) / C(2.0 * r, 0.25)
            Assert.True(Near(r, M(r, 1)))
            Assert.True(Near(H.Re, M(r, 2)) And Near(H.Im, M(r, 3)), $"row {r}: {M(r, 2)} {M(r, 3)} vs {H.Re} {H.Im}")
        Next
    End Sub
End Class
