' Post processors run from a .post menu saved by the Post Processor form.
Public Class SavedPostMenuTests

    <Fact>
    Public Sub OneAtATimePostProcessorGivesOneResultPerMultipleInput()
        Dim d As String = NewDir("extract")
        Dim A As String = WriteMatrix(Path.Combine(d, "a.s2p"), 2, 9, Function(r, c) 0.1 * c)
        Dim B As String = WriteMatrix(Path.Combine(d, "b.s2p"), 2, 9, Function(r, c) 0.2 * c)
        ' "Extract .s1p or .w1p file from .snp or .wnp file", port 1 (S11).
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "ex.post"), 0, 24, {}, Multiple:={A, B}, Pull1:=0)
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "ex", 0)
        ' Each input runs on its own, into a subfolder named after it.
        Assert.Equal(2, Directory.GetDirectories(Results).Length)
        Assert.Equal(0.2, ReadMatrix(Path.Combine(Results, "a", "ex_0.s1p"))(1, 2), 9)
        Assert.Equal(0.4, ReadMatrix(Path.Combine(Results, "b", "ex_0.s1p"))(1, 2), 9)
    End Sub

    <Fact>
    Public Sub CPWSubstrateEpsilonReadsTheGeometryInTheOrderOfItsRows()
        Dim d As String = NewDir("cpw")
        ' 50 um centre, 30 um slots, 500 um grounds, 1 um gold on a substrate whose eps eff is 5.45.
        Dim Geometry() As String = {Param(Path.Combine(d, "w.parameter"), 0.00005), Param(Path.Combine(d, "s.parameter"), 0.00003), Param(Path.Combine(d, "wg.parameter"), 0.0005),
                                    Param(Path.Combine(d, "t.parameter"), 0.000001), Param(Path.Combine(d, "kappa.parameter"), 41000000.0)}
        Dim Eps As String = WriteMatrix(Path.Combine(d, "eps.complex"), 2, 3, Function(r, c) If(c = 2, 5.45, -0.001))
        ' Group 2 item 0, "Output relative dielectric constant and loss tangent".
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "cpw.post"), 2, 0, Geometry.Concat({Eps}).ToArray, Pull1:=1)
        Dim Results As String = Path.Combine(d, "Results")
        ' A message box (an error) fails the test rather than waiting for a user.
        Answer({}, Sub() RunPost(Doc, Results, "cpw", 0))
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, "cpw_0.complex"))
        ' Near 2 eps eff - 1 = 9.9, less the conductors' internal inductance at the lower frequency.
        Assert.InRange(M(1, 2), 8.0, 11.0)
        Assert.InRange(M(2, 2), 8.0, 11.0)
    End Sub

    <Fact>
    Public Sub MicrocalorimeterEfficiencyTakesTheCorrectionFactorAsAParameter()
        Dim d As String = NewDir("calorimeter")
        Dim Eff As String = WriteMatrix(Path.Combine(d, "eff.complex"), 2, 3, Function(r, c) If(c = 2, 0.95, 0.0))
        Dim GammaM As String = WriteMatrix(Path.Combine(d, "gm.s1p"), 2, 3, Function(r, c) If(c = 2, 0.2, 0.0))
        ' Group 3 item 14: efficiency, correction factor gc (.parameter), Gamma_M.
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "cal.post"), 3, 14, {Eff, Param(Path.Combine(d, "gc.parameter"), 0.01), GammaM})
        Dim Results As String = Path.Combine(d, "Results")
        Answer({}, Sub() RunPost(Doc, Results, "cal", 0))
        Assert.Equal(0.95 * (1 + 1.04 / 0.96 * 0.01), ReadMatrix(Path.Combine(Results, "cal_0.complex"))(1, 2), 9)
    End Sub
End Class
