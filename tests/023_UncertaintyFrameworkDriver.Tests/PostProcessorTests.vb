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
End Class
