''' <summary>
''' Drives the converter's three buttons with Touchstone files written to a per-test folder, then
''' reads back the combined two-port. Make writes a header comment and a GHz RI 50 Ω option line
''' before the rows, Load reads a file into a RealMatrix, and Near compares values to within 1e-9.
''' </summary>
Public Class ConvertDataTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ConvertData" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Private Function Make(name As String, ParamArray rows As String()) As String
        Dim p = Path.Combine(Dir, name)
        File.WriteAllLines(p, {"! made by the test", "# GHz S RI R 50"}.Concat(rows))
        Return p
    End Function

    Private Shared Function Load(p As String) As RealMatrix
        Dim A As New RealMatrix(1, 1)
        Read(A, p)
        Return A
    End Function

    Private Shared Sub Near(expected As Double, actual As Double)
        Assert.True(Math.Abs(expected - actual) < 0.000000001, $"expected {expected}, got {actual}")
    End Sub

    <Fact>
    Public Sub TwoOnePortFilesBecomeS11AndS22OfATwoPort()
        Dim s11 = Make("RawSh11.s1p", "1 0.1 0.2", "2 0.3 -0.1")
        Dim s22 = Make("RawSh22.s1p", "1 0.5 0.6", "2 0.7 0.8")
        Dim outFile = Path.Combine(Dir, "RawSh.s2p")
        DialogAnswers.Click(New WindowsApplication1.ConvertData(), "Button1", {s11, s22, outFile})
        Dim A = Load(outFile)
        Assert.Equal(9, A.NCols)
        ' Row 2 holds frequency 2, S11 from the first file's second row, zero transmission, and
        ' S22 from the second file.
        Dim expected = {{2, 0.3, -0.1, 0, 0, 0, 0, 0.7, 0.8}}
        For c = 1 To 9
            Near(expected(0, c - 1), A(2, c))
        Next
    End Sub

    <Fact>
    Public Sub SwitchTermsAreTheA12AndA21WavesOverTheThruTransmission()
        Dim thru = Make("RawThru.s2p", "1 0 0 0.9 0.1 0.8 -0.2 0 0")
        Dim a12 = Make("RawThA12.s1p", "1 0.2 0.3")
        Dim a21 = Make("RawThA21.s1p", "1 -0.4 0.1")
        Dim outFile = Path.Combine(Dir, "GRawThru.s2p")
        DialogAnswers.Click(New WindowsApplication1.ConvertData(), "Button2", {thru, a12, a21, outFile})
        Dim A = Load(outFile)
        ' Columns 4-5 of the thru are S21 = 0.9+0.1j and columns 6-7 are S12 = 0.8-0.2j; GR
        ' divides the A12 wave by S12, and GF divides the A21 wave by S21.
        Dim GR = New Complex(0.2, 0.3) / New Complex(0.8, -0.2)
        Dim GF = New Complex(-0.4, 0.1) / New Complex(0.9, 0.1)
        Near(GR.Re, A(1, 2)) : Near(GR.Im, A(1, 3))
        Near(GF.Re, A(1, 4)) : Near(GF.Im, A(1, 5))
        Near(0, A(1, 9))
    End Sub

    <Fact>
    Public Sub OnePortAndTwoPortFilesGiveS11AndTheTwoPortsS22()
        Dim s11 = Make("Left.s1p", "1 0.1 0.2")
        ' The 9s fill the two-port's S11, S21 and S12; none of them may reach the output.
        Dim s2p = Make("Right.s2p", "1 9 9 9 9 9 9 0.5 -0.6")
        Dim outFile = Path.Combine(Dir, "New.s2p")
        DialogAnswers.Click(New WindowsApplication1.ConvertData(), "Button3", {s11, s2p, outFile})
        Dim A = Load(outFile)
        Dim expected = {1, 0.1, 0.2, 0, 0, 0, 0, 0.5, -0.6}
        For c = 1 To 9
            Near(expected(c - 1), A(1, c))
        Next
    End Sub
End Class
