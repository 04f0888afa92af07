Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub S11ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S11ToolStripMenuItem.Click
        PlotS(1, True, "", "")
    End Sub

    Private Sub S21ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S21ToolStripMenuItem.Click
        PlotSij(1, "S11", True, "", "")
    End Sub
    Private Sub S12ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S12ToolStripMenuItem.Click
        PlotSij(5, "S21", True, "", "")
    End Sub
    Private Sub S22ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S22ToolStripMenuItem.Click
        PlotSij(3, "S12", True, "", "")
    End Sub
    Private Sub S22UncertaintyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S22UncertaintyToolStripMenuItem.Click
        PlotSij(7, "S22", True, "", "")
    End Sub
    Private Sub MasonsUnilateralGainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MasonsUnilateralGainToolStripMenuItem.Click
        PlotGain(9, "U", "Mason's Unilateral Gain U", True, "", "")
    End Sub
    Private Sub CurrentGainH21ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentGainH21ToolStripMenuItem.Click
        PlotGain(10, "magh21", "Magnitude of h21", True, "", "")
    End Sub
    Private Sub MaximumStableGainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximumStableGainToolStripMenuItem.Click
        PlotGain(11, "MSG", "Maximum stable gain MSG", True, "", "")
    End Sub
    Private Sub MaximumAvailableGainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximumAvailableGainToolStripMenuItem.Click
        PlotGain(12, "Gmax", "Maximum available gain Gmax", True, "", "")
    End Sub

    'Plots summary gain data.
    Private Sub SummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryToolStripMenuItem.Click
        PlotGains(True, "")
    End Sub
    Private Sub SaveDataFile(ByVal Label As String, ByVal FileName As String, Optional ByVal FileNameProposal As String = "")
        Dim FileLocation As String 'Identifies the temporary results directory.
        Dim sr As DialogResult 'Defines whether SaveFileDialog1 was used successfully 

        FileLocation = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp" 'File location

        'Find out if file is on the computer
        If My.Computer.FileSystem.FileExists(FileLocation & "\" & FileName) = False Then
            'File doesn't exist!
            MsgBox("This data is not available. Please rerun the calculation.", MsgBoxStyle.Information, "CalibrateDUT Plus")
            ' A missing temporary file means the calculation has not produced it, so no dialog is
            ' shown.
            Return
        End If

        'Transfer files out to elsewhere storage
        SaveFileDialog1.Title = "Save " + Label
        SaveFileDialog1.Filter = "Text Files|*.txt|S-parameter Files|*.s2p|All files|*.*"
        ' With no proposal, the temporary file's own name is offered. With a proposal, the offered
        ' name is the DUT name plus "_Corrected.s2p", so the user sees a name tied to the measured
        ' device rather than "S.s2p".
        If FileNameProposal = "" Then
            SaveFileDialog1.FileName = FileName
            If System.IO.Path.GetExtension(FileName).ToLower = ".bin" Then
                ' Binary files get a filter that offers only *.bin, so they are not saved under a
                ' text extension.
                SaveFileDialog1.Filter = "Binary file|*.bin"
            End If
        Else
            SaveFileDialog1.FileName = FileNameProposal & "_Corrected.s2p"  'Vers. 4.1.2.13. Change filetype from txt to s2p
        End If

        SaveFileDialog1.OverwritePrompt = True
        sr = SaveFileDialog1.ShowDialog()
        If sr = DialogResult.Cancel Then Exit Sub
        ' Overwrite is passed as True because the dialog has already asked the user about
        ' replacing an existing file.
        My.Computer.FileSystem.CopyFile(FileLocation & "\" & FileName, SaveFileDialog1.FileName, True)
        ' The directory is remembered only after a successful copy; a cancel leaves it unchanged.
        CurrentSaveDirectory = System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
    End Sub

    'Saves summary data for shared use by other applications or in table form
    Private Sub SummaryToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryToolStripMenuItem1.Click
        SaveDataFile("DUT scattering parameters", "S.s2p", FileNameProposal)
    End Sub
    Private Sub PointbypointUncertaintyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointbypointUncertaintyToolStripMenuItem.Click
        SaveDataFile("S11 uncertainties", "S11.txt", "")
        SaveDataFile("S21 uncertainties", "S21.txt", "")
        SaveDataFile("S12 uncertainties", "S12.txt", "")
        SaveDataFile("S22 uncertainties", "S22.txt", "")
    End Sub
    Private Sub SummaryToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryToolStripMenuItem2.Click
        SaveDataFile("DUT gain", "Gains.txt", "")
    End Sub
    Private Sub PointbypointUncertaintyToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointbypointUncertaintyToolStripMenuItem1.Click
        SaveDataFile("Mason's Unilateral gain", "U.txt", "")
        SaveDataFile("Magnitude h21", "magh21.txt", "")
        SaveDataFile("Maximum stable gain", "MSG.txt", "")
        SaveDataFile("Maximum available gain", "Gmax.txt", "")
    End Sub

    'Saves solution vector for shared use by other applications
    Private Sub SolutionVectorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolutionVectorToolStripMenuItem1.Click
        SaveDataFile("S-parameter solution vector", "Solution.txt", "")
    End Sub
    'Saves Jsigma-matrices for shared use by other applications
    Private Sub JsigmaMatricesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JsigmaMatricesToolStripMenuItem.Click
        SaveDataFile("S-parameter Jsigma matrix (binary)", "Jsigma.bin", "")
        SaveDataFile("S-parameter Jsigma matrix (text)", "Jsigma.txt", "")
        SaveDataFile("S-parameter block-diagonal Jsigma matrix (binary)", "JsigmaBD.bin", "")
        SaveDataFile("S-parameter block-diagonal Jsigma matrix (text)", "JsigmaBD.txt", "")
    End Sub

    'Saves covariance matrices for shared use by other applications in text form
    Private Sub CovarianceMatricesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CovarianceMatricesToolStripMenuItem.Click
        Dim FileLocation As String 'Identifies the temporary results directory.

        ' The covariance of the last calculation is formed from the Jsigma matrices it left in the temporary folder.
        WriteCovariance(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp", True, True)
        ' The binary covariance matrix is offered first in every case. Only the text form can be
        ' missing, and it gets its own message.
        SaveDataFile("Covariance matrix (Binary)", "Covariance.bin", "")

        FileLocation = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp" 'File location

        'Find out if file is on the computer
        If My.Computer.FileSystem.FileExists(FileLocation & "\Covariance.txt") = False Then
            'File doesn't exist!
            MsgBox("Text form of covariance matrix was too large and is not available.", MsgBoxStyle.Information, "CalibrateDUT Plus")
            Return
        End If
        SaveDataFile("Covariance matrix (Text)", "Covariance.txt", "")
    End Sub
    Private Sub EverythingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EverythingToolStripMenuItem.Click
        Dim FileLocation As String 'Identifies the temporary results directory.
        Dim sr As DialogResult 'Defines whether the folder dialog was used successfully 

        FileLocation = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp" 'File location

        sr = FolderBrowserDialog1.ShowDialog
        If sr = DialogResult.Cancel Then Exit Sub
        'Transfer files out to elsewhere storage
        My.Computer.FileSystem.CopyDirectory(FileLocation, FolderBrowserDialog1.SelectedPath, True)

        'Corrects filename to DUT file
        If FileNameProposal <> "" Then My.Computer.FileSystem.CopyFile(FileLocation & "\" & "S.s2p", FolderBrowserDialog1.SelectedPath & "\" & FileNameProposal & "_Corrected.s2p", True)
        'Now fix the SPAR.meas file that contains an ersatz path
        UpdateMeasMenu(FileLocation, FolderBrowserDialog1.SelectedPath)

    End Sub

    Private Sub UpdateMeasMenu(ByVal OldPath As String, ByVal NewPath As String)
        'MUF measurement fails to load from some directories because the path is read from the
        'SPar.meas file.  If the file has been moved, that path fails, because it is a relative path
        'to the current directory.  To fix this, the file is rewritten so that
        'the path points to the correct directory.  
        Dim InFilestr As New StreamReader(OldPath & "\MUF\" & "Spar.meas")
        Dim OutFileStr As New StreamWriter(NewPath & "\MUF\" & "Spar.meas")
        Dim L As String
        While Not InFilestr.EndOfStream
            L = InFilestr.ReadLine()
            ' This is a plain, case-sensitive substring replacement. The path inside the file must
            ' be spelled exactly as OldPath to be updated.
            L = L.Replace(OldPath, NewPath)
            OutFileStr.WriteLine(L)
        End While
        InFilestr.Close()
        OutFileStr.Close()
    End Sub

    'Change the main form picture based on status.
    Private Sub ChangePicture()
        ' While a calculation runs, the transistor picture takes precedence over whatever the tabs
        ' requested.
        If PictureCalculate = True Then
            PictureTransBlink = True
            PictureEmbedBlink = False
            PictureTrans_EmbedBlink = False
            PictureEmbedBlink = False

        End If
        ' The flags are tested in a fixed priority order, and exactly one picture ends up visible.
        ' If no flag is set, the standard picture is shown.
        If PictureEmbedBlink = True Then
            PictureEmbed.Visible = True
            PictureTrans_Embed.Visible = False
            PictureStandard.Visible = False
            PictureTrans.Visible = False
        ElseIf PictureTransBlink = True Then
            PictureTrans.Visible = True
            PictureTrans_Embed.Visible = False
            PictureStandard.Visible = False
            PictureEmbed.Visible = False
        ElseIf PictureTrans_EmbedBlink = True Then
            PictureTrans_Embed.Visible = True
            PictureStandard.Visible = False
            PictureTrans.Visible = False
            PictureEmbed.Visible = False
        Else
            PictureStandard.Visible = True
            PictureTrans_Embed.Visible = False
            PictureTrans.Visible = False
            PictureEmbed.Visible = False
        End If
    End Sub
    'Combined solutions from perturbed measurements
    Private Sub CombineSoutionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CombineSoutionsToolStripMenuItem.Click
        ' Only this form is disabled here; this handler never re-enables it.
        Me.Enabled = False
        CombineSolution.Show()
        CombineSolution.Focus()
    End Sub

    'Standalone reads in a set of Jsigma matrices on disk and forms a covariance matrix for the uncertainty assessment phase.
    'The text form of the covariance matrix is not usually available because it is too large.  This program can be used to create it on demand.
    Private Sub CovarianceMatrixToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextFormatToolStripMenuItem.Click, BinaryFormatToolStripMenuItem.Click
        ToolStripStatusLabel1.Text = "Waiting for user to select folder."
        ' DoEvents lets the status label repaint before the form is disabled and the long reads
        ' start.
        My.Application.DoEvents()
        ' The form stays disabled while the matrices are built. Every exit path has to set Enabled
        ' back to True.
        Me.Enabled = False

        'Transfer files out to elsewhere storage
        If FolderBrowserDialog1.ShowDialog = DialogResult.Cancel Then
            ' On cancel the form is re-enabled before leaving, otherwise it would stay unusable.
            Me.Enabled = True
            Exit Sub
        End If
        ' The menu items' ToString returns their Text, so a caption containing "Binary" writes binary, any other text.
        WriteCovariance(FolderBrowserDialog1.SelectedPath, InStr(sender.ToString, "Binary") > 0, InStr(sender.ToString, "Binary") = 0)
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Forms Covariance = JsigmaBD + Jsigma·Jsigmaᵀ from Freq.txt, JsigmaBD.txt and Jsigma.txt of Folder
    ''' and writes it there as Covariance.bin and/or Covariance.txt (Results ▸ Save ▸ Covariance matrices forms both in the temporary results folder).
    ''' </summary>
    Private Sub WriteCovariance(ByVal Folder As String, ByVal Binary As Boolean, ByVal Text As Boolean)
        Dim i, j, k As Integer
        Dim JSigma, JSigmaBD As RealMatrix
        Dim Covariance, JSigmaSampBD As RealMatrix ' Large matrices (stored to and read from temporary files)

        ToolStripStatusLabel1.Text = "Reading JSigma matrices."
        My.Application.DoEvents()
        JSigma = New RealMatrix(1, 1, "")
        JSigmaSampBD = New RealMatrix(1, 1, "")
        'First read the frequency 
        Read(Freq, Folder & "\" & "Freq.txt", Nothing, True)

        ' The frequency count comes only from the row count of Freq.txt. The matrix sizes below
        ' are built from it, so Freq.txt must match the Jsigma files.
        NFreq = Freq.NRows

        'Then the diagonal JsigmaBD
        Read(JSigmaSampBD, Folder & "\" & "JsigmaBD.txt", Nothing, True)
        'Then the full Jsigma
        Read(JSigma, Folder & "\" & "Jsigma.txt", Nothing, True)

        ToolStripStatusLabel1.Text = "Forming diagonal part of covariance matrix."
        My.Application.DoEvents()
        'Form diagonal piece of covariance matrix
        JSigmaBD = New RealMatrix(NFreq * 12, NFreq * 12, "")
        ' Each frequency owns 12 consecutive rows of JsigmaBD.txt. Block k covers rows (k-1)*12+1
        ' to k*12; for example, k = 2 uses rows 13 to 24. The file therefore needs at least
        ' NFreq*12 rows.
        For k = 1 To NFreq
            Dim JSigmaBD_k As New RealMatrix(12, JSigmaSampBD.NCols, "")
            Dim JSigmaBDBD As New RealMatrix(12, 12, "")
            For i = 1 To 12
                For j = 1 To JSigmaSampBD.NCols
                    JSigmaBD_k(i, j) = JSigmaSampBD((k - 1) * 12 + i, j)
                Next j
            Next i
            ' The 12x12 product J_k*J_k^T is the covariance contribution of frequency k alone.
            ' Only same-frequency terms are formed here, so blocks between different frequencies
            ' are never written by this loop.
            JSigmaBDBD = JSigmaBD_k * Transpose(JSigmaBD_k)
            For i = 1 To 12
                For j = 1 To 12
                    ' This places the 12x12 block on the diagonal. With NFreq = 3, JSigmaBD is
                    ' 36x36 and block k = 3 fills rows and columns 25 to 36.
                    JSigmaBD((k - 1) * 12 + i, (k - 1) * 12 + j) = JSigmaBDBD(i, j)
                Next j
            Next i
        Next k

        ToolStripStatusLabel1.Text = "Forming fully-correlated part of covariance matrix."
        My.Application.DoEvents()
        ' JSigma must have NFreq*12 rows so that JSigma*JSigma^T matches the size of JSigmaBD for
        ' the sum.
        Covariance = JSigmaBD + JSigma * Transpose(JSigma)

        If Binary Then
            'Write the covariance matrix to disk in binary format
            'and name and store covariance in the results directory
            ToolStripStatusLabel1.Text = "Saving covariance matrix to disk in binary format."
            My.Application.DoEvents()
            WriteBinary(Covariance, Folder & "\" & "Covariance.bin")
            ToolStripStatusLabel1.Text = "Covariance matrix saved as " & Folder & "\" & "Covariance.bin"
        End If
        If Text Then
            'Write the covariance matrix to disk in text format
            'and name and store covariance in the results directory
            ToolStripStatusLabel1.Text = "Saving covariance matrix to disk in text format."
            My.Application.DoEvents()
            modComplexFunctions.Write(Covariance, Folder & "\" & "Covariance.txt", Nothing)
            ToolStripStatusLabel1.Text = "Covariance matrix saved as " & Folder & "\" & "Covariance.txt"
        End If
        My.Application.DoEvents()
    End Sub

    'Find and switch the isolation terms after first-tier calibration
    Private Sub ButtonSwitchIso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSwitchIso.Click
        SelectSwitchIso()
    End Sub

    'Select the optional switch and isolation terms in a first-tier calibration.
    'If no such thing is selected, nothing happens, and EmbedSParam will warn if this is done incorrectly.
    'Sets ComboBoxSwitch to "Switch".
    Private Sub SelectSwitchIso()
        'Get switch terms
        OpenFileDialog1.Title = "Select switch-term measurement (first-tier calibration only)."
        OpenFileDialog1.FileName = "SwitchTerms.txt"
        OpenFileDialog1.Filter = "Text Files|*.txt|Two-port S-parameters|*.s2p|All files|*.*"
        OpenFileDialog1.FilterIndex = 1
        ' Cancelling keeps whatever switch and isolation files were already entered.
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            RefreshForm()
            Exit Sub
        End If
        TextEmbed_SwitchTerms.Text = OpenFileDialog1.FileName
        ' This is set only after a switch-term file was chosen. Cancelling the isolation dialog
        ' below still keeps the switch selection.
        ComboBoxSwitch.SelectedIndex = 0 ' Sets network type to "Switch"

        'Get isolation terms
        OpenFileDialog1.Title = "Select optional isolation terms (first-tier only)."
        OpenFileDialog1.FileName = "IsolationTerms.txt"
        OpenFileDialog1.Filter = "Text Files|*.txt|Two-port S-parameters|*.s2p|All files|*.*"
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            RefreshForm()
            Exit Sub
        End If
        TextEmbed_IsolationTerms.Text = OpenFileDialog1.FileName
        RefreshForm()
    End Sub


    ''' <summary>
    ''' Tabs 1 and 2 both show the combined picture. Any tab index above 2 falls through to the
    ''' standard picture. MouseLeave on the calculate button is routed here to restore the picture
    ''' for the current tab.
    ''' </summary>
    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Selected, ButtonCalculate.MouseLeave
        PictureEmbedBlink = False
        PictureTransBlink = False
        PictureTrans_EmbedBlink = False
        If TabControl1.SelectedIndex = 0 Then PictureEmbedBlink = True
        If TabControl1.SelectedIndex = 1 Then PictureTrans_EmbedBlink = True
        If TabControl1.SelectedIndex = 2 Then PictureTrans_EmbedBlink = True

        ChangePicture()
    End Sub
    ''' <summary>
    ''' Hovering over the calculate button previews the transistor picture until MouseLeave resets
    ''' it.
    ''' </summary>
    Private Sub ButtonCalculate_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalculate.MouseEnter

        PictureEmbedBlink = False
        PictureTransBlink = True
        PictureTrans_EmbedBlink = False
        ChangePicture()

    End Sub

    Private Sub TextTotal_S_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextTotal_S.LostFocus
        RefreshForm()
    End Sub
    ''' <summary>
    ''' Any change to an input path or network choice re-runs CheckFiles, so the form's file checks
    ''' track every edit.
    ''' </summary>
    Private Sub TextEmbed_SwitchTerms_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTotal.SelectedIndexChanged, TextBoxEmbed_CircuitSimPert.TextChanged, TextTotal_TotalS.TextChanged, TextTotal_S.TextChanged, TextTotal_JSigmaBDMat.TextChanged, TextTotal_SolVectDUT.TextChanged, TextTotal_CovMatDUT.TextChanged, TextTotal_Gardaren2PortDir.TextChanged, TextTotal_JSigmaMatrix.TextChanged, TextEmbed_SwitchTerms.TextChanged, TextEmbed_SP1.TextChanged, TextEmbed_SolVect.TextChanged, TextEmbed_CovMat.TextChanged, TextEmbed_CircuitSim.TextChanged, TextEmbed_GardarenIsolationOutside.TextChanged, TextEmbed_GardarenIsolationInside.TextChanged, TextEmbed_Gardaren2PortDir.TextChanged, TextEmbed_Plain_IsolationOutside.TextChanged, TextEmbed_Plain_IsolationInside.TextChanged, TextEmbed_IsolationTerms.TextChanged, TextEmbed_SP2.TextChanged, TextBoxTotal_SDUTPert.TextChanged, ComboBoxEmbedNetwork.SelectedIndexChanged, ComboBoxSwitch.SelectedIndexChanged
        CheckFiles()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim Process1 As New System.Diagnostics.Process
        Dim HelpFile As String
        ' The help file is expected next to the executable. Process.Start opens it through the
        ' shell's association for .chm files.
        HelpFile = Application.StartupPath & "\CalibrateDUT Plus.chm"

        Process1.StartInfo.FileName = HelpFile
        Process1.Start()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    ' Add perturbed measurements
    Private Sub AddPertrubed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPertrubed.Click
        'Get perturbed DUT S-parameters
        OpenFileDialog1.Title = "Select optional S-parameters of the perturbed 2-port DUT measurements."
        ' Multiselect is left on after this dialog, and the filter from the previous use of
        ' OpenFileDialog1 is kept.
        OpenFileDialog1.Multiselect = True
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            RefreshForm()
            Exit Sub
        End If

        ' The list is rebuilt from scratch each time, not appended to.
        TextBoxTotal_SDUTPert.Text = ""
        Dim iStr As Integer
        If OpenFileDialog1.FileNames.Count >= 1 Then
            For iStr = 0 To OpenFileDialog1.FileNames.Count - 1
                TextBoxTotal_SDUTPert.Text = TextBoxTotal_SDUTPert.Text & OpenFileDialog1.FileNames(iStr)
                If iStr < OpenFileDialog1.FileNames.Count - 1 Then
                    ' Names are separated by CR LF with no trailing line break; three files give
                    ' two separators.
                    TextBoxTotal_SDUTPert.Text = TextBoxTotal_SDUTPert.Text & Chr(13) & Chr(10)
                End If
            Next iStr
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
