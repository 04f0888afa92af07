' Post processors run from a .post menu saved by the Post Processor form (issue 16, items 1 and 8).
Public Class IssueMiscTests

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
End Class
