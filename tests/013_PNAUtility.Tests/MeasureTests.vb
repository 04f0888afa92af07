Public Class MeasureTests
    ' The analyser behind the address is the VISA stand-in's simulated PNA (201 points, 10 MHz to 20 GHz).
    <Fact>
    Public Sub MeasuredSegmentHasFrequencyThenAPairPerParameter()
        Dim FileName As String = Path.GetTempFileName()
        Dim PNA As New Global.PNAUtility.PNAUtility(0, "16", "1", False, 1)
        PNA.MeasurePNADataSegment(FileName, 3, New String() {"S11", "a1,2", "b2,1"}, "", False, True)
        Dim M As New RealMatrix(1, 1)
        M.Read(FileName)
        Assert.Equal(201, M.NRows)
        Assert.Equal(7, M.NCols)
        Assert.Equal(0.01, M(1, 1), 9)
        Assert.Equal(20.0, M(201, 1), 9)
        ' a1 with the source on port 2 is zero; b2 with the source on port 1 is the 3 dB transmission.
        Assert.Equal(0.0, M(5, 4), 9)
        Assert.Equal(0.7079, Math.Sqrt(M(5, 6) ^ 2 + M(5, 7) ^ 2), 4)
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub SegmentWithoutFrequenciesHoldsOnlyThePairs()
        Dim FileName As String = Path.GetTempFileName()
        Dim PNA As New Global.PNAUtility.PNAUtility(0, "16", "1", False, 1)
        PNA.MeasurePNADataSegment(FileName, 2, New String() {"S12", "S22"}, "", False, False)
        Dim M As New RealMatrix(1, 1)
        M.Read(FileName)
        Assert.Equal(4, M.NCols)
        Assert.Equal(0.7079, Math.Sqrt(M(1, 1) ^ 2 + M(1, 2) ^ 2), 4)
        File.Delete(FileName)
    End Sub
End Class
