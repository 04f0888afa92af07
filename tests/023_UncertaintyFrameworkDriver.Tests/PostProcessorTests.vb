' Post processors run from a .post menu saved by the Post Processor form, through
' FrameworkDriver.CalculatePostProcessorResult: nominal, Monte-Carlo and sensitivity results.
Public Class PostProcessorTests

    ' Complex epsilon (re, im) of row r in file k: k = 0 nominal, 1 perturbed, 2..3 Monte-Carlo.
    Private Shared Function Eps(ByVal k As Integer, ByVal r As Integer, ByVal c As Integer) As Double
        If c = 2 Then Return 4.0 + 0.1 * r + 0.01 * k
        Return -0.02 * r - 0.001 * k
    End Function

    <Fact>
    Public Sub MaterialTanDeltaFromComplexEpsilonGivesNominalMonteCarloAndSensitivityResults()
        Dim d As String = NewDir("tand")
        Dim Files(3) As String
        For k As Integer = 0 To 3
            Dim kk As Integer = k
            Files(k) = WriteMatrix(Path.Combine(d, "eps" & k.ToString & ".complex"), 3, 3, Function(r, c) Eps(kk, r, c))
        Next
        Dim Meas As String = WriteMeas(Path.Combine(d, "eps.meas"), Files(0), {Files(1)}, {Files(2), Files(3)})
        ' Material characterization, "Determine eps and tan delta from complex dielectric const".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "tand.post"), 2, 1, {Meas}, Pull1:=0)
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "tand", 2)

        Dim Check = Sub(FileName As String, k As Integer)
                        Dim M As RealMatrix = ReadMatrix(FileName)
                        Assert.Equal(3, M.NRows)
                        For r As Integer = 1 To 3
                            Assert.True(Near(r, M(r, 1)))
                            Assert.True(Near(Eps(k, r, 2), M(r, 2)), $"{FileName} row {r}: {M(r, 2)}")
                            Assert.True(Near(-Eps(k, r, 3) / Eps(k, r, 2), M(r, 3)), $"{FileName} row {r}: {M(r, 3)}")
                        Next
                    End Sub
        Check(Path.Combine(Results, "tand_0.complex"), 0)
        Check(Path.Combine(Results, "Covariance", "tand_1.complex"), 1)
        Check(Path.Combine(Results, "MonteCarlo", "tand_1.complex"), 2)
        Check(Path.Combine(Results, "MonteCarlo", "tand_2.complex"), 3)
        ' The measurement (saved in the results directory) names those files and the mechanism.
        Dim MeasDoc As New XmlDocument
        MeasDoc.Load(Path.Combine(Results, "tand.meas"))
        Assert.Equal("2", CType(MeasDoc.SelectSingleNode("//MonteCarloPerturbedSParams"), XmlElement).GetAttribute("Count"))
        Assert.Equal("Mechanism1", CType(MeasDoc.SelectSingleNode("//PerturbedSParams/Item/SubItem[@Index='2']"), XmlElement).GetAttribute("Text"))
    End Sub

    <Fact>
    Public Sub VnaMergeTwoOnePortsGivesATwoPortWithZeroTransmission()
        Dim d As String = NewDir("s2p")
        Dim S11 As String = WriteMatrix(Path.Combine(d, "a.s1p"), 2, 3, Function(r, c) 0.1 * r + 0.01 * c)
        Dim S22 As String = WriteMatrix(Path.Combine(d, "b.s1p"), 2, 3, Function(r, c) -0.2 * r + 0.03 * c)
        ' VNA measurements, "Merge two .s1p files into a .s2p with zero transmission".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "merge.post"), 0, 28, {S11, S22})
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "merge", 0)
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, "merge_0.s2p"))
        Assert.Equal(9, M.NCols)
        For r As Integer = 1 To 2
            Assert.True(Near(0.1 * r + 0.02, M(r, 2)) And Near(0.1 * r + 0.03, M(r, 3)))
            Assert.True(Near(-0.2 * r + 0.06, M(r, 8)) And Near(-0.2 * r + 0.09, M(r, 9)))
            For c As Integer = 4 To 7
                Assert.Equal(0.0, M(r, c))
            Next
        Next
    End Sub

    <Fact>
    Public Sub GenericMergeAtFrequencyBreakpointFollowsTheBreakpointAndItsUncertainty()
        Dim d As String = NewDir("merge")
        Dim Low As String = WriteMatrix(Path.Combine(d, "low.s1p"), 4, 3, Function(r, c) 0.1)
        Dim High As String = WriteMatrix(Path.Combine(d, "high.s1p"), 4, 3, Function(r, c) 0.9)
        ' Breakpoint 2.5 GHz, a Gaussian error with standard deviation 1 GHz.
        Dim Breakpoint As String = Param(Path.Combine(d, "Breakpoint.parameter"), 2.5, 1)
        ' Generic, "Merge high and low frequency data into a single file".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "bp.post"), 7, 2, {Low, High, Breakpoint})
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "bp", 3)
        ' Nominal: 1 and 2 GHz from the low file, 3 and 4 GHz from the high one; the breakpoint moved
        ' up by one standard deviation takes 3 GHz from the low file too.
        Dim Nominal As RealMatrix = ReadMatrix(Path.Combine(Results, "bp_0.s1p"))
        Dim Sensitivity As RealMatrix = ReadMatrix(Path.Combine(Results, "Covariance", "bp_1.s1p"))
        Assert.Equal({0.1, 0.1, 0.9, 0.9}, Enumerable.Range(1, 4).Select(Function(r) Nominal(r, 2)).ToArray)
        Assert.Equal({0.1, 0.1, 0.1, 0.9}, Enumerable.Range(1, 4).Select(Function(r) Sensitivity(r, 2)).ToArray)
        For i As Integer = 1 To 3
            Dim MC As RealMatrix = ReadMatrix(Path.Combine(Results, "MonteCarlo", "bp_" & i.ToString & ".s1p"))
            For r As Integer = 2 To 4
                Assert.True(MC(r, 2) >= MC(r - 1, 2) And (MC(r, 2) = 0.1 Or MC(r, 2) = 0.9))
            Next
        Next
    End Sub

    <Fact>
    Public Sub PowerDcSubstitutedPowerFromTheVoltagesWithAndWithoutRf()
        Dim d As String = NewDir("dcpower")
        Dim VOff As String = WriteMatrix(Path.Combine(d, "off.voltage"), 2, 3, Function(r, c) If(c = 2, 1.0 + 0.1 * r, 0))
        Dim VOn As String = WriteMatrix(Path.Combine(d, "on.voltage"), 2, 3, Function(r, c) If(c = 2, 0.5, 0))
        Dim R0 As String = WriteMatrix(Path.Combine(d, "r.voltage"), 2, 3, Function(r, c) If(c = 2, 200.0, 0))
        ' Power measurements, "Calculate DC substituted RF (bolometric) power".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "dc.post"), 3, 11, {VOff, VOn, R0})
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "dc", 0)
        Dim P As RealMatrix = ReadMatrix(Path.Combine(Results, "dc_0.power"))
        For r As Integer = 1 To 2
            Assert.True(Near(((1.0 + 0.1 * r) ^ 2 - 0.25) / 200 * 1000, P(r, 2)), P(r, 2).ToString)
        Next
    End Sub
End Class
