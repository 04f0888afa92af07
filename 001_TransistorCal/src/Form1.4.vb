' Builds a 4-port S-matrix Se for each frequency, combines it with the 2x2 S-matrix of the
' unknown, and stores twelve numbers per frequency. It can also read a stored solution back, write
' it as a .s2p file and save magnitude and phase plots. Solve takes the embedding source from
' ComboBoxEmbedNetwork and the unknown's source from ComboBoxTotal. A mechanism can add a random
' deviate or swap in another file, so the same routine gives either the nominal or a perturbed
' solution. Both routines rely on form-level state filled elsewhere, such as NFreq, Freq, STotal,
' ST_Solution and the JSigma stores. PlotS reads Solution.txt from its working directory.
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Initialize"

    ''' <summary>
    ''' Works in two passes. The first pass fills Se(n) for n = 1..NFreq. The second pass, for each
    ''' m, passes Se(m) and the unknown's 2x2 matrix to ExtractS or ExtractSInt and writes the
    ''' result into column 1 of Solutions, up to row 12*NFreq. The last assignment to
    ''' PerturbedSolutionIsBlockDiagonal wins, so a Total JSigma mechanism overrides whatever the
    ''' embedding pass set.
    ''' </summary>
    Sub Solve(ByVal myMechanism As Mechanism, ByRef Solutions As RealMatrix, ByRef PerturbedSolutionIsBlockDiagonal As Boolean)
        ' The arrays run from 0 to NFreq, but index 0 is never filled or read, because every loop
        ' starts at 1.
        Dim Se(NFreq), SUser(NFreq), STp(NFreq), STm(NFreq) As ComplexMatrix
        Dim n As Integer
        For n = 1 To NFreq
            ' Se uses ports 1 and 3 for the first two-port and ports 2 and 4 for the second, as
            ' the file mappings below show.
            Se(n).ReDimension(4, 4)
            SUser(n).ReDimension(2, 2)
            STp(n).ReDimension(2, 2)
            STm(n).ReDimension(2, 2)
        Next
        PerturbedSolutionIsBlockDiagonal = False
        Dim NetworkIndex As Integer
        ' If the index matches none of the cases, Se keeps whatever ReDimension left in it, and
        ' extraction still runs.
        NetworkIndex = ComboBoxEmbedNetwork.SelectedIndex
        Select Case NetworkIndex

            Case EmbedNetwork.SP1, EmbedNetwork.Gardaren2PortDir ' Measured or Ideal 8-term Error Box
                PerturbedSolutionIsBlockDiagonal = False
                ' Prepare space
                Dim SP1 As RealMatrix = New RealMatrix(NFreq, 9)
                ' Each file has 9 columns: frequency, then Re/Im pairs in the order of the .s2p
                ' header that PlotS writes (S11, S21, S12, S22).
                Dim SP2 As RealMatrix = New RealMatrix(NFreq, 9)
                ' read; a perturbed pair of error boxes from the Gardaren directory replaces SA and SB
                If myMechanism.MechanismGroup = "EmbedGardaren" Then
                    ' For the Gardaren mechanism, the embed file pair replaces both error-box
                    ' files, and the column mapping below stays the same.
                    Read(SP1, myMechanism.FileEmbed)
                    Read(SP2, myMechanism.FileEmbedAux)
                Else
                    Read(SP1, myMechanism.FileSP1)
                    Read(SP2, myMechanism.FileSP2)
                End If
                For n = 1 To NFreq
                    ' SP1 maps directly: its S21 (columns 4,5) becomes Se(3,1), the transmission
                    ' from outer port 1 to inner port 3.
                    Se(n).Element(1, 1) = toComplex(SP1.Element(n, 2), SP1.Element(n, 3))
                    Se(n).Element(1, 3) = toComplex(SP1.Element(n, 6), SP1.Element(n, 7))
                    Se(n).Element(3, 1) = toComplex(SP1.Element(n, 4), SP1.Element(n, 5))
                    Se(n).Element(3, 3) = toComplex(SP1.Element(n, 8), SP1.Element(n, 9))
                    ' SP2 is turned around, so its port 1 faces the unknown. Its S22 becomes
                    ' Se(2,2), its S11 becomes Se(4,4), and its S21 becomes Se(2,4).
                    Se(n).Element(2, 2) = toComplex(SP2.Element(n, 8), SP2.Element(n, 9))
                    Se(n).Element(2, 4) = toComplex(SP2.Element(n, 4), SP2.Element(n, 5))
                    Se(n).Element(4, 2) = toComplex(SP2.Element(n, 6), SP2.Element(n, 7))
                    Se(n).Element(4, 4) = toComplex(SP2.Element(n, 2), SP2.Element(n, 3))
                Next
                ' Isolation terms from an embedding file
                If myMechanism.MechanismGroup = "Embed" And InStr(myMechanism.MechanismName, "IsolationOutsideReal") > 0 Then
                    PerturbedSolutionIsBlockDiagonal = True
                    Dim SIsolation As RealMatrix = New RealMatrix(NFreq, 9, ".s2p")
                    Dim SIsolation2x2 As ComplexMatrix = New ComplexMatrix(2, 2)
                    Read(SIsolation, myMechanism.FileEmbed)
                    For n = 1 To NFreq
                        SIsolation2x2 = SIsolation.SMatrix(n)
                        ' The "Outside" blocks fill the coupling between the two outer ports, 1
                        ' and 2.
                        Se(n).Re(1, 2) = Abs(SIsolation2x2.Element(1, 2)) / Math.Sqrt(2)
                        Se(n).Re(2, 1) = Abs(SIsolation2x2.Element(2, 1)) / Math.Sqrt(2)
                    Next
                End If
                If myMechanism.MechanismGroup = "Embed" And InStr(myMechanism.MechanismName, "IsolationOutsideImag") > 0 Then
                    PerturbedSolutionIsBlockDiagonal = True
                    Dim SIsolation As RealMatrix = New RealMatrix(NFreq, 9, ".s2p")
                    Dim SIsolation2x2 As ComplexMatrix = New ComplexMatrix(2, 2)
                    Read(SIsolation, myMechanism.FileEmbed)
                    For n = 1 To NFreq
                        SIsolation2x2 = SIsolation.SMatrix(n)
                        Se(n).Im(1, 2) = Abs(SIsolation2x2.Element(1, 2)) / Math.Sqrt(2)
                        Se(n).Im(2, 1) = Abs(SIsolation2x2.Element(2, 1)) / Math.Sqrt(2)
                    Next
                End If
                If myMechanism.MechanismGroup = "Embed" And InStr(myMechanism.MechanismName, "IsolationInsideReal") > 0 Then
                    PerturbedSolutionIsBlockDiagonal = True
                    Dim SIsolation As RealMatrix = New RealMatrix(NFreq, 9, ".s2p")
                    Dim SIsolation2x2 As ComplexMatrix = New ComplexMatrix(2, 2)
                    Read(SIsolation, myMechanism.FileEmbed)
                    For n = 1 To NFreq
                        SIsolation2x2 = SIsolation.SMatrix(n)
                        ' The "Inside" blocks put the same magnitudes on the coupling between the
                        ' inner ports, 3 and 4.
                        Se(n).Re(3, 4) = Abs(SIsolation2x2.Element(1, 2)) / Math.Sqrt(2)
                        Se(n).Re(4, 3) = Abs(SIsolation2x2.Element(2, 1)) / Math.Sqrt(2)
                    Next
                End If
                If myMechanism.MechanismGroup = "Embed" And InStr(myMechanism.MechanismName, "IsolationInsideImag") > 0 Then
                    PerturbedSolutionIsBlockDiagonal = True
                    Dim SIsolation As RealMatrix = New RealMatrix(NFreq, 9, ".s2p")
                    Dim SIsolation2x2 As ComplexMatrix = New ComplexMatrix(2, 2)
                    Read(SIsolation, myMechanism.FileEmbed)
                    For n = 1 To NFreq
                        SIsolation2x2 = SIsolation.SMatrix(n)
                        Se(n).Im(3, 4) = Abs(SIsolation2x2.Element(1, 2)) / Math.Sqrt(2)
                        Se(n).Im(4, 3) = Abs(SIsolation2x2.Element(2, 1)) / Math.Sqrt(2)
                    Next
                End If
            Case EmbedNetwork.SolVect ' interior model
                ' The index is read from the mechanism only when the covariance mechanism matches;
                ' otherwise this default is never used.
                Dim ST_JSigma_Index As Integer = 1
                ' Row k of this 40-element deviate vector is added to ST_Solution column k+1. For
                ' example, rows 1 and 2 go with columns 2 and 3 for Se(1,1), and rows 33 and 34 go
                ' with columns 34 and 35.
                Dim StatistiCAL_Covariance_Matrix As RealMatrix = New RealMatrix(40, 1)
                For n = 1 To NFreq
                    ' The test does not depend on n, but the deviate does: frequency n takes
                    ' column ST_JSigma_Index of its own ST_JSigma_Store(n).
                    If myMechanism.MechanismGroup = "Embed" And InStr(myMechanism.MechanismName, "StatistiCALCovarianceMatrix") > 0 Then
                        PerturbedSolutionIsBlockDiagonal = True
                        ST_JSigma_Index = myMechanism.JsigmaIndex ' Select JSigma random deviate for correct puposes
                        StatistiCAL_Covariance_Matrix.Fill(ST_JSigma_Store(n).Vector(ST_JSigma_Index)) ' Use a covariance matrix from the StatisCAL package
                    Else
                        ' A zero deviate leaves every Se term below equal to its ST_Solution
                        ' value, so the nominal path shares the same code.
                        StatistiCAL_Covariance_Matrix.Fill(0.0, 1, -1, 1, -1) ' Otherwise, use a zero covariance matrix
                    End If
                    ' Load S-matrix for network
                    ' Fill in matrix Se with values from ST_Solution.
                    Se(n).Element(1, 1) = toComplex(ST_Solution.Element(n, 2), ST_Solution.Element(n, 3)) + toComplex(StatistiCAL_Covariance_Matrix.Element(1, 1), StatistiCAL_Covariance_Matrix.Element(2, 1))
                    ' One pair of columns fills both transmission terms, so the first two-port is
                    ' kept reciprocal.
                    Se(n).Element(1, 3) = toComplex(ST_Solution.Element(n, 6), ST_Solution.Element(n, 7)) + toComplex(StatistiCAL_Covariance_Matrix.Element(5, 1), StatistiCAL_Covariance_Matrix.Element(6, 1))
                    Se(n).Element(3, 1) = toComplex(ST_Solution.Element(n, 6), ST_Solution.Element(n, 7)) + toComplex(StatistiCAL_Covariance_Matrix.Element(5, 1), StatistiCAL_Covariance_Matrix.Element(6, 1))
                    Se(n).Element(3, 3) = toComplex(ST_Solution.Element(n, 4), ST_Solution.Element(n, 5)) + toComplex(StatistiCAL_Covariance_Matrix.Element(3, 1), StatistiCAL_Covariance_Matrix.Element(4, 1))
                    ' Cp and Cm are not stored directly in Se. Only their product and quotient
                    ' are.
                    Dim Cp As Complex = New Complex(ST_Solution.Element(n, 12) + StatistiCAL_Covariance_Matrix.Element(11, 1), ST_Solution.Element(n, 13) + StatistiCAL_Covariance_Matrix.Element(12, 1))
                    Dim Cm As Complex = New Complex(ST_Solution.Element(n, 14) + StatistiCAL_Covariance_Matrix.Element(13, 1), ST_Solution.Element(n, 15) + StatistiCAL_Covariance_Matrix.Element(14, 1))
                    Se(n).Element(2, 2) = toComplex(ST_Solution.Element(n, 10), ST_Solution.Element(n, 11)) + toComplex(StatistiCAL_Covariance_Matrix.Element(9, 1), StatistiCAL_Covariance_Matrix.Element(10, 1))
                    ' With Cp = 0.9 and Cm = 2, Se(2,4) = 1.8 and Se(4,2) = 0.45, so their product
                    ' is Cp squared and their ratio is Cm squared.
                    Se(n).Element(2, 4) = Cp * Cm
                    Se(n).Element(4, 2) = Cp / Cm
                    Se(n).Element(4, 4) = toComplex(ST_Solution.Element(n, 8), ST_Solution.Element(n, 9)) + toComplex(StatistiCAL_Covariance_Matrix.Element(7, 1), StatistiCAL_Covariance_Matrix.Element(8, 1))
                    ' With the interior model, the 1-2 cross term is the same both ways. Otherwise
                    ' it is divided by Cm one way and multiplied the other, which leaves its
                    ' product unchanged: (x/Cm)*(x*Cm) = x².
                    If CheckInteriorModel.Checked Then
                        Se(n).Element(1, 2) = toComplex(ST_Solution.Element(n, 34) + StatistiCAL_Covariance_Matrix.Element(33, 1), ST_Solution.Element(n, 35) + StatistiCAL_Covariance_Matrix.Element(34, 1))
                        Se(n).Element(2, 1) = toComplex(ST_Solution.Element(n, 34) + StatistiCAL_Covariance_Matrix.Element(33, 1), ST_Solution.Element(n, 35) + StatistiCAL_Covariance_Matrix.Element(34, 1))
                    Else
                        Se(n).Element(1, 2) = toComplex(ST_Solution.Element(n, 34) + StatistiCAL_Covariance_Matrix.Element(33, 1), ST_Solution.Element(n, 35) + StatistiCAL_Covariance_Matrix.Element(34, 1)) / Cm
                        Se(n).Element(2, 1) = toComplex(ST_Solution.Element(n, 34) + StatistiCAL_Covariance_Matrix.Element(33, 1), ST_Solution.Element(n, 35) + StatistiCAL_Covariance_Matrix.Element(34, 1)) * Cm
                    End If
                    ' Columns 36 and 37 fill the 1-4 coupling symmetrically, with no Cm factor in
                    ' either mode.
                    Se(n).Element(1, 4) = toComplex(ST_Solution.Element(n, 36) + StatistiCAL_Covariance_Matrix.Element(35, 1), ST_Solution.Element(n, 37) + StatistiCAL_Covariance_Matrix.Element(36, 1))
                    Se(n).Element(4, 1) = toComplex(ST_Solution.Element(n, 36) + StatistiCAL_Covariance_Matrix.Element(35, 1), ST_Solution.Element(n, 37) + StatistiCAL_Covariance_Matrix.Element(36, 1))
                    ' The 3-2 cross term follows the same Cm rule as the 1-2 term above.
                    If CheckInteriorModel.Checked Then
                        Se(n).Element(3, 2) = toComplex(ST_Solution.Element(n, 38) + StatistiCAL_Covariance_Matrix.Element(37, 1), ST_Solution.Element(n, 39) + StatistiCAL_Covariance_Matrix.Element(38, 1))
                        Se(n).Element(2, 3) = toComplex(ST_Solution.Element(n, 38) + StatistiCAL_Covariance_Matrix.Element(37, 1), ST_Solution.Element(n, 39) + StatistiCAL_Covariance_Matrix.Element(38, 1))
                    Else
                        Se(n).Element(3, 2) = toComplex(ST_Solution.Element(n, 38) + StatistiCAL_Covariance_Matrix.Element(37, 1), ST_Solution.Element(n, 39) + StatistiCAL_Covariance_Matrix.Element(38, 1)) / Cm
                        Se(n).Element(2, 3) = toComplex(ST_Solution.Element(n, 38) + StatistiCAL_Covariance_Matrix.Element(37, 1), ST_Solution.Element(n, 39) + StatistiCAL_Covariance_Matrix.Element(38, 1)) * Cm
                    End If
                    ' Columns 40 and 41 fill the coupling between the inner ports symmetrically.
                    Se(n).Element(3, 4) = toComplex(ST_Solution.Element(n, 40) + StatistiCAL_Covariance_Matrix.Element(39, 1), ST_Solution.Element(n, 41) + StatistiCAL_Covariance_Matrix.Element(40, 1))
                    Se(n).Element(4, 3) = toComplex(ST_Solution.Element(n, 40) + StatistiCAL_Covariance_Matrix.Element(39, 1), ST_Solution.Element(n, 41) + StatistiCAL_Covariance_Matrix.Element(40, 1))
                Next

            Case EmbedNetwork.CircuitSim ' Read 4-port network model from a file
                PerturbedSolutionIsBlockDiagonal = False
                ' Prepare space
                Dim SP As RealMatrix
                ' read
                Read4Port(SP, myMechanism.FileSP1)
                ' 33 columns means a frequency column plus 16 complex terms with two columns each.
                ' The file must also have exactly one row per frequency.
                If SP.NCols <> 33 Then Throw New ApplicationException("Error in columns in circuit simulation file " & myMechanism.FileSP1)
                If SP.NRows <> NFreq Then Throw New ApplicationException("Error in frequencies in circuit simulation file " & myMechanism.FileSP1)
                For n = 1 To NFreq
                    For j As Integer = 1 To 4
                        For k As Integer = 1 To 4
                            ' Terms are stored row-major with Re before Im. For example, j = 2, k
                            ' = 3 gives 8 + 4 + 2 = 14 for Re and 15 for Im; j = 4, k = 4 gives
                            ' columns 32 and 33.
                            Se(n).Re(j, k) = SP.Element(n, 8 * (j - 1) + 2 * (k - 1) + 2)
                            Se(n).Im(j, k) = SP.Element(n, 8 * (j - 1) + 2 * (k - 1) + 3)
                        Next
                    Next
                Next

            Case EmbedNetwork.Pads ' Turn a 500 Ohm 2-port into 4-port single-ended network with isolators.
                PerturbedSolutionIsBlockDiagonal = False
                ' The single 2-port file is copied onto both halves of the 4-port below.
                Dim SE2 As RealMatrix = New RealMatrix(NFreq, 9, ".s2p")
                Dim SF As ComplexMatrix = New ComplexMatrix(2, 2)
                Dim S0 As ComplexMatrix = New ComplexMatrix(2, 2)
                Dim TDirect As ComplexMatrix = New ComplexMatrix(2, 2)
                Dim Rs, Rp, dTp As Complex
                ' S0 is the 2x2 identity matrix.
                S0.Element(1, 1) = toComplex(1, 0)
                S0.Element(2, 1) = toComplex(0, 0)
                S0.Element(2, 2) = S0.Element(1, 1)
                S0.Element(1, 2) = S0.Element(2, 1)

                Read(SE2, myMechanism.FileSP1)

                For n = 1 To NFreq
                    TDirect = SE2.SMatrix(n)
                    ' This is the normalized admittance form y = (I+S)^-1 (I-S). It needs I+S to
                    ' be invertible at every frequency.
                    SF = (S0 + TDirect) ^ -1 * (S0 - TDirect)

                    ' Rs and Rp add 2 to the diagonal admittances, and dTp is the determinant of
                    ' that shifted matrix.
                    Rs = toComplex(2, 0) + SF.Element(1, 1)
                    Rp = toComplex(2, 0) + SF.Element(2, 2)
                    dTp = Rs * Rp - SF.Element(1, 2) * SF.Element(2, 1)
                    Dim TS As Complex
                    ' Averaging y12 and y21 gives one symmetric cross value that is used for every
                    ' coupling term.
                    TS = -0.5 * (SF.Element(1, 2) + SF.Element(2, 1))

                    ' For example, S = 0 gives y = I, Rs = Rp = 3, dTp = 9 and TS = 0. Then
                    ' Se(1,1) = 6/9 - 1 = -1/3, Se(1,3) = 2/3, and all cross terms are 0, which
                    ' are the values of a unit shunt admittance across a matched through line.
                    Se(n).Element(1, 1) = 2 * Rp / dTp - 1
                    Se(n).Element(3, 3) = Se(n).Element(1, 1)
                    Se(n).Element(2, 1) = 2 * TS / dTp
                    Se(n).Element(1, 2) = Se(n).Element(2, 1)
                    ' The same value goes into all eight terms that link the 1-3 path with the 2-4
                    ' path.
                    Se(n).Element(4, 1) = Se(n).Element(2, 1)
                    Se(n).Element(1, 4) = Se(n).Element(2, 1)
                    Se(n).Element(3, 2) = Se(n).Element(2, 1)
                    Se(n).Element(2, 3) = Se(n).Element(2, 1)
                    Se(n).Element(4, 3) = Se(n).Element(2, 1)
                    Se(n).Element(3, 4) = Se(n).Element(2, 1)

                    ' Reflection and transmission differ by exactly 1, as in a shunt element:
                    ' Se(1,3) = Se(1,1) + 1.
                    Se(n).Element(1, 3) = 2 * Rp / dTp
                    Se(n).Element(3, 1) = Se(n).Element(1, 3)
                    Se(n).Element(2, 2) = 2 * Rs / dTp - 1
                    Se(n).Element(4, 4) = Se(n).Element(2, 2)
                    Se(n).Element(2, 4) = 2 * Rs / dTp
                    Se(n).Element(4, 2) = Se(n).Element(2, 4)
                Next

        End Select
        Dim m As Integer
        ' A perturbed DUT measurement (PertDUT, or a solution of the index-file mode) replaces
        ' STotal for its mechanism.
        Dim SPerturbed As New RealMatrix(NFreq, 9, ".s2p")
        ' The perturbed DUT file is used only outside the JSigma mode, and only for a mechanism in
        ' the "Total" group.
        Dim IsPerturbedDUT As Boolean = ComboBoxTotal.SelectedIndex <> TotalModes.TotalJsigma And myMechanism.MechanismGroup = "Total"
        If IsPerturbedDUT Then
            ' The file is read once, before the loop. Each frequency then takes its own 2x2 matrix
            ' from it.
            Read(SPerturbed, myMechanism.FileS)
        End If
        For m = 1 To NFreq
            ' Only element (1,1) of this small array is created and used.
            Dim S3(1, 1) As ComplexMatrix
            S3(1, 1) = New ComplexMatrix(2, 2)
            ' Load S-matrix for unknown
            ' Note: JSigma is stored as a residual from the mean
            S3(1, 1).Fill(STotal(m))
            ' Only index 1 adds a deviate. Indices 0 and 2 use STotal(m) as measured, or the
            ' perturbed measurement of a Total mechanism.
            Select Case ComboBoxTotal.SelectedIndex
                Case TotalModes.TotalJsigma
                    ' First case is unimportant.  We will not use the total Jsigma in calculating the corrected solution.
                    ' JSigma_Total = 0.0 mathematically.  It may not due to calculation changes due to different number of matrix multiplications.
                    If myMechanism.MechanismGroup = "Total" And InStr(myMechanism.MechanismName, "JSigmaMat") > 0 Then
                        ' Users S tilde has a JSigma random deviate that needs to be removed
                        PerturbedSolutionIsBlockDiagonal = False
                        ' The JSigma store uses the same layout as Solutions: twelve rows per
                        ' frequency, with the first eight holding Re/Im of S11, S12, S21 and S22.
                        ' For example, m = 3 adds rows 25 to 32 of column JsigmaIndex.
                        S3(1, 1).Element(1, 1) = S3(1, 1).Element(1, 1) + toComplex(JSigma_Total.Element(12 * (m - 1) + 1, myMechanism.JsigmaIndex), JSigma_Total.Element(12 * (m - 1) + 2, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(1, 2) = S3(1, 1).Element(1, 2) + toComplex(JSigma_Total.Element(12 * (m - 1) + 3, myMechanism.JsigmaIndex), JSigma_Total.Element(12 * (m - 1) + 4, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(2, 1) = S3(1, 1).Element(2, 1) + toComplex(JSigma_Total.Element(12 * (m - 1) + 5, myMechanism.JsigmaIndex), JSigma_Total.Element(12 * (m - 1) + 6, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(2, 2) = S3(1, 1).Element(2, 2) + toComplex(JSigma_Total.Element(12 * (m - 1) + 7, myMechanism.JsigmaIndex), JSigma_Total.Element(12 * (m - 1) + 8, myMechanism.JsigmaIndex))
                    End If


                    ' Second case is the FullJsigmaBD model
                    If myMechanism.MechanismGroup = "Total" And InStr(myMechanism.MechanismName, "JSigmaBDMat") > 0 Then
                        ' Users S tilde has a JSigma random deviate that needs to be removed
                        PerturbedSolutionIsBlockDiagonal = True
                        ' The block-diagonal store is read with the same row layout, and it sets
                        ' the flag to True instead of False.
                        S3(1, 1).Element(1, 1) = S3(1, 1).Element(1, 1) + toComplex(JSigmaBD_Total.Element(12 * (m - 1) + 1, myMechanism.JsigmaIndex), JSigmaBD_Total.Element(12 * (m - 1) + 2, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(1, 2) = S3(1, 1).Element(1, 2) + toComplex(JSigmaBD_Total.Element(12 * (m - 1) + 3, myMechanism.JsigmaIndex), JSigmaBD_Total.Element(12 * (m - 1) + 4, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(2, 1) = S3(1, 1).Element(2, 1) + toComplex(JSigmaBD_Total.Element(12 * (m - 1) + 5, myMechanism.JsigmaIndex), JSigmaBD_Total.Element(12 * (m - 1) + 6, myMechanism.JsigmaIndex))
                        S3(1, 1).Element(2, 2) = S3(1, 1).Element(2, 2) + toComplex(JSigmaBD_Total.Element(12 * (m - 1) + 7, myMechanism.JsigmaIndex), JSigmaBD_Total.Element(12 * (m - 1) + 8, myMechanism.JsigmaIndex))
                    End If
                Case TotalModes.TotalS, 2
                    ' The whole measured matrix for frequency m is replaced, not just shifted.
                    If IsPerturbedDUT Then S3(1, 1).Fill(SPerturbed.SMatrix(m))
            End Select
            Dim SFinal As ComplexMatrix = New ComplexMatrix(4, 4)
            ' ExtractSInt is used only when the interior option is checked and SolVect is
            ' selected. This matches the choice of Cm factors made while building Se.
            If CheckInteriorModel.Checked And ComboBoxEmbedNetwork.SelectedIndex = EmbedNetwork.SolVect Then
                SFinal = ExtractSInt(Se(m), S3(1, 1))
            Else
                SFinal = ExtractS(Se(m), S3(1, 1))
            End If
            Dim a, b, c, d As Double
            ' UFromS derives four extra values from SFinal, which go into slots 9 to 12 of the
            ' frequency's block.
            UFromS(SFinal, a, b, c, d)
            ' Frequency m owns rows 12(m-1)+1 to 12m. For example, m = 2 writes rows 13 to 24:
            ' Re/Im of S11, S12, S21, S22, then a, b, c and d.
            Solutions.Element(12 * (m - 1) + 1, 1) = SFinal.Re(1, 1)
            Solutions.Element(12 * (m - 1) + 2, 1) = SFinal.Im(1, 1)
            Solutions.Element(12 * (m - 1) + 3, 1) = SFinal.Re(1, 2)
            Solutions.Element(12 * (m - 1) + 4, 1) = SFinal.Im(1, 2)
            Solutions.Element(12 * (m - 1) + 5, 1) = SFinal.Re(2, 1)
            Solutions.Element(12 * (m - 1) + 6, 1) = SFinal.Im(2, 1)
            Solutions.Element(12 * (m - 1) + 7, 1) = SFinal.Re(2, 2)
            Solutions.Element(12 * (m - 1) + 8, 1) = SFinal.Im(2, 2)
            Solutions.Element(12 * (m - 1) + 9, 1) = a
            Solutions.Element(12 * (m - 1) + 10, 1) = b
            Solutions.Element(12 * (m - 1) + 11, 1) = c
            Solutions.Element(12 * (m - 1) + 12, 1) = d
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds an s2p table from Solution.txt and the form's Freq vector. It writes the table to
    ''' file only when no graph is shown, and it always saves dB and phase images to WorkingDir.
    ''' </summary>
    Sub PlotS(ByVal Index As Integer, ByVal ShowGraph As Boolean, Optional ByVal WorkingDir As String = "", Optional ByVal AddFileName As String = "")
        ' With no working directory given, the Temp folder under the user's application data is
        ' used for both input and output.
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp"
        Dim Solution As RealMatrix = New RealMatrix(1, 1)
        Dim SFinal As RealMatrix = New RealMatrix(NFreq, 1)
        Dim CorrectedHeader(1) As String
        Dim vz As ComplexMatrix = New ComplexMatrix(NFreq, 1)
        ' Create and save .s2p file
        CorrectedHeader(0) = "!PELSALIO CalibrateDUT Plus"
        Read(Solution, WorkingDir & "\Solution.txt")
        ' Offsets 1,2,5,6,3,4,7,8 turn the S11, S12, S21, S22 order that Solve uses into the S11,
        ' S21, S12, S22 order of the header below. Freq is the first column.
        SFinal = Augment(Freq, GetValues(Solution, 1))
        SFinal = Augment(SFinal, GetValues(Solution, 2))
        SFinal = Augment(SFinal, GetValues(Solution, 5))
        SFinal = Augment(SFinal, GetValues(Solution, 6))
        SFinal = Augment(SFinal, GetValues(Solution, 3))
        SFinal = Augment(SFinal, GetValues(Solution, 4))
        SFinal = Augment(SFinal, GetValues(Solution, 7))
        SFinal = Augment(SFinal, GetValues(Solution, 8))
        CorrectedHeader(1) = "!Frequency (GHz), Re(S11), Im(S11), Re(S21), Im(S21), Re(S12), Im(S12), Re(S22), Im(S22)"
        ' Interactive display skips both .s2p files. The extra copy named after AddFileName is
        ' written only when a name is given.
        If Not ShowGraph Then Write(SFinal, WorkingDir & "\S.s2p", CorrectedHeader)
        If Not ShowGraph And AddFileName <> "" Then Write(SFinal, WorkingDir & "\S_" & AddFileName & "_Corrected.s2p", CorrectedHeader)

        ' PlotS parameters vs frequency
        Dim MagSFinal As Plot = New Plot("Frequency (GHz)", "Magnitude of transmission or reflection coefficient (dB)", FileNameProposal, False, XMAx, XStep)
        ' Each curve joins a Re/Im column pair as Re + j*Im. For example, columns 2 and 3 give S11
        ' and columns 4 and 5 give S21.
        vz = toComplex(0, 1) * SFinal.Vector(3)
        vz = SFinal.Vector(2) + vz
        MagSFinal.AddCurve(Freq, dB(vz), "S11")
        vz = toComplex(0, 1) * SFinal.Vector(5)
        vz = SFinal.Vector(4) + vz
        MagSFinal.AddCurve(Freq, dB(vz), "S21")
        vz = toComplex(0, 1) * SFinal.Vector(7)
        vz = SFinal.Vector(6) + vz
        MagSFinal.AddCurve(Freq, dB(vz), "S12")
        vz = toComplex(0, 1) * SFinal.Vector(9)
        vz = SFinal.Vector(8) + vz
        MagSFinal.AddCurve(Freq, dB(vz), "S22")
        If ShowGraph Then MagSFinal.Show()
        ' The image is saved whether or not the graph is shown, and it overwrites any earlier
        ' SParamsdB.png.
        MagSFinal.SaveToFile(WorkingDir & "\SParamsdB.png")

        ' The phase plot pairs the same columns as the magnitude plot, so the curve labels stay
        ' matched to the header order.
        Dim PhaseSFinal As Plot = New Plot("Frequency (GHz)", "Phase of transmission or reflection coefficient (degrees)", FileNameProposal, False, XMAx, XStep)
        vz = toComplex(0, 1) * SFinal.Vector(3)
        vz = SFinal.Vector(2) + vz
        PhaseSFinal.AddCurve(Freq, Phase(vz), "S11")
        vz = toComplex(0, 1) * SFinal.Vector(5)
        vz = SFinal.Vector(4) + vz
        PhaseSFinal.AddCurve(Freq, Phase(vz), "S21")
        vz = toComplex(0, 1) * SFinal.Vector(7)
        vz = SFinal.Vector(6) + vz
        PhaseSFinal.AddCurve(Freq, Phase(vz), "S12")
        vz = toComplex(0, 1) * SFinal.Vector(9)
        vz = SFinal.Vector(8) + vz
        PhaseSFinal.AddCurve(Freq, Phase(vz), "S22")
        If ShowGraph Then PhaseSFinal.Show()
        ' Like the magnitude image, the phase image is always saved and overwrites the previous
        ' file.
        PhaseSFinal.SaveToFile(WorkingDir & "\SParamsPhase.png")
    End Sub



#End Region

End Class
