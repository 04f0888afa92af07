' Computes gain figures for a two-port from its S-matrix, and builds the list of calibration
' uncertainty mechanisms from the form's inputs. BuildMechanisms first fills the standard file
' paths through SetStandardPartsOfMechanisms. It then adds base and perturbation entries to
' myMechanismRepository, first for the chosen embedding network and then for the chosen total
' network. One Mechanism object is reused throughout, so its standard paths are reset after loops
' that overwrite them. It then loads the total S-parameters per frequency into STotal, optionally
' removes isolation leakage and switch terms, and proposes an output file name. UFromS stands
' alone and turns S into impedance and h-parameter forms to derive U, |h21|, |S21/S12| and the
' maximum available gain.
Imports Measurement
Imports System.IO
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Subroutines"


    ''' <summary>
    ''' Only U, magh21, MSG and Gmax are returned; every other quantity computed here stays local.
    ''' The S-matrix must be 2x2 and I−S must be invertible, or the matrix inverse below has nothing
    ''' to work on.
    ''' </summary>
    Public Sub UFromS(ByVal S As ComplexMatrix, ByRef U As Double, ByRef magh21 As Double, ByRef MSG As Double, ByRef Gmax As Double)
        Dim T As New ComplexMatrix(2, 2)
        Dim TCV As New ComplexMatrix(2, 2)
        Dim TC As New ComplexMatrix(2, 2)
        Dim SR As New ComplexMatrix(2, 2)
        Dim G11outInv, G22, detS As Complex
        Dim Kout As Double
        ' TC is 50 times the identity and SR is the identity, so T = (I−S)^-1(I+S)·50 is the
        ' impedance matrix Z for a 50-ohm reference, and TCV is the admittance matrix Y. For
        ' example, S = 0 gives Z = 50·I.
        TC.Element(1, 1) = toComplex(50, 0)
        TC.Element(2, 1) = toComplex(0.0#, 0)
        TC.Element(2, 2) = TC.Element(1, 1)
        TC.Element(1, 2) = TC.Element(2, 1)
        SR.Element(1, 1) = toComplex(1.0#, 0)
        SR.Element(2, 1) = toComplex(0.0#, 0)
        SR.Element(2, 2) = SR.Element(1, 1)
        SR.Element(1, 2) = SR.Element(2, 1)
        T = ((SR - S) ^ -1 * (SR + S)) * TC
        TCV = T ^ -1

        Dim A, Av, MSGv As Double
        Dim MAG As Double
        ' Kout is Mason's unilateral gain U in Z-parameters: |Z12−Z21|² divided by 4(ReZ11·ReZ22 −
        ' ReZ12·ReZ21).
        Kout = Abs(T.Element(1, 2) - T.Element(2, 1)) ^ 2 / (4 * (Re(T.Element(1, 1)) * Re(T.Element(2, 2)) - Re(T.Element(1, 2)) * Re(T.Element(2, 1))))
        Av = Abs(TCV.Element(1, 2) - TCV.Element(2, 1)) ^ 2 / (4 * (Re(TCV.Element(1, 1)) * Re(TCV.Element(2, 2)) - Re(TCV.Element(1, 2)) * Re(TCV.Element(2, 1))))
        detS = S.Element(1, 1) * S.Element(2, 2) - S.Element(1, 2) * S.Element(2, 1)
        A = (1 - Abs(S.Element(1, 1)) ^ 2 - Abs(S.Element(2, 2)) ^ 2 + Abs(detS) ^ 2) / (2 * Abs(S.Element(2, 1) * S.Element(1, 2)))
        If A > 1000000.0# Then
            MAG = Abs(S.Element(2, 1) / S.Element(1, 2)) / (2 * A)
        ElseIf A > 1 Then
            MAG = Math.Sqrt(A * A - 1) * Abs(S.Element(2, 1) / S.Element(1, 2))
        Else
            MAG = 1 / Abs(A - Sqrt(A * A - 1)) * Abs(S.Element(2, 1) / S.Element(1, 2))
        End If
        ' In h-parameter terms, 1/Y11 is h11 and 1/Z22 is h22. Y21/Y11 below is h21, and Z12/Z22
        ' is h12.
        G11outInv = toComplex(1.0#, 0) / TCV.Element(1, 1)
        G22 = toComplex(1.0#, 0) / T.Element(2, 2)
        Dim h21inv, Gsinv As Complex
        h21inv = G11outInv * TCV.Element(2, 1)
        magh21 = Abs(h21inv)
        Gsinv = G22 * T.Element(1, 2)
        Dim k, GmaxValue, Gmax1 As Double
        k = Abs(h21inv + Gsinv) ^ 2 / ( _
        4 * (Re(G11outInv) * Re(G22) + Im(h21inv) * Im(Gsinv)))
        ' |h21/h12| equals |Y21/Y12|, which in turn equals |S21/S12|. This maximum stable gain is
        ' what comes back through MSG.
        Dim g_magtotal As Double = (Abs(h21inv / Gsinv))

        ' With the Rollett factor K = (2·Re h11·Re h22 − Re(h12·h21))/|h12·h21|, Gmax1 works out
        ' to |h21/h12|/(2K) and GmaxValue to 1/K.
        Gmax1 = (Abs(h21inv) ^ 2 / (4 * Re(G11outInv) * Re(G22) - 2 * Re(h21inv * Gsinv)))
        GmaxValue = 2 * Gmax1 * Abs(Gsinv / h21inv)

        ' The expression simplifies to |h21/h12|·(K − √(K²−1)), the maximum available gain.
        ' Example with K = 1.25: 1/K = 0.8, √(1−0.64) = 0.6, 2·0.4/0.64 = 1.25, and times
        ' |h21/h12|/2.5 this gives 0.5·|h21/h12|. The direct form gives the same, since 1.25 −
        ' 0.75 = 0.5.
        MSGv = 2 * Abs(1 - Sqrt(1 - GmaxValue * GmaxValue)) / (GmaxValue * GmaxValue) * Gmax1

        ' U goes out from the Z-form, MSG gets |h21/h12|, and Gmax gets the maximum available
        ' gain.
        U = Kout
        MSG = g_magtotal
        Gmax = MSGv

    End Sub

    ''' <summary>
    ''' Copies the chosen embedding network's files into FileSP1 and FileSP2, and the total
    ''' network's S file into FileS. A selected index with no matching Case leaves those fields as
    ''' they were. BuildMechanisms calls this again after loops overwrite these fields, so later
    ''' entries and the final S read see the standard paths.
    ''' </summary>
    Private Sub SetStandardPartsOfMechanisms(ByRef myMechanism As Mechanism)
        Select Case ComboBoxEmbedNetwork.SelectedIndex
            Case EmbedNetwork.SP1
                myMechanism.FileSP1 = TextEmbed_SP1.Text
                myMechanism.FileSP2 = TextEmbed_SP2.Text
            Case EmbedNetwork.SolVect
                myMechanism.FileSP1 = TextEmbed_SolVect.Text
                myMechanism.FileSP2 = ""

            Case EmbedNetwork.Gardaren2PortDir
                ' The two-port directory mode expects fixed file names SA.txt and SB.txt inside
                ' the chosen folder.
                myMechanism.FileSP1 = TextEmbed_Gardaren2PortDir.Text & "\SA.txt"
                myMechanism.FileSP2 = TextEmbed_Gardaren2PortDir.Text & "\SB.txt"
            Case EmbedNetwork.CircuitSim
                myMechanism.FileSP1 = TextEmbed_CircuitSim.Text
                myMechanism.FileSP2 = ""
            Case EmbedNetwork.Pads
                myMechanism.FileSP1 = TextEmbed_Pads.Text
                myMechanism.FileSP2 = ""

        End Select

        ' Cases 2 and 3 are matched by plain index rather than by TotalModes members. Index 2 is
        ' the directory mode and index 3 the solution-vector DUT file.
        Select Case ComboBoxTotal.SelectedIndex
            Case TotalModes.TotalS
                myMechanism.FileS = Me.DUTName
            Case TotalModes.TotalJsigma
                myMechanism.FileS = TextTotal_TotalS.Text
            Case 3
                myMechanism.FileS = TextTotal_SolVectDUT.Text
            Case 2
                Dim idx As Integer = Math.Max(InStrRev(TextTotal_Gardaren2PortDir.Text, "\"), InStrRev(TextTotal_Gardaren2PortDir.Text, "/"))
                ' The sample prefix is the last path segment with its final 11 characters dropped,
                ' so a 15-character folder name gives a 4-character prefix. A segment shorter than
                ' 11 characters makes the length negative, and Mid throws. The segment starts after
                ' the last "\" or "/"; with neither, the whole text is used.
                Dim sample As String = Mid(TextTotal_Gardaren2PortDir.Text, idx + 1, Len(TextTotal_Gardaren2PortDir.Text) - idx - 11)
                ' FileS becomes the prefix followed by "0.txt" inside the chosen folder; for
                ' example, prefix ABCD gives ABCD0.txt.
                myMechanism.FileS = TextTotal_Gardaren2PortDir.Text & "\" & sample & "0.txt"
        End Select

    End Sub

    ''' <summary>
    ''' Failed checks set BuildError and show a message, but processing carries on, so the caller
    ''' must test the flag. The single Mechanism instance keeps its group, file fields and
    ''' JsigmaIndex between Add calls unless they are reassigned, so later entries inherit the
    ''' values of earlier ones.
    ''' </summary>
    Private Sub BuildMechanisms(ByRef BuildError As Boolean)
        Dim myMechanism As New Mechanism
        Dim mySP As New RealMatrix(1, 1, "")
        BuildError = False


        ' The standard paths must be set before the branches, because the solution-vector branch
        ' reads ST_Solution from FileSP1.
        SetStandardPartsOfMechanisms(myMechanism)

        Select Case ComboBoxEmbedNetwork.SelectedIndex
            Case EmbedNetwork.SP1
                ' Embed network
                ' Base
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                ' Each embedding branch starts with a systematic "Unpreturbed" entry in the
                ' BaseCalibration group.
                myMechanismRepository.Add(myMechanism)

                ' Both files must exist and read as 9 columns: frequency plus the real and
                ' imaginary parts of four S-parameters, the layout the switch-term step reads.
                ' mySP is reused for both files, and only their column count is checked.
                If My.Computer.FileSystem.FileExists(TextEmbed_SP1.Text) And My.Computer.FileSystem.FileExists(TextEmbed_SP2.Text) Then
                    Read(mySP, TextEmbed_SP1.Text, ,)
                    If mySP.NCols <> 9 Then
                        MsgBox("Warning: Scattering parameter files incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If
                    Read(mySP, TextEmbed_SP2.Text, ,)
                    If mySP.NCols <> 9 Then
                        MsgBox("Warning: Scattering parameter files incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If
                Else
                    MsgBox("Warning: Scattering parameter files do not exist!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                    BuildError = True
                End If


                ' Each isolation file yields two entries, "Real" and "Imag", which share the same
                ' FileEmbed.
                myMechanism.MechanismGroup = "Embed"
                If My.Computer.FileSystem.FileExists(TextEmbed_Plain_IsolationOutside.Text) Then
                    myMechanism.MechanismName = "IsolationOutsideReal"
                    myMechanism.Systematic = False
                    myMechanism.FileEmbed = TextEmbed_Plain_IsolationOutside.Text
                    myMechanismRepository.Add(myMechanism)

                    ' Isolation outside
                    myMechanism.MechanismName = "IsolationOutsideImag"
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                End If

                If My.Computer.FileSystem.FileExists(TextEmbed_Plain_IsolationInside.Text) Then
                    ' Isolation inside
                    myMechanism.MechanismName = "IsolationInsideReal"
                    myMechanism.Systematic = False
                    myMechanism.FileEmbed = TextEmbed_Plain_IsolationInside.Text
                    myMechanismRepository.Add(myMechanism)

                    myMechanism.MechanismName = "IsolationInsideImag"
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                End If

            Case EmbedNetwork.SolVect
                ' Use StatistiCAL Plus solution vector and covariance matrix
                ' Base calibration 
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)

                ' Embed network - StatistiCAL
                If My.Computer.FileSystem.FileExists(TextEmbed_SolVect.Text) And My.Computer.FileSystem.FileExists(TextEmbed_CovMat.Text) Then
                    Read(mySP, TextEmbed_SolVect.Text, ,)
                    If mySP.NCols <> 41 Then
                        MsgBox("Warning: Solution vector from StatistiCAL Plus incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If
                    ' Any path containing ".bin" anywhere is read as binary; every other path is
                    ' read as text.
                    If InStr(TextEmbed_CovMat.Text, ".bin") = 0 Then
                        Read(ST_Covariances_Embed, TextEmbed_CovMat.Text, ,)
                        If ST_Covariances_Embed.NCols <> 1601 Then
                            MsgBox("Warning: Covariance matrix from StatistiCAL Plus incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                            BuildError = True
                        End If
                    Else
                        ReadBinary(ST_Covariances_Embed, TextEmbed_CovMat.Text)
                        If ST_Covariances_Embed.NCols <> 1601 Then
                            MsgBox("Warning: Covariance matrix from StatistiCAL Plus incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                            BuildError = True
                        End If
                    End If
                Else
                    MsgBox("Warning: Solution vector or covariance matrix from StatistiCAL Plus does not exist!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                    BuildError = True
                End If

                Dim i, j, k As Integer
                myMechanism.MechanismGroup = "Embed"
                ' Adds 40 non-systematic entries, numbered 1 to 40 in name and JsigmaIndex, all
                ' pointing at the covariance file.
                For i = 1 To 40
                    myMechanism.MechanismName = "StatistiCALCovarianceMatrix" & i.ToString
                    myMechanism.Systematic = False
                    myMechanism.JsigmaIndex = i
                    myMechanism.FileEmbed = TextEmbed_CovMat.Text
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                Next i

                ' FileSP1 holds TextEmbed_SolVect.Text here. A wrong column count only warns and
                ' does not set BuildError. NFreq becomes the row count, one row per frequency.
                Read(ST_Solution, myMechanism.FileSP1, ,)
                If ST_Solution.NCols <> 41 Then
                    MsgBox("Warning: Only solutions from StatistiCAL Plus are supported by this program!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                End If
                NFreq = ST_Solution.NRows
                Dim Covariance As RealMatrix
                Covariance = New RealMatrix(40, 40, "")
                ' Slot 0 is allocated, but only slots 1 to NFreq are filled.
                ReDim ST_JSigma_Store(0 To NFreq)
                For i = 1 To NFreq
                    ST_JSigma_Store(i).ReDimension(40, 40)
                    For j = 1 To 40
                        For k = 1 To 40
                            ' Each row holds one frequency's 40x40 covariance after a leading
                            ' column, flattened row by row. For example, j=1,k=1 maps to column 2,
                            ' j=2,k=1 to column 42, and j=40,k=40 to column 1601.
                            Covariance.Element(j, k) = ST_Covariances_Embed.Element(i, 40 * (j - 1) + k + 1)
                        Next k
                    Next j
                    ST_JSigma_Store(i).Fill(JSigmaFromCovarianceMatrix(Covariance))
                Next i

            Case EmbedNetwork.Gardaren2PortDir
                ' Base calibration 
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)

                ' Embed network
                myMechanism.MechanismGroup = "Embed"
                ' The second assignment wins, so these entries are grouped as "EmbedGardaren".
                myMechanism.MechanismGroup = "EmbedGardaren"
                myMechanism.Systematic = False
                ' The first line of EB\index.txt is read and discarded as a header. For each later
                ' line, characters 22 to 75 (trimmed) form the name, the word "systematic"
                ' anywhere sets Systematic, and the first 10 characters (trimmed) form a code. A
                ' code of 0007 points to EB\DSA_0007.txt and EB\DSB_0007.txt, and a line shorter
                ' than 22 characters gives an empty name.
                Dim sReader As New StreamReader(TextEmbed_Gardaren2PortDir.Text & "\EB\index.txt")
                Dim Line As String
                Line = sReader.ReadLine
                Do While Not sReader.EndOfStream
                    Line = sReader.ReadLine
                    myMechanism.MechanismName = Mid(Line, 22, 54).Trim
                    myMechanism.Systematic = InStr(Line, "systematic") > 0
                    myMechanism.FileEmbed = TextEmbed_Gardaren2PortDir.Text & "\EB\" & "DSA_" & Strings.Left(Line, 10).Trim & ".txt"
                    myMechanism.FileEmbedAux = TextEmbed_Gardaren2PortDir.Text & "\EB\" & "DSB_" & Strings.Left(Line, 10).Trim & ".txt"

                    myMechanismRepository.Add(myMechanism)
                Loop
                sReader.Close()
                ' ClearErrors runs once after the loop here, not after each Add.
                myMechanism.ClearErrors()


                If My.Computer.FileSystem.FileExists(TextEmbed_GardarenIsolationOutside.Text) Then
                    ' Isolation outside
                    myMechanism.MechanismName = "IsolationOutsideReal"
                    myMechanism.Systematic = False
                    myMechanism.FileEmbed = TextEmbed_GardarenIsolationOutside.Text
                    myMechanismRepository.Add(myMechanism)

                    ' Isolation outside
                    myMechanism.MechanismName = "IsolationOutsideImag"
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                End If

                If My.Computer.FileSystem.FileExists(TextEmbed_GardarenIsolationInside.Text) Then
                    ' Isolation inside
                    myMechanism.MechanismName = "IsolationInsideReal"
                    myMechanism.Systematic = False
                    myMechanism.FileEmbed = TextEmbed_GardarenIsolationInside.Text
                    myMechanismRepository.Add(myMechanism)

                    myMechanism.MechanismName = "IsolationInsideImag"
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                End If


            Case EmbedNetwork.CircuitSim
                ' Base calibration 
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)

                ' Embed network
                myMechanism.MechanismGroup = "Embed"

                ' Each text-box line becomes one entry, named CircuitSim0 upward, with that line
                ' as FileSP1.
                For i As Integer = 0 To TextBoxEmbed_CircuitSimPert.Lines.Count - 1
                    myMechanism.MechanismName = "CircuitSim" & i.ToString
                    myMechanism.Systematic = False
                    myMechanism.FileSP1 = TextBoxEmbed_CircuitSimPert.Lines(i)
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                Next i

                ' The loop left FileSP1 at the last perturbation file, so the standard paths are
                ' restored.
                SetStandardPartsOfMechanisms(myMechanism)

            ' Pads mode only validates its file and sets the group; it adds no embedding
            ' perturbation entries.
            Case EmbedNetwork.Pads
                ' Base calibration 
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)


                ' Embed network
                If My.Computer.FileSystem.FileExists(TextEmbed_Pads.Text) Then
                    Read(mySP, TextEmbed_Pads.Text, ,)
                    If mySP.NCols <> 9 Then
                        MsgBox("Warning: Scattering parameter files incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If
                Else
                    MsgBox("Warning: Scattering parameter files do not exist!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                    BuildError = True
                End If

                myMechanism.MechanismGroup = "Embed"

        End Select

        ' The embedding loops may have changed FileSP1 or FileS, and the total section plus the
        ' final S read need the standard values.
        SetStandardPartsOfMechanisms(myMechanism)

        ' Total network
        Select Case ComboBoxTotal.SelectedIndex
            Case TotalModes.TotalS
                ' Base
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)

                ' Perturbation entries are added only when TextTotal_S holds exactly one line.
                ' Each line of TextBoxTotal_SDUTPert becomes a "PertDUT" entry, numbered from 0,
                ' with that file as FileS.
                If TextTotal_S.Lines.Count = 1 Then ' S-matrix of diode
                    myMechanism.MechanismGroup = "Total"
                    Dim k As Integer
                    For k = 0 To TextBoxTotal_SDUTPert.Lines.Count - 1
                        myMechanism.MechanismName = "PertDUT" & k.ToString
                        myMechanism.Systematic = False
                        myMechanism.FileS = TextBoxTotal_SDUTPert.Lines(k)
                        myMechanismRepository.Add(myMechanism)
                        myMechanism.ClearErrors()
                    Next k

                End If
                ' Puts FileS back to DUTName, the file the final S read loads.
                SetStandardPartsOfMechanisms(myMechanism)

            Case TotalModes.TotalJsigma
                ' Base
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)

                ' All three files must exist. The JSigma matrix needs 12 rows per S-file row, so
                ' 101 rows need 1212, and the block-diagonal matrix must match it. The ".bin" test
                ' here compares the extension without regard to case.
                If My.Computer.FileSystem.FileExists(TextTotal_TotalS.Text) And _
                My.Computer.FileSystem.FileExists(TextTotal_JSigmaMatrix.Text) And _
                My.Computer.FileSystem.FileExists(TextTotal_JSigmaBDMat.Text) Then
                    Read(mySP, TextTotal_TotalS.Text, ,)
                    If Path.GetExtension(TextTotal_JSigmaMatrix.Text).ToLower = ".bin" Then
                        ReadBinary(JSigma_Total, TextTotal_JSigmaMatrix.Text)
                    Else
                        Read(JSigma_Total, TextTotal_JSigmaMatrix.Text, ,)
                    End If
                    If JSigma_Total.NRows <> 12 * mySP.NRows Then
                        MsgBox("Warning: JSigma matrix from CalibrateDUT Plus incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If
                    If Path.GetExtension(TextTotal_JSigmaBDMat.Text).ToLower = ".bin" Then
                        ReadBinary(JSigmaBD_Total, TextTotal_JSigmaBDMat.Text)
                    Else
                        Read(JSigmaBD_Total, TextTotal_JSigmaBDMat.Text, ,)
                    End If
                    If JSigmaBD_Total.NRows <> JSigma_Total.NRows Then
                        MsgBox("Warning: Block-diagonal JSigma matrix from CalibrateDUT Plus incorrect!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                        BuildError = True
                    End If

                Else
                    MsgBox("Warning: Solution vector or JSigma matrices from CalibrateDUT Plus do not exist!", MsgBoxStyle.Exclamation, "CalibrateDUT Plus")
                    BuildError = True
                End If


                ' Total network
                myMechanism.MechanismGroup = "Total"

                Dim i As Integer
                ' Each column of the JSigma matrix becomes a "JSigmaMat" entry using FileTotal.
                ' Each column of the block-diagonal matrix then becomes a "JSigmaBDMat" entry
                ' using FileTotalAux, both with matching JsigmaIndex.
                For i = 1 To JSigma_Total.NCols
                    myMechanism.FileS = TextTotal_TotalS.Text
                    myMechanism.FileTotal = TextTotal_JSigmaMatrix.Text
                    myMechanism.MechanismName = "JSigmaMat" & i.ToString
                    myMechanism.Systematic = False
                    myMechanism.JsigmaIndex = i
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                Next i

                For i = 1 To JSigmaBD_Total.NCols
                    myMechanism.FileS = TextTotal_TotalS.Text
                    myMechanism.FileTotalAux = TextTotal_JSigmaBDMat.Text
                    myMechanism.MechanismName = "JSigmaBDMat" & i.ToString
                    myMechanism.Systematic = False
                    myMechanism.JsigmaIndex = i
                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                Next i
            Case 2
                Dim idx As Integer = Math.Max(InStrRev(TextTotal_Gardaren2PortDir.Text, "\"), InStrRev(TextTotal_Gardaren2PortDir.Text, "/"))
                ' The prefix follows the same rule as in SetStandardPartsOfMechanisms: the last
                ' path segment minus its final 11 characters.
                Dim sample As String = Mid(TextTotal_Gardaren2PortDir.Text, idx + 1, Len(TextTotal_Gardaren2PortDir.Text) - idx - 11)

                ' Base calibration 
                myMechanism.MechanismGroup = "BaseCalibration"
                myMechanism.MechanismName = "Unpreturbed"
                myMechanism.Systematic = True
                myMechanismRepository.Add(myMechanism)


                myMechanism.MechanismGroup = "Total"
                ' This index.txt sits in the folder itself and is parsed like the embedding index.
                ' FileS is the prefix plus the code, so prefix ABCD with code 0001 gives
                ' ABCD0001.txt. Errors are cleared after each entry.
                Dim sReader As New StreamReader(TextTotal_Gardaren2PortDir.Text & "\index.txt")
                Dim Line As String
                Line = sReader.ReadLine
                Do While Not sReader.EndOfStream
                    Line = sReader.ReadLine
                    myMechanism.MechanismName = Mid(Line, 22, 54).Trim
                    myMechanism.Systematic = InStr(Line, "systematic") > 0
                    myMechanism.FileS = TextTotal_Gardaren2PortDir.Text & "\" & sample & Strings.Left(Line, 10).Trim & ".txt"

                    myMechanismRepository.Add(myMechanism)
                    myMechanism.ClearErrors()
                Loop
                sReader.Close()
                ' FileS returns to the prefix's "0.txt" file that the S read below loads.
                SetStandardPartsOfMechanisms(myMechanism)

        End Select


        ' Loads the standard total S file and splits each row i into the 2x2 STotal(i). Within
        ' this method only the solution-vector branch assigns NFreq; other paths use its current
        ' value, and STotal(0) is left unused.
        Dim Array As New RealMatrix(NFreq, 9, ".s2p")
        ReDim STotal(0 To NFreq)
        Read(Array, myMechanism.FileS,)
        For i As Integer = 1 To NFreq
            STotal(i).ReDimension(2, 2)
            STotal(i) = Array.SMatrix(i)
        Next i

        ' The correction runs only when ComboBoxSwitch sits at index 0 and at least one of the two
        ' file names is filled in. A blank name leaves that matrix unread.
        If Me.ComboBoxSwitch.SelectedIndex = 0 AndAlso (TextEmbed_SwitchTerms.Text <> "" Or TextEmbed_IsolationTerms.Text <> "") Then

            Dim tempReal1 As New RealMatrix(NFreq, 9, "")
            Dim tempReal2 As New RealMatrix(NFreq, 9, "")

            Dim tempi As Integer

            If TextEmbed_SwitchTerms.Text <> "" Then
                Read(tempReal2, TextEmbed_SwitchTerms.Text)
            End If

            If TextEmbed_IsolationTerms.Text <> "" Then
                Read(tempReal1, TextEmbed_IsolationTerms.Text)
            End If

            Dim detT, x1, x2, h11, g22 As Complex
            Dim a1, b1, c1, d1 As Complex


            detT = New Complex(0, 0)

            For tempi = 1 To NFreq

                ' Columns 4–5 of the switch file give x1, which is paired with the S11 and S21
                ' numerators. Columns 2–3 give x2, which is paired with S12 and S22.
                x1 = toComplex(tempReal2.Element(tempi, 4), tempReal2.Element(tempi, 5))
                x2 = toComplex(tempReal2.Element(tempi, 2), tempReal2.Element(tempi, 3))

                h11 = toComplex(tempReal1.Element(tempi, 4), tempReal1.Element(tempi, 5)) 'S21
                g22 = toComplex(tempReal1.Element(tempi, 6), tempReal1.Element(tempi, 7)) 'S12


                ' Isolation leakage is removed from S21 and S12 first, so the switch-term
                ' correction works on leakage-free transmission terms.
                STotal(tempi).Element(2, 1) = STotal(tempi).Element(2, 1) - h11
                STotal(tempi).Element(1, 2) = STotal(tempi).Element(1, 2) - g22


                ' Applies the switch-term correction with denominator 1 − S21·S12·x1·x2. All four
                ' results go into a1..d1 before any write-back, since storing S11 early would
                ' change the inputs to b1 and d1. Example: x1 = x2 = 0 gives detT = 1 and leaves
                ' the matrix unchanged.
                detT = toComplex(1, 0) - STotal(tempi).Element(2, 1) * STotal(tempi).Element(1, 2) * x1 * x2
                a1 = (STotal(tempi).Element(1, 1) - STotal(tempi).Element(1, 2) * STotal(tempi).Element(2, 1) * x1) / detT
                b1 = (STotal(tempi).Element(1, 2) - STotal(tempi).Element(1, 1) * STotal(tempi).Element(1, 2) * x2) / detT
                c1 = (STotal(tempi).Element(2, 1) - STotal(tempi).Element(2, 2) * STotal(tempi).Element(2, 1) * x1) / detT
                d1 = (STotal(tempi).Element(2, 2) - STotal(tempi).Element(1, 2) * STotal(tempi).Element(2, 1) * x2) / detT

                STotal(tempi).Element(1, 1) = a1
                STotal(tempi).Element(1, 2) = b1
                STotal(tempi).Element(2, 1) = c1
                STotal(tempi).Element(2, 2) = d1

            Next tempi

        End If


        ' Proposes the file name without its extension. In mode 2 the folder's last segment is
        ' used, so a dot in the folder name cuts it short, and "run.5" gives "run". A matching
        ' case with empty text keeps the previous proposal, while other indices clear it.
        Select Case ComboBoxTotal.SelectedIndex
            Case TotalModes.TotalS
                If Me.DUTName <> "" Then
                    FileNameProposal = System.IO.Path.GetFileNameWithoutExtension(Me.DUTName)
                End If
            Case TotalModes.TotalJsigma
                If TextTotal_TotalS.Text <> "" Then
                    FileNameProposal = System.IO.Path.GetFileNameWithoutExtension(TextTotal_TotalS.Text)
                End If
            Case 2
                If TextTotal_Gardaren2PortDir.Text <> "" Then
                    FileNameProposal = System.IO.Path.GetFileNameWithoutExtension(TextTotal_Gardaren2PortDir.Text)
                End If
            Case Else
                FileNameProposal = ""
        End Select
    End Sub

    ''' <summary>
    ''' Returns a square matrix sized by Covariance's row count. Each diagonal element ends at 0.01
    ''' because the fixed value replaces the square root, so the covariance values never reach the
    ''' diagonal.
    ''' </summary>
    Function JSigmaFromCovarianceMatrixTest(ByRef Covariance As RealMatrix) As RealMatrix
        ' this function was used to test JSigmaFromCovarianceMatrix
        Dim Var As New RealMatrix(Covariance.NRows, 1, "")
        Dim JSigma As New RealMatrix(Covariance.NRows, Covariance.NRows, "")
        Dim i As Integer
        For i = 1 To Covariance.NRows
            JSigma.Element(i, i) = Math.Sqrt(Covariance.Element(i, i))
            JSigma.Element(i, i) = 0.01
        Next i
        Return JSigma
    End Function

#End Region

End Class
