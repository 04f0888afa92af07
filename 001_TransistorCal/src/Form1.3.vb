' Lists the uncertainty mechanisms to an index file, runs the calibration for one or more DUT
' files, and turns the results into uncertainties. ButtonCalculate_Click reads the frequency grid
' from the DUT S-parameter file and builds the mechanism repository. It then solves once per
' mechanism, keeps the first solution as the nominal result and stacks each later deviation as a
' column of Jsigma or JsigmaBD. After that it writes, plots and optionally copies the results.
' Every result vector holds 12 rows per frequency, and GetValues, GetStdUnc and GetIQUnc each read
' one row, or a row pair, out of every 12-row block. The index menu uses whatever
' myMechanismRepository holds, and ButtonCalculate_Click replaces that for each DUT.
Option Explicit On

Imports System.IO
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Imports Measurement

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes index.txt into the chosen folder with one fixed-width line per mechanism, in the
    ''' repository order that ButtonCalculate_Click solves them in. Mechanism 1 is the one whose
    ''' solution becomes the nominal result.
    ''' </summary>
    Private Sub SolutionVectorToolStripMenuItem_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
            Handles SolutionVectorToolStripMenuItem.Click


        Dim S As String
        Dim i As Integer
        Dim m As Mechanism
        Dim myStreamWriter As StreamWriter

        m = New Mechanism

        MsgBox("Select the folder where you will save the DUT S-parameter, index file, and pertrubed values.", MsgBoxStyle.Information, "CalibrateDUT Plus")
        ' On Cancel nothing is written and no file is created.
        If Not (FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then
            myStreamWriter = New StreamWriter(FolderBrowserDialog1.SelectedPath & "\index.txt")
            myStreamWriter.WriteLine("# Mechanism number   Mechanism name                                        Mechanism type       Mechanism PDF")
            For i = 1 To myMechanismRepository.MechanismColl.Count
                m = CType(myMechanismRepository.MechanismColl(i), Mechanism)
                S = i.ToString
                ' Pads each field to a fixed end column. For example, i = 12 gives "12" plus 19
                ' spaces, so the key starts at column 22, the type starts at column 76 and the
                ' line ends at column 96.
                S = S & Space(21 - Len(S))
                S = S & m.MechanismKey
                S = S & Space(75 - Len(S))
                ' The type text depends only on the Systematic flag.
                If m.Systematic Then
                    S = S & "systematic"
                    S = S & Space(96 - Len(S))
                Else
                    S = S & "random"
                    S = S & Space(96 - Len(S))
                End If
                myStreamWriter.WriteLine(S)
            Next
            myStreamWriter.Close()
        End If

    End Sub

    ''' <summary>
    ''' Runs the full calibration once per DUT and leaves each DUT's results in the temp folder,
    ''' plus a "_Corrected" folder in batch or SaveInEmbedDir mode.
    ''' </summary>
    Private Sub ButtonCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalculate.Click
        PictureCalculate = True
        ToolStripProgressBar1.Value = 0
        ' The form stays disabled for the whole run, and the DoEvents calls keep the status bar
        ' and progress bar repainting. Both the error return and the normal end re-enable the
        ' form.
        Me.Enabled = False
        ChangePicture()
        My.Application.DoEvents()
        Dim NT As Integer = 1
        Dim TotStatusText As String = ""
        ' Only TotalS mode with at least one line in TextTotal_S loops more than once. Each line,
        ' including a blank one, is taken as a DUT path.
        Select Case ComboBoxTotal.SelectedIndex
            Case TotalModes.TotalS
                If TextTotal_S.Lines.Count > 0 Then
                    NT = TextTotal_S.Lines.Count
                End If
        End Select
        For i As Integer = 0 To NT - 1
            Select Case ComboBoxTotal.SelectedIndex
                Case TotalModes.TotalS
                    DUTName = TextTotal_S.Lines(i)
                    TotStatusText = "  [DUT " & (i + 1).ToString & " of " & NT.ToString & "]"
                    My.Application.DoEvents()
                ' TotalJsigma mode takes its single DUT from TextTotal_TotalS. Other modes leave
                ' DUTName as it was.
                Case TotalModes.TotalJsigma
                    DUTName = TextTotal_TotalS.Text
            End Select

            ToolStripStatusLabel1.Text = "Building mechanisms." & TotStatusText
            ToolStripProgressBar1.Value = 0
            My.Application.DoEvents()
            Dim m As Mechanism


            Dim BuildError As Boolean

            m = New Mechanism
            BuildError = False
            ' The mechanism filled here supplies FileS, the S-parameter file whose first column
            ' fixes the frequency grid.
            SetStandardPartsOfMechanisms(m)

            Dim Sall As RealMatrix
            Sall = Nothing
            Dim FileIn As String, NoData() As String = Nothing
            FileIn = m.FileS
            Read(Sall, FileIn, NoData, True)
            ' NFreq and Freq are form-level, and the Get* functions below index the 12-row blocks
            ' with NFreq.
            NFreq = Sall.NRows
            Freq.ReDimension(NFreq, 1)
            For [iF] As Integer = 1 To NFreq
                Freq.Element([iF], 1) = Sall.Element([iF], 1)
            Next
            XMAx = 0
            XStep = 0
            ' XMAx is set only when the first frequency is below 10, and XStep only when the last
            ' frequency is exactly 110. Otherwise both stay 0.
            If Freq.Element(1, 1) < 10 Then XMAx = Freq.Element(NFreq, 1)
            If XMAx = 110 Then XStep = 10

            myMechanismRepository = New MechanismRepository
            BuildMechanisms(BuildError)
            ' A build error ends the whole batch, so the remaining DUTs are skipped and this run
            ' does not enable the Results menu.
            If BuildError Then
                Me.Enabled = True
                PictureCalculate = False
                ChangePicture()
                Return
            End If
            ToolStripStatusLabel1.Text = "Mechanisms built." & TotStatusText
            My.Application.DoEvents()

            ' The progress bar advances once per mechanism, so it stops one step short of the
            ' maximum.
            ToolStripProgressBar1.Maximum = myMechanismRepository.MechanismColl.Count + 1
            My.Application.DoEvents()

            ' Frequency f occupies rows 12*(f-1)+1 through 12*f. For example, NFreq = 3 gives 36
            ' rows.
            Dim P_DUT As New RealMatrix(12 * NFreq, 1, "")
            Dim Solutions As New RealMatrix(12 * NFreq, 1, "")
            Dim Jsigma As New RealMatrix(12 * NFreq, 1, "")
            Dim First As Boolean
            ' The first deviation of each kind fills the preallocated column, and later ones are
            ' added as columns by Augment. If no mechanism of a kind occurs, that matrix stays a
            ' single zero column, which adds nothing in GetStdUnc or GetIQUnc.
            First = True
            Dim JsigmaBD As New RealMatrix(12 * NFreq, 1, "")
            Dim FirstBD As Boolean
            FirstBD = True

            ' Emptying the temp folder per DUT keeps a previous DUT's files out of the next DUT's
            ' copied results.
            Dim CalibratorTempFolder As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp"
            If Not My.Computer.FileSystem.DirectoryExists(CalibratorTempFolder) Then
                My.Computer.FileSystem.CreateDirectory(CalibratorTempFolder)
            End If
            Dim fileColl As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            fileColl = My.Computer.FileSystem.GetFiles(CalibratorTempFolder, _
             Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            For Each fileFound As String In fileColl
                My.Computer.FileSystem.DeleteFile(fileFound)
            Next

            Dim k As Integer, IsBD As Boolean
            For k = 1 To myMechanismRepository.MechanismColl.Count
                m = CType(myMechanismRepository.MechanismColl(k), Mechanism)
                ToolStripStatusLabel1.Text = "Mechanism " & m.MechanismName & " (" & k.ToString & " of " & myMechanismRepository.MechanismColl.Count.ToString & ")" & TotStatusText
                My.Application.DoEvents()
                ' Solve fills P_DUT and reports through IsBD whether the mechanism belongs in
                ' JsigmaBD.
                P_DUT.Fill(0)
                Solve(m, P_DUT, IsBD)
                ' The first mechanism's solution is the nominal result, and its IsBD is ignored.
                ' Each later one contributes its solution minus the nominal one. For example, five
                ' mechanisms with two flagged BD give two columns in JsigmaBD and two in Jsigma.
                If k = 1 Then
                    Solutions.Fill(P_DUT)
                Else
                    If IsBD Then
                        If FirstBD Then
                            JsigmaBD.Fill(P_DUT - Solutions)
                            FirstBD = False
                        Else
                            JsigmaBD = Augment(JsigmaBD, (P_DUT - Solutions))
                        End If
                    Else
                        If First Then
                            Jsigma.Fill(P_DUT - Solutions)
                            First = False
                        Else
                            Jsigma = Augment(Jsigma, (P_DUT - Solutions))
                        End If
                    End If
                End If
                ToolStripProgressBar1.Value += 1
                My.Application.DoEvents()
            Next
            ToolStripStatusLabel1.Text = "Saving results." & TotStatusText
            My.Application.DoEvents()
            ' The text and binary files all go to the temp folder, which is then handed to
            ' CreateMUF_SPar.
            Write(Freq, CalibratorTempFolder & "\Freq.txt")
            Write(Solutions, CalibratorTempFolder & "\Solution.txt")
            Write(JsigmaBD, CalibratorTempFolder & "\JsigmaBD.txt")
            Write(Jsigma, CalibratorTempFolder & "\Jsigma.txt")
            WriteBinary(JsigmaBD, CalibratorTempFolder & "\JsigmaBD.bin")
            WriteBinary(Jsigma, CalibratorTempFolder & "\Jsigma.bin")
            Dim DirName As String
            ' After the loop m is the last mechanism. DirName becomes the folder of its FileSP1
            ' when that names an existing file, and otherwise keeps the raw value.
            DirName = m.FileSP1
            If My.Computer.FileSystem.FileExists(DirName) Then
                DirName = System.IO.Path.GetDirectoryName(DirName)
            End If
            CreateMUF_SPar(CalibratorTempFolder, "", DirName, DUTName)
            PlotS(1, False, "", "")
            PlotSij(1, "S11", False, "", "")
            PlotSij(3, "S12", False, "", "")
            PlotSij(5, "S21", False, "", "")
            PlotSij(7, "S22", False, "", "")
            PlotGains(False, "")
            ' The plot calls pass 1, 3, 5 and 7 labelled S11 to S22, and 9 to 12 labelled with
            ' gain names, matching the 12-row block layout.
            PlotGain(9, "U", "Mason's Unilateral Gain U", False, "", "")
            PlotGain(10, "magh21", "Magnitude of h21", False, "", "")
            PlotGain(11, "MSG", "Maximum stable gain MSG", False, "", "")
            PlotGain(12, "Gmax", "Maximum available gain Gmax", False, "", "")
            ' By default the copy goes next to the DUT, so meas\dut1.s2p gives
            ' meas\dut1_Corrected. SaveInEmbedDir takes the folder from the chosen embed-network
            ' field instead. Gardaren2PortDir uses its text directly as the folder.
            If NT > 1 Or SaveInEmbedDir.Checked Then
                Dim pathOrig As String = My.Computer.FileSystem.CombinePath(Path.GetDirectoryName(DUTName), _
                                        Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                If SaveInEmbedDir.Checked Then
                    Select Case ComboBoxEmbedNetwork.SelectedIndex
                        Case EmbedNetwork.SP1
                            pathOrig = My.Computer.FileSystem.CombinePath(Path.GetDirectoryName(TextEmbed_SP1.Text), _
                                      Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                        Case EmbedNetwork.SolVect
                            pathOrig = My.Computer.FileSystem.CombinePath(Path.GetDirectoryName(TextEmbed_SolVect.Text), _
                            Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                        Case EmbedNetwork.Gardaren2PortDir
                            pathOrig = My.Computer.FileSystem.CombinePath(TextEmbed_Gardaren2PortDir.Text, _
                            Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                        Case EmbedNetwork.CircuitSim
                            pathOrig = My.Computer.FileSystem.CombinePath(Path.GetDirectoryName(TextEmbed_CircuitSim.Text), _
                            Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                        Case EmbedNetwork.Pads
                            pathOrig = My.Computer.FileSystem.CombinePath(Path.GetDirectoryName(TextEmbed_Pads.Text), _
                            Path.GetFileNameWithoutExtension(DUTName) & "_Corrected")
                    End Select
                End If
                If Not My.Computer.FileSystem.DirectoryExists(pathOrig) Then
                    My.Computer.FileSystem.CreateDirectory(pathOrig)
                End If
                ToolStripStatusLabel1.Text = "Saving results to subdirectory." & TotStatusText
                My.Application.DoEvents()

                ' Existing files in the target folder are overwritten.
                My.Computer.FileSystem.CopyDirectory(CalibratorTempFolder, pathOrig, True)
                ' A non-empty FileNameProposal adds a second, renamed copy of S.s2p.
                If Not (FileNameProposal = "") Then
                    My.Computer.FileSystem.CopyFile(CalibratorTempFolder & "\S.s2p", pathOrig & "\" & FileNameProposal & "_Corrected.s2p", True)
                End If
                UpdateMeasMenu(CalibratorTempFolder, pathOrig)
            End If

            ToolStripProgressBar1.Value = 0
            ToolStripStatusLabel1.Text = "Done." & TotStatusText
            My.Application.DoEvents()
        Next i
        ' Reached only after every DUT has completed without a build error.
        ToolStripStatusLabel1.Text = "Done."
        My.Application.DoEvents()
        ResultsToolStripMenuItem.Enabled = True
        Me.Enabled = True
        PictureCalculate = False
        ChangePicture()
        My.Application.DoEvents()
    End Sub

#Region " BD unc model "
    ''' <summary>
    ''' Picks row Index from each 12-row block, one value per frequency. For example, Index = 3 with
    ''' NFreq = 2 reads rows 3 and 15.
    ''' </summary>
    Public Function GetValues(ByRef Solutions As RealMatrix, ByVal Index As Integer) As RealMatrix
        Dim Values As New RealMatrix(NFreq, 1, "")
        For [iF] As Integer = 1 To NFreq
            Values.Element([iF], 1) = Solutions.Element(Index + 12 * ([iF] - 1), 1)
        Next
        Return Values
    End Function

    ''' <summary>
    ''' Root-sum-square of all deviation columns in both matrices for row Index of each frequency
    ''' block. For example, deviations 0.3 and 0.4 give 0.5.
    ''' </summary>
    Public Function GetStdUnc(ByRef Jsigma As RealMatrix, ByRef JsigmaBD As RealMatrix, ByVal Index As Integer)
        Dim StdUnc As New RealMatrix(NFreq, 1, "")
        For [iF] As Integer = 1 To NFreq
            For i As Integer = 1 To JsigmaBD.NCols
                StdUnc.Element([iF], 1) += JsigmaBD.Element(Index + 12 * ([iF] - 1), i) ^ 2.0
            Next i
            For i As Integer = 1 To Jsigma.NCols
                StdUnc.Element([iF], 1) += Jsigma.Element(Index + 12 * ([iF] - 1), i) ^ 2.0
            Next i
            StdUnc.Element([iF], 1) = System.Math.Sqrt(StdUnc.Element([iF], 1))
        Next [iF]
        Return StdUnc
    End Function

    Public Sub GetIQUnc(ByRef SReal As RealMatrix, ByRef SImag As RealMatrix, ByRef IUnc As RealMatrix, ByRef QUnc As RealMatrix, ByVal Jsigma As RealMatrix, ByRef JsigmaBD As RealMatrix, ByVal Index As Integer)
        Dim V As New RealMatrix(2, 2, "")
        Dim U As New RealMatrix(2, 2, "")

        For [iF] As Integer = 1 To NFreq
            V.Fill(0)
            For i As Integer = 1 To JsigmaBD.NCols
                V.Element(1, 1) += JsigmaBD.Element(12 * ([iF] - 1) + Index, i) * JsigmaBD.Element(12 * ([iF] - 1) + Index, i)
                V.Element(1, 2) += JsigmaBD.Element(12 * ([iF] - 1) + Index, i) * JsigmaBD.Element(12 * ([iF] - 1) + Index + 1, i)
                V.Element(2, 1) += JsigmaBD.Element(12 * ([iF] - 1) + Index + 1, i) * JsigmaBD.Element(12 * ([iF] - 1) + Index, i)
                V.Element(2, 2) += JsigmaBD.Element(12 * ([iF] - 1) + Index + 1, i) * JsigmaBD.Element(12 * ([iF] - 1) + Index + 1, i)
            Next i
            For i As Integer = 1 To Jsigma.NCols
                V.Element(1, 1) += Jsigma.Element(12 * ([iF] - 1) + Index, i) * Jsigma.Element(12 * ([iF] - 1) + Index, i)
                V.Element(1, 2) += Jsigma.Element(12 * ([iF] - 1) + Index, i) * Jsigma.Element(12 * ([iF] - 1) + Index + 1, i)
                V.Element(2, 1) += Jsigma.Element(12 * ([iF] - 1) + Index + 1, i) * Jsigma.Element(12 * ([iF] - 1) + Index, i)
                V.Element(2, 2) += Jsigma.Element(12 * ([iF] - 1) + Index + 1, i) * Jsigma.Element(12 * ([iF] - 1) + Index + 1, i)
            Next i
            Dim Alpha As New Complex(SReal.Element([iF], 1), SImag.Element([iF], 1))
            If Abs(Alpha) < 1.0E-30 Then
                Alpha = toComplex(1.0, 0.0)
            Else
                Alpha /= Abs(Alpha)
            End If
            ' For unit phasor c+js, U maps the vector (c, s) to (1, 0), so the first axis follows
            ' the S direction.
            U.Element(1, 1) = Alpha.Re
            U.Element(1, 2) = Alpha.Im
            U.Element(2, 1) = -Alpha.Im
            U.Element(2, 2) = Alpha.Re
            V = U * V * Transpose(U)
            IUnc.Element([iF], 1) = System.Math.Sqrt(V.Element(1, 1))
            QUnc.Element([iF], 1) = System.Math.Sqrt(V.Element(2, 2))
        Next [iF]
    End Sub
#End Region
End Class
