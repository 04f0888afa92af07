Imports System.Globalization
Imports ComplexNumberClass.Tests.ComplexTests

Public Class FileTests
    Implements IDisposable
    ''' <summary>
    ''' A unique folder per test. xUnit builds a new instance for each test, so the constructor and
    ''' Dispose wrap every test.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "t019_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deleted recursively, with whatever files the test left.
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' Rows at 2.4 and 5. Columns 2 to 9 are 0.1j - 0.45 in row 1 (-0.25 up to 0.45) and 0.03j in
    ''' row 2 (0.06 up to 0.27).
    ''' </summary>
    Private Function TwoPort() As RealMatrix
        Dim M As New RealMatrix(2, 9, ".s2p")
        M(1, 1) = 2.4 : M(2, 1) = 5
        For j = 2 To 9
            M(1, j) = 0.1 * j - 0.45
            M(2, j) = 0.03 * j
        Next
        Return M
    End Function

    ''' <summary>
    ''' Both option lines describe the same network: one in Hz with magnitude and angle, the other
    ''' in GHz with dB. For example, -6.0206 dB at 90 degrees becomes 0.5 at 90 degrees, which is 0
    ''' + 0.5i.
    ''' </summary>
    <Theory>
    <InlineData("# Hz S MA R 50", "1e9 0.5 90 2 0 1 -90 0.25 180")>
    <InlineData("# GHz S DB R 50", "1 -6.020599913 90 6.020599913 0 0 -90 -12.041199827 180")>
    Public Sub TouchstoneOptionLineIsConvertedToGHzAndRealImaginary(OptionLine As String, DataLine As String)
        Dim FileName = Path.Combine(Dir, "dut.s2p")
        File.WriteAllLines(FileName, {"! two-port", OptionLine, DataLine})
        Dim M As New RealMatrix(1, 1)
        M.Read(FileName)
        Assert.Equal(".s2p", M.DataType)
        ' 1e9 Hz and 1 GHz both read as 1, the frequency in GHz.
        Near(1, M(1, 1))
        ' Columns in the file order S11, S21, S12, S22.
        Near(M2(New Complex(0, 0.5), New Complex(0, -1), New Complex(2, 0), New Complex(-0.25, 0)), M.SMatrix(1))
    End Sub

    ''' <summary>
    ''' The file name's suffix selects text or binary output.
    ''' </summary>
    <Theory>
    <InlineData("dut.s2p")>
    <InlineData("dut.s2p_binary")>
    Public Sub WrittenTwoPortReadsBack(Name As String)
        Dim FileName = Path.Combine(Dir, Name)
        Dim M = TwoPort()
        M.Write(FileName)
        Dim R As New RealMatrix(1, 1)
        R.Read(FileName)
        Assert.Equal(".s2p", R.DataType)
        Assert.Equal(2, R.NPorts)
        For i = 1 To 2
            For j = 1 To 9
                Near(M(i, j), R(i, j), 1.0E-12)
            Next
        Next
        If Name.EndsWith("_binary") Then
            ' 18 doubles of 8 bytes (2 rows by 9 columns) plus 8 bytes more, which is 152 bytes.
            Assert.Equal(8 + 2 * 9 * 8, New FileInfo(FileName).Length)
        Else
            ' The text file is written in GHz with real and imaginary pairs.
            Assert.Contains("# GHZ S RI R 50", File.ReadAllLines(FileName))
        End If
    End Sub

    <Fact>
    Public Sub MdifBlockWithVariablesReadsBack()
        ' One variable block and one attribute block, each read back by name below.
        Dim VARs As New HPList("VARs")
        VARs.AddToVariables("VAR Vg(real) = -0.5")
        Dim Attributes As New HPList("Attributes")
        Attributes.AddToVariables("# temp(real) = 25")
        Dim M = TwoPort()
        Dim Written As New MDIF
        Written.AddBlock("S2P", VARs, Attributes, M)
        Dim FileName = Path.Combine(Dir, "dut.mdif")
        Written.Write(FileName)

        ' The frequency goes to the file in Hz.
        Dim Lines = File.ReadAllLines(FileName)
        ' The first line starting with % names the columns, and the next line is the first data
        ' row.
        Dim Names = Array.FindIndex(Lines, Function(l) l.StartsWith("%"))
        Dim FirstFreq = Lines(Names + 1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(0)
        ' 2.4 GHz is written as 2.4e9 Hz, checked to within 1 Hz.
        Near(2.4E+9, Double.Parse(FirstFreq, CultureInfo.InvariantCulture), 1)

        Dim Back As New MDIF
        Back.Read(FileName)
        Assert.Equal(1, Back.BlockCount)
        ' Indexing the file gives the block's name.
        Assert.Equal("S2P", Back(0))
        Near(-0.5, Back.BlockVARs(0).GetValueDouble("Vg", True))
        Near(25, Back.BlockAttributes(0).GetValueDouble("temp", True))
        Dim R As RealMatrix = Back.GetRealMatrix("S2P")
        Assert.Equal(".s2p", R.DataType)
        For i = 1 To 2
            For j = 1 To 9
                Near(M(i, j), R(i, j))
            Next
        Next
    End Sub

    ' Block 1 lacks Vd, so it is in no sweep state, not in the one blocks 0 and 2 share.
    <Fact>
    Public Sub MdifBlockLackingASweepVariableJoinsNoSweepState()
        Dim Sweep As New MDIF
        ' Blocks 0 and 2 define Vg and Vd; block 1 defines only Vg.
        For Each Names In {"Vg Vd", "Vg", "Vg Vd"}
            Dim VARs As New HPList("VARs")
            For Each Name In Names.Split(" "c)
                VARs.AddToVariables("VAR " & Name & "(real) = 1")
            Next
            Sweep.AddBlock("S2P", VARs, New HPList("Attributes"), TwoPort())
        Next
        ' One sweep state is found over Vg and Vd.
        Assert.Equal(1, Sweep.ConfigureSweep({"Vg", "Vd"}))
        Assert.Equal({0, 2}, Sweep.getSweepBlockList(0))
        ' -1 lists the blocks that are in no sweep state.
        Assert.Equal({1}, Sweep.getSweepBlockList(-1))
    End Sub

    <Fact>
    Public Sub TouchstoneFileEndingWithABlankLineReadsWhole()
        Dim FileName = Path.Combine(Dir, "dut.s2p")
        Dim M = TwoPort()
        M.Write(FileName)
        ' A line feed after the last data row.
        File.AppendAllText(FileName, vbLf)
        Dim R As New RealMatrix(1, 1)
        R.Read(FileName)
        ' The trailing blank line adds no row, and row 2 reads in full.
        Assert.Equal(2, R.NRows)
        For j = 1 To 9
            Near(M(2, j), R(2, j), 1.0E-12)
        Next
    End Sub

    <Fact>
    Public Sub ComplexFileEndingWithABlankAndACommentLineReadsWhole()
        Dim FileName = Path.Combine(Dir, "z.txt")
        ' Two rows of two complex pairs, followed by a blank line and a comment.
        File.WriteAllLines(FileName, {"! z", "1 2 3 4", "5 6 7 8", "", "! end"})
        Dim Z As New ComplexMatrix(1, 1)
        modComplexFunctions.Read(Z, FileName)
        Assert.Equal(2, Z.NRows)
        Assert.Equal(2, Z.NCols)
        ' Row 2's second pair, 7 8, gives 7 + 8i.
        Near(7, Z.Re(2, 2))
        Near(8, Z.Im(2, 2))
    End Sub

    <Fact>
    Public Sub ReadingAMissingFileThrowsInsteadOfWaiting()
        Dim FileName = Path.Combine(Dir, "missing.s2p")
        ' Run as a task so that a read which never returns can be timed out.
        Dim Reading = Threading.Tasks.Task.Run(Sub() modComplexFunctions.Read(New RealMatrix(1, 1), FileName))
        ' The read must finish before the 10-second delay does.
        Assert.Same(Reading, Threading.Tasks.Task.WhenAny(Reading, Threading.Tasks.Task.Delay(10000)).Result)
        ' A faulted task wraps its exception, so the FileNotFoundException is the inner one.
        Assert.IsType(Of FileNotFoundException)(Reading.Exception.InnerException)
    End Sub
End Class
