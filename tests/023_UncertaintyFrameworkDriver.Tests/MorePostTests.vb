' More post processors run from a .post menu saved by the Post Processor form: the calibration
' merges, reference-plane rolling, differences, adapter removal and a MATLAB program (through the
' Octave stand-in).
Public Class MorePostTests

    ' The .s4p columns of the (real, imaginary) pairs of the port-1 and port-2 error boxes, in .s2p
    ' order S11, S21, S12, S22 (as "Convert .s4p calibration to error boxes" reads them).
    Private Shared ReadOnly Box1 As Integer() = {2, 3, 18, 19, 6, 7, 22, 23}
    Private Shared ReadOnly Box2 As Integer() = {32, 33, 16, 17, 28, 29, 12, 13}

    Private Shared Function Run(ByVal d As String, ByVal Name As String, ByVal Group As Integer, ByVal Type As Integer, ByVal Inputs() As String, Optional ByVal Pull1 As Integer = -1, Optional ByVal NMonteCarlo As Integer = 0) As String
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, Name & ".post"), Group, Type, Inputs, Pull1:=Pull1)
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, Name, NMonteCarlo)
        Return Results
    End Function

    <Fact>
    Public Sub VnaMergeTwoErrorBoxesPutsThemWhereTheConversionToErrorBoxesReadsThem()
        Dim d As String = NewDir("eb")
        Dim A As String = WriteMatrix(Path.Combine(d, "a.s2p"), 2, 9, Function(r, c) 0.1 * r + 0.01 * c)
        Dim B As String = WriteMatrix(Path.Combine(d, "b.s2p"), 2, 9, Function(r, c) -0.2 * r + 0.03 * c)
        ' VNA measurements, "Merge two .s2p error boxes into a .s4p calibration".
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Run(d, "eb", 0, 21, {A, B}), "eb_0.s4p"))
        Assert.Equal(33, M.NCols)
        For r As Integer = 1 To 2
            For c As Integer = 2 To 33
                Dim i1 As Integer = Array.IndexOf(Box1, c), i2 As Integer = Array.IndexOf(Box2, c)
                Dim Expected As Double = If(i1 >= 0, 0.1 * r + 0.01 * (i1 + 2), If(i2 >= 0, -0.2 * r + 0.03 * (i2 + 2), 0.0))
                Assert.True(Near(Expected, M(r, c)), $"row {r} col {c}: {M(r, c)}")
            Next
        Next
    End Sub

    <Fact>
    Public Sub VnaMergeTwoCalibrationsTakesPortOneFromTheFirstAndPortTwoFromTheSecond()
        Dim d As String = NewDir("cals")
        Dim C1 As String = WriteMatrix(Path.Combine(d, "c1.s4p"), 2, 33, Function(r, c) c + 100 * r)
        Dim C2 As String = WriteMatrix(Path.Combine(d, "c2.s4p"), 2, 33, Function(r, c) -c - 100 * r)
        ' VNA measurements, "Merge two .s4p calibrations into a single .s4p calibration".
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Run(d, "cals", 0, 27, {C1, C2}), "cals_0.s4p"))
        For r As Integer = 1 To 2
            For c As Integer = 2 To 33
                Dim Expected As Double = If(Box1.Contains(c), c + 100 * r, If(Box2.Contains(c), -c - 100 * r, 0))
                Assert.Equal(Expected, M(r, c))
            Next
        Next
    End Sub

    <Fact>
    Public Sub VnaRollingAShortAlongALineGivesTheLineInputImpedanceAndTheLengthSensitivity()
        Dim d As String = NewDir("roll")
        Dim Short1 As String = WriteMatrix(Path.Combine(d, "short.s1p"), 2, 3, Function(r, c) If(c = 2, -1.0, 0.0))
        Dim Z0 As String = WriteMatrix(Path.Combine(d, "z0.complex"), 2, 3, Function(r, c) If(c = 2, 30.0, -2.0))
        Dim Gamma As String = WriteMatrix(Path.Combine(d, "gamma.complex"), 2, 3, Function(r, c) If(c = 2, 5.0, 20.0 * r))
        Dim L1 As String = Param(Path.Combine(d, "L1.parameter"), 0.01, 0.002)
        Dim L2 As String = Param(Path.Combine(d, "L2.parameter"), 0.0, 0.0)
        ' VNA measurements, "Roll reference planes using known Z0 and Gamma", S-parameters in 50 Ohm.
        Dim Results As String = Run(d, "roll", 0, 26, {Short1, Z0, Gamma, L1, L2}, Pull1:=0)
        ' A short at the end of a line of length L: Zin = Z0 tanh(gamma L).
        For Each Check In {Tuple.Create("roll_0.s1p", 0.01), Tuple.Create(Path.Combine("Covariance", "roll_1.s1p"), 0.012)}
            Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, Check.Item1))
            For r As Integer = 1 To 2
                Dim Zin As Complex = modComplexFunctions.toComplex(30.0, -2.0) * modComplexFunctions.Tanh(modComplexFunctions.toComplex(5.0, 20.0 * r) * Check.Item2)
                Dim G As Complex = (Zin - 50.0) / (Zin + 50.0)
                Assert.True(Near(G.Re, M(r, 2)) And Near(G.Im, M(r, 3)), $"{Check.Item1} row {r}: {M(r, 2)} {M(r, 3)} vs {G.Re} {G.Im}")
            Next
        Next
    End Sub

    <Fact>
    Public Sub GenericRelativeDifferenceDividesTheComplexDifferenceByTheSecondResult()
        Dim d As String = NewDir("diff")
        Dim A As String = WriteMatrix(Path.Combine(d, "a.s1p"), 2, 3, Function(r, c) If(c = 2, 1.0 + r, 0.5))
        Dim B As String = WriteMatrix(Path.Combine(d, "b.s1p"), 2, 3, Function(r, c) If(c = 2, 1.0, -r))
        ' Generic, "Form differences and compare results", relative difference.
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Run(d, "diff", 7, 5, {A, B}, Pull1:=1), "diff_0.s1p"))
        For r As Integer = 1 To 2
            Dim q As Complex = modComplexFunctions.toComplex(r, 0.5 + r) / modComplexFunctions.toComplex(1.0, -r)
            Assert.True(Near(q.Re, M(r, 2)) And Near(q.Im, M(r, 3)), $"row {r}: {M(r, 2)} {M(r, 3)}")
        Next
    End Sub

    ' A 2x2 S-matrix with S21 = S12.
    Private Shared Function S(ByVal s11 As Complex, ByVal s21 As Complex, ByVal s22 As Complex) As ComplexMatrix
        Dim M As New ComplexMatrix(2, 2)
        M(1, 1) = s11 : M(2, 1) = s21 : M(1, 2) = s21 : M(2, 2) = s22
        Return M
    End Function

    ' A two-row .s4p calibration holding the two error boxes.
    Private Shared Function WriteCal(ByVal FileName As String, ByVal P1 As ComplexMatrix, ByVal P2 As ComplexMatrix) As String
        Dim Terms As Complex() = {P1(1, 1), P1(2, 1), P1(1, 2), P1(2, 2), P2(1, 1), P2(2, 1), P2(1, 2), P2(2, 2)}
        Dim Cols As Integer() = Box1.Concat(Box2).ToArray
        Return WriteMatrix(FileName, 2, 33, Function(r, c)
                                                Dim k As Integer = Array.IndexOf(Cols, c)
                                                If k < 0 Then Return 0.0
                                                Return If(k Mod 2 = 0, Terms(k \ 2).Re, Terms(k \ 2).Im)
                                            End Function)
    End Function

    <Fact>
    Public Sub AdapterRemovalFindsTheAdapterBetweenTheLeftAndRightCalibrations()
        Dim d As String = NewDir("adapter")
        Dim c = Function(re As Double, im As Double) modComplexFunctions.toComplex(re, im)
        Dim A As ComplexMatrix = S(c(0.1, 0.05), c(0.9, -0.1), c(0.05, 0.0))
        Dim B As ComplexMatrix = S(c(-0.08, 0.02), c(0.85, 0.3), c(0.03, -0.04))
        Dim X As ComplexMatrix = S(c(0.02, 0.01), c(0.95, 0.2), c(-0.03, 0.0))
        ' Left of the adapter the port-2 box holds the adapter; right of it the port-1 box does.
        Dim Left As String = WriteCal(Path.Combine(d, "left.s4p"), A, modComplexFunctions.CascadeSParams(X, B))
        Dim Right As String = WriteCal(Path.Combine(d, "right.s4p"), modComplexFunctions.CascadeSParams(A, X), B)
        ' Adapter removal, "Adapter Removal".
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Run(d, "adapter", 1, 0, {Left, Right}), "adapter_0.s2p"))
        For r As Integer = 1 To 2
            Dim Found As ComplexMatrix = M.SMatrix(r)
            For Each ij In {({1, 1}), ({2, 1}), ({1, 2}), ({2, 2})}
                Assert.True(modComplexFunctions.Abs(Found(ij(0), ij(1)) - X(ij(0), ij(1))) < 0.000000001, $"row {r} S{ij(0)}{ij(1)}")
            Next
        Next
    End Sub

    <Fact>
    Public Sub GenericMatLabProgramRunsInOctaveOnTheMultipleInputAndItsOutputIsTheResult()
        Dim d As String = NewDir("matlab")
        Dim Program As String = Path.Combine(d, "Doubler.m")
        File.WriteAllText(Program, "X = Read_MUF_Binary('FileExchange/Input/MatLabMultipleInputMatrix1.complex_binary');" & vbLf &
                                   "X(:, 2:end) = 2 * X(:, 2:end);" & vbLf &
                                   "Write_MUF_Binary('FileExchange/Output/Doubled.complex_binary', X);" & vbLf)
        Dim Data As String = WriteMatrix(Path.Combine(d, "data.complex"), 3, 3, Function(r, c) r + 0.1 * c)
        ' Generic, "MatLab Postprocessor (all multiple-input measurements at once)": the program is
        ' the first input and the text box names the user's file.
        Dim Doc As XmlDocument = SavePost(Path.Combine(d, "ml.post"), 7, 14, {Program}, Multiple:={Data})
        CType(Doc.DocumentElement.SelectSingleNode("Controls/UserTextInput"), XmlElement).SetAttribute("ControlText", Program)
        Dim Results As String = Path.Combine(d, "Results")
        RunPost(Doc, Results, "ml", 0)
        Dim M As RealMatrix = ReadMatrix(Path.Combine(Results, "ml_0.complex"))
        Assert.Equal(3, M.NRows)
        For r As Integer = 1 To 3
            Assert.True(Near(r, M(r, 1)) And Near(2 * (r + 0.2), M(r, 2)) And Near(2 * (r + 0.3), M(r, 3)), $"row {r}: {M(r, 2)} {M(r, 3)}")
        Next
    End Sub
End Class
