' Implements the form's Help and About menu actions and a readiness check that decides whether a
' calibration may be started from the current menu. Several control-change events route into
' CheckFrequencies, which relabels some controls and then runs a long series of checks over ports,
' epsilon effective, port-model files, calibration standards, file extensions, engine capabilities
' and the Monte-Carlo count. Each check can clear the shared flag and overwrite the status-bar
' text, so the message left showing comes from the last failing check that writes one. The flag
' then enables or disables the initialize and calibrate menu items and sets the status colour. The
' check reads form state kept elsewhere, such as SuspendChangeHandler, MenuFile, myNumberOfPorts,
' the algorithm flags, myCurrentCalibrationEngine and ThisMenuHasBeenInitialized.
Imports System.IO
Imports System.IO.StringReader
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing

Imports Uncertainty_Framework_Driver.modUncertaintyFramework
Imports Uncertainty_Framework_Driver.clsTableIO

Imports System.Runtime.InteropServices

Imports Combine.clsCombine
Imports Combine.modCombineRoutines

Imports VNAUncertaintySupportModule.VNAUncertaintySupport
Imports VNAUncertaintySupportModule.VNAUncertaintySupport.clsMultipleFiles
Imports VNAUncertaintySupportModule.VNAUncertaintySupport.clsSingleFileSpec
Imports VNAUncertaintySupportModule.VNAUncertaintySupport.clsFrequencyListFile
Imports VNAUncertaintySupportModule.VNAUncertaintySupport.clsComplexFrequencyListFile

Imports Complex_Number_Class.MathNet.Numerics.LinearAlgebra.Generic
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions


Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the compiled .chm help file that sits beside the executable, at topic id "10".
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim help As String = System.Windows.Forms.Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"
        System.Windows.Forms.Help.ShowHelp(Me, help, HelpNavigator.TopicId, "10")
    End Sub

    ''' <summary>
    ''' Show opens the About box modelessly, so the main form stays usable while it is open.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    ''' <summary>
    ''' One handler serves text edits, a selection change and several menu check toggles, so any of
    ''' these edits re-runs the full readiness check.
    ''' </summary>
    Private Sub EpsEff_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EpsEffR.TextChanged, _
                                                                                                       EpsEffI.TextChanged, _
                                                                                                       NumberMonteCarloSimulations.TextChanged, _
                                                                                                       LSNA_Before_After.SelectedIndexChanged, _
                                                                                                       PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.CheckedChanged, _
                                                                                                       UsePMCalFactorInsteadOfEff.CheckedChanged, _
                                                                                                       UseOscilloscopeToCalibratePhaseToolStripMenuItem.CheckedChanged
        CheckFrequencies()
    End Sub

    ''' <summary>
    ''' Recomputes readiness from scratch on every call, keeping no result between calls; the
    ''' outcome is visible only through the status label, its colour and the Enabled state of the
    ''' run menu items.
    ''' </summary>
    Private Sub CheckFrequencies()
        ' While SuspendChangeHandler is set, the method does nothing, so bulk updates to controls
        ' do not trigger a validation pass per control.
        If SuspendChangeHandler Then Exit Sub
        ToolStripStatusLabel1.Text = ""
        ' X is the readiness flag; it starts True and every check can only clear it, never set it
        ' back.
        Dim X As Boolean = True
        ' This relabelling between oscilloscope and HPR phase calibration happens before any
        ' validation, so the labels stay in step with the menu even when the setup is not ready.
        If UseOscilloscopeToCalibratePhaseToolStripMenuItem.Checked Then
            PictureBox2.Visible = False
            PictureBox4.Visible = True
            BeforePowerAdapt.Visible = False
            PictureBox3.Visible = True
            GroupBox13.Text = "Scope phase"
            BeforeHPRAmplitude.Text = "Scope phase"
            GroupBox15.Text = "Scope mismatch"
            BeforeHPRMismatch.Text = "Scope mismatch"
        Else
            PictureBox2.Visible = True
            PictureBox4.Visible = False
            BeforePowerAdapt.Visible = True
            PictureBox3.Visible = False
            GroupBox13.Text = "HPR phase"
            BeforeHPRAmplitude.Text = "HPR phase"
            GroupBox15.Text = "HPR mismatch"
            BeforeHPRMismatch.Text = "HPR mismatch"
        End If
        ' Port-placement checks apply only to LSNA data; for other analyzer types the power-meter
        ' and HPR port selections are ignored here.
        If VNADataType.SelectedIndex = VNATypeNames.vtLSNA Then


            ' The list order is two ports at index 0 and one port at index 1, then index n meaning
            ' n+1 ports, as the messages below show; port selectors are zero-based.
            Select Case VNANumberOfPorts.SelectedIndex
                Case -1
                    X = False
                    ToolStripStatusLabel1.Text = "Not ready: Number of ports not selected."
                Case 0  ' Two ports
                    ' With two ports only indices 0 and 1 are valid, so PM_Port index 2 fails and
                    ' is reported as "port 3".
                    If PM_Port.SelectedIndex > 1 Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: Two-port LSNA selected but power meter on port " + (PM_Port.SelectedIndex + 1).ToString + "."
                    End If
                    If HPR_Port.SelectedIndex > 1 Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: Two-port LSNA selected but HPR on port " + (HPR_Port.SelectedIndex + 1).ToString + "."
                    End If
                Case 1  ' One port
                    If PM_Port.SelectedIndex > 0 Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: One-port LSNA selected but power meter on port " + (PM_Port.SelectedIndex + 1).ToString + "."
                    End If
                    If HPR_Port.SelectedIndex > 0 Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: One-port LSNA selected but HPR on port " + (HPR_Port.SelectedIndex + 1).ToString + "."
                    End If
                ' From index 2 up, index n means n+1 ports, so a port index above n is out of
                ' range; e.g. index 3 (four ports) accepts port indices 0 to 3 and rejects 4
                ' ("port 5").
                Case Else
                    If PM_Port.SelectedIndex > VNANumberOfPorts.SelectedIndex Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: " + (VNANumberOfPorts.SelectedIndex + 1).ToString + "-port LSNA selected but power meter on port " + (PM_Port.SelectedIndex + 1).ToString + "."
                    End If
                    If HPR_Port.SelectedIndex > VNANumberOfPorts.SelectedIndex Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: " + (VNANumberOfPorts.SelectedIndex + 1).ToString + "-port LSNA selected but HPR on port " + (HPR_Port.SelectedIndex + 1).ToString + "."
                    End If
            End Select
        End If
        ' The power-meter and HPR port selectors can be edited only for LSNA data.
        PM_Port.Enabled = VNADataType.SelectedIndex = VNATypeNames.vtLSNA
        HPR_Port.Enabled = VNADataType.SelectedIndex = VNATypeNames.vtLSNA
        If UsePMCalFactorInsteadOfEff.Checked Then
            BeforeEfficiencyBox.Text = "PM Cal Factor"
            AfterEfficiencyBox.Text = "PM Cal Factor"
        Else
            BeforeEfficiencyBox.Text = "PM efficiency"
            AfterEfficiencyBox.Text = "PM efficiency"
        End If
        ' The epsilon effective checks use AndAlso on X, so once an earlier check has failed none
        ' of these run and their messages do not replace the earlier one.
        If X AndAlso IsNumericInternational(EpsEffR.Text) = False Then
            X = False
            ToolStripStatusLabel1.Text = "Not ready: Real part of epsilon effective not a number (goto ""options"" pull-down menu)."
        End If
        ' A negative real part is rejected only with engine index 5 and the 50-ohm TRL reference
        ' box checked; the message ties the negative value to an RWG calibration.
        If X AndAlso ValInternational(EpsEffR.Text) < 0 AndAlso TRLRefImpedance50OhmsSet.Checked AndAlso CalibrationEngine.SelectedIndex = 5 Then
            X = False
            ToolStripStatusLabel1.Text = "Not ready: Real part of epsilon effective < 0 implies RWG calibration, but TRL reference impedance set to 50 ohms."
        End If
        If X AndAlso IsNumericInternational(EpsEffI.Text) = False Then
            X = False
            ToolStripStatusLabel1.Text = "Not ready: Imaginary part of epsilon effective not a number (goto ""options"" pull-down menu)."
        End If
        ' The imaginary part must be zero or negative; e.g. "-0.01" passes and "0.01" fails.
        If X AndAlso ValInternational(EpsEffI.Text) > 0 Then
            X = False
            ToolStripStatusLabel1.Text = "Not ready: Imaginary part of epsilon effective > 0 (goto ""options"" pull-down menu)."
        End If
        ' All eight port slots are checked whatever port count is selected, and the
        ' non-short-circuit And means these checks run and report even after X is already False.
        For I = 0 To 7
            X = X And flvPort(I).AllFilesExist()
            If flvPort(I).AllFilesExist() = False Then
                ToolStripStatusLabel1.Text = "Not ready: Port " + (I + 1).ToString + " port-model file does not exist (goto ""Vector-network-analyzer setup"" tab)."
            End If
            X = X And flvDUTPort(I).AllFilesExist()
            If flvDUTPort(I).AllFilesExist() = False Then
                ToolStripStatusLabel1.Text = "Not ready: Port " + (I + 1).ToString + " DUT-model file does not exist (goto ""Vector-network-analyzer setup"" tab)."
            End If
        Next
        ' Even when every other check so far passed, a run needs the menu saved to a file; the
        ' message is written whenever no file name exists, ready or not.
        If X AndAlso MenuFile = "" Then X = False      ' We have tested all plausible errors BUT if no menu saved then do not run
        If MenuFile = "" Then
            ToolStripStatusLabel1.Text = "Not ready: Menu not saved to file."
        End If
        If X AndAlso My.Computer.FileSystem.FileExists(MenuFile) = False Then
            X = False
            ToolStripStatusLabel1.Text = "Not ready: Menu file does not exist."
        End If
        ' The panel and the capacitance list are shown only for engine indices 0 and 5.
        Panel1.Visible = CalibrationEngine.SelectedIndex = 0 Or CalibrationEngine.SelectedIndex = 5
        flvCapacitance.Visible = CalibrationEngine.SelectedIndex = 0 Or CalibrationEngine.SelectedIndex = 5

        ' Minimum number of calibration standards per engine index; any index not listed,
        ' including -1 for no selection, keeps the default of 4.
        Dim StandardCount As Integer = 4
        If CalibrationEngine.SelectedIndex = 0 Then StandardCount = 4
        If CalibrationEngine.SelectedIndex = 1 Then StandardCount = 4
        If CalibrationEngine.SelectedIndex = 2 Then StandardCount = 3
        If CalibrationEngine.SelectedIndex = 3 Then StandardCount = 3
        If CalibrationEngine.SelectedIndex = 4 Then StandardCount = 4
        If CalibrationEngine.SelectedIndex = 5 Then StandardCount = 3
        If CalibrationEngine.SelectedIndex = 6 Then StandardCount = 2
        ' First the two lists together must hold enough standards; e.g. engine index 6 needs 2, so
        ' one main and one repeat standard pass this test.
        X = X And (flvAfterCalibration.Items.Count + flvBeforeCalibration.Items.Count) >= StandardCount
        If (flvAfterCalibration.Items.Count + flvBeforeCalibration.Items.Count) < StandardCount Then
            ToolStripStatusLabel1.Text = "Not ready: Not enough standards (goto ""Main calibration"" tab)."
        End If

        ' When both calibrations are to be performed, each list must hold the minimum on its own;
        ' e.g. engine index 2 needs 3 in each, 6 in total.
        If PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Checked Then

            X = X And flvAfterCalibration.Items.Count >= StandardCount
            If flvAfterCalibration.Items.Count < StandardCount Then
                ToolStripStatusLabel1.Text = "Not ready: Not enough standards in repeat calibration (goto ""Repeat calibration"" tab)."
            End If
            X = X And flvBeforeCalibration.Items.Count >= StandardCount
            If flvBeforeCalibration.Items.Count < StandardCount Then
                ToolStripStatusLabel1.Text = "Not ready: Not enough standards in main calibration (goto ""Main calibration"" tab)."
            End If
        End If

        ' Each main-calibration item takes its file path from sub-item 6 and its name from
        ' sub-item 5; removing "_binary" lets ".s2p_binary" be treated as ".s2p".
        If flvBeforeCalibration.Items.Count > 0 Then
            X = X And flvBeforeCalibration.AllFilesExist(Nothing, False)
            If flvBeforeCalibration.AllFilesExist(Nothing, False) = False Then
                ToolStripStatusLabel1.Text = "Not ready: Not all main calibration files exist or are of correct type (goto ""Main calibration"" tab)."
            End If
            For I = 0 To flvBeforeCalibration.Items.Count - 1
                Dim ext As String = Path.GetExtension(flvBeforeCalibration.Items(I).SubItems(6).Text).ToLower.Replace("_binary", "")
                ' Wave-representation algorithms need wave files whose extension carries the port
                ' count, e.g. ".w4p" for four ports, or the ".meas" format.
                If myAlgorithIsWaveRepresentation Then
                    X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                    If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                        ToolStripStatusLabel1.Text = "Measurement " + flvBeforeCalibration.Items(I).SubItems(5).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                    End If
                Else
                    ' For an S-parameter VNA, two-port setups accept several formats, while other
                    ' port counts need ".sNp" with the matching N or ".meas".
                    If VNADataType.SelectedIndex = VNATypeNames.vtVNA Then
                        If myNumberOfPorts = 2 Then
                            X = X And (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas")
                            If Not (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "Measurement " + flvBeforeCalibration.Items(I).SubItems(5).Text + " is not a two-port S-parameter file."
                            End If
                        Else
                            X = X And (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                            If Not (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "Measurement " + flvBeforeCalibration.Items(I).SubItems(5).Text + " is not a .s" + myNumberOfPorts.ToString + "p S-parameter file."
                            End If
                        End If
                    Else
                        X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                        If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                            ToolStripStatusLabel1.Text = "Measurement " + flvBeforeCalibration.Items(I).SubItems(5).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                        End If
                    End If
                End If
            Next
        End If
        ' Same existence and extension checks as for the main calibration, applied to the
        ' repeat-calibration list.
        If flvAfterCalibration.Items.Count > 0 Then
            X = X And flvAfterCalibration.AllFilesExist(Nothing, False)
            If flvAfterCalibration.AllFilesExist(Nothing, False) = False Then
                ToolStripStatusLabel1.Text = "Not ready: Not all repeat calibration files exist or are of correct type (goto ""Repeat calibration"" tab)."
            End If
            For I = 0 To flvAfterCalibration.Items.Count - 1
                Dim ext As String = Path.GetExtension(flvAfterCalibration.Items(I).SubItems(6).Text).ToLower.Replace("_binary", "")
                If myAlgorithIsWaveRepresentation Then
                    X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                    If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                        ToolStripStatusLabel1.Text = "Measurement " + flvAfterCalibration.Items(I).SubItems(5).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                    End If
                Else
                    If VNADataType.SelectedIndex = VNATypeNames.vtVNA Then
                        If myNumberOfPorts = 2 Then
                            X = X And (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas")
                            If Not (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "Measurement " + flvAfterCalibration.Items(I).SubItems(5).Text + " is not a two-port S-parameter file."
                            End If
                        Else
                            X = X And (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                            If Not (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "Measurement " + flvAfterCalibration.Items(I).SubItems(5).Text + " is not a .s" + myNumberOfPorts.ToString + "p S-parameter file."
                            End If
                        End If
                    Else
                        X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                        If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                            ToolStripStatusLabel1.Text = "Measurement " + flvAfterCalibration.Items(I).SubItems(5).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                        End If
                    End If
                End If
            Next
        End If
        ' Every DUT file must exist and there must be at least one DUT; the empty-list message is
        ' written after the file-existence message, so it replaces it.
        X = X And flvDUT.AllFilesExist(Nothing, False)
        If flvDUT.AllFilesExist(Nothing, False) = False Then
            ToolStripStatusLabel1.Text = "Not ready: Not all DUT files exist or are of correct type (goto ""DUT measurements"" tab)."
        End If
        X = X And flvDUT.Items.Count > 0
        If flvDUT.Items.Count <= 0 Then
            ToolStripStatusLabel1.Text = "Not ready: No DUTs (goto ""DUT measurements"" tab)."
        End If
        If flvDUT.Items.Count > 0 Then
            For I = 0 To flvDUT.Items.Count - 1
                ' DUT items keep the file path in sub-item 1 and the name in sub-item 0, unlike
                ' the calibration lists.
                Dim ext As String = Path.GetExtension(flvDUT.Items(I).SubItems(1).Text).ToLower.Replace("_binary", "")
                ' Files with these multi-dataset extensions are exempt from the per-port extension
                ' test.
                If ext = ".mdif" Or ext = ".mdf" Or ext = ".xnp" Then Continue For
                If myAlgorithIsWaveRepresentation Then
                    X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                    If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                        ToolStripStatusLabel1.Text = "DUT measurement " + flvDUT.Items(I).SubItems(0).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                    End If
                Else
                    If VNADataType.SelectedIndex = VNATypeNames.vtVNA Then
                        If myNumberOfPorts = 2 Then
                            X = X And (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas")
                            If Not (ext = ".nrm" Or ext = ".txt" Or ext = ".raw" Or ext = ".s2p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "DUT measurement " + flvDUT.Items(I).SubItems(0).Text + " is not a two-port S-parameter file."
                            End If
                        Else
                            X = X And (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                            If Not (ext = ".s" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                                ToolStripStatusLabel1.Text = "DUT measurement " + flvDUT.Items(I).SubItems(0).Text + " is not a .s" + myNumberOfPorts.ToString + "p S-parameter file."
                            End If
                        End If
                    Else
                        X = X And (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas")
                        If Not (ext = ".w" + myNumberOfPorts.ToString + "p" Or ext = ".meas") Then
                            ToolStripStatusLabel1.Text = "DUT measurement " + flvDUT.Items(I).SubItems(0).Text + " is not a .w" + myNumberOfPorts.ToString + "p wave-parameter file."
                        End If
                    End If
                End If
            Next
        End If
        ' Engine-capability checks run only when an engine object exists; with none, they are
        ' skipped and do not clear X.
        If myCurrentCalibrationEngine IsNot Nothing Then
            Select Case myNumberOfPorts
                Case 1
                    ' A one-port setup needs a one-port or multiport algorithm; a two-port setup
                    ' fails only with a one-port-only algorithm.
                    If Not (myCurrentCalibrationEngine.AlgorithmIsOneport Or myCurrentCalibrationEngine.AlgorithmIsMultiport) Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: Calibration algorithm does not support 1-port calibrations."
                    End If
                Case 2
                    If (myCurrentCalibrationEngine.AlgorithmIsOneport And Not myCurrentCalibrationEngine.AlgorithmIsMultiport) Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: Calibration algorithm does not support 2-port calibrations."
                    End If
                Case Is > 2
                    ' Above two ports, an S-parameter (non-wave) algorithm must be multiport; wave
                    ' algorithms are checked below instead.
                    If ((Not myAlgorithIsWaveRepresentation) And (Not myCurrentCalibrationEngine.AlgorithmIsMultiport)) Then
                        X = False
                        ToolStripStatusLabel1.Text = "Not ready: Calibration algorithm does not support multiport S-parameter calibrations."
                    End If
            End Select
            ' A wave-based algorithm cannot work on S-parameter VNA data, whatever the port count.
            If myAlgorithIsWaveRepresentation And VNADataType.SelectedIndex = VNATypeNames.vtVNA Then
                X = False
                ToolStripStatusLabel1.Text = "Not ready: Wave-based calibration algorithm does not support S-parameter calibrations. Select a wave-based VNA."
            End If
        End If
        ' The Monte-Carlo count must be numeric and not negative; zero passes.
        If X AndAlso IsNumericInternational(NumberMonteCarloSimulations.Text) = False Then
            X = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations is not numeric"
        End If
        If X AndAlso ValInternational(NumberMonteCarloSimulations.Text) < 0 Then
            X = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations < 0"
        End If
        ' And binds tighter than Or here, so this fails only for more than two ports with a wave
        ' algorithm whose myAlgorithmIsMultiport flag is False; e.g. four ports, wave, not
        ' multiport gives False.
        X = X And (myNumberOfPorts <= 2 Or myAlgorithmIsMultiport Or
                       myNumberOfPorts > 2 And (Not myAlgorithIsWaveRepresentation) And
                       (Not myAlgorithmIsMultiport))
        If Not (myNumberOfPorts <= 2 Or myAlgorithmIsMultiport Or
                       myNumberOfPorts > 2 And (Not myAlgorithIsWaveRepresentation) And
                       (Not myAlgorithmIsMultiport)) Then
            ToolStripStatusLabel1.Text = "Not ready: Number of ports > 2 but algorithm is not a multiport algorithm."
        End If
        ' Engine indices 0 and 5 cannot be used with more than two ports.
        X = X And Not ((myNumberOfPorts > 2) And (CalibrationEngine.SelectedIndex = 0 _
             Or CalibrationEngine.SelectedIndex = 5))
        If (myNumberOfPorts > 2) And (CalibrationEngine.SelectedIndex = 0 _
             Or CalibrationEngine.SelectedIndex = 5) Then
            ToolStripStatusLabel1.Text = "Not ready: Multiport problems can only be solved with wave-based VNAs."
        End If
        ' Initialization applies only to engine index 0, so Calibrate for that engine also
        ' requires the menu to have been initialized; other engines need only readiness.
        ReInitializeCalibrationEngineToolStripMenuItem.Enabled = X And CalibrationEngine.SelectedIndex = 0
        InitializeCalibrationEngineToolStripMenuItem.Enabled = X And CalibrationEngine.SelectedIndex = 0
        CalibrateToolStripMenuItem.Enabled = X And (ThisMenuHasBeenInitialized Or CalibrationEngine.SelectedIndex <> 0)
        ' When ready, the block further down replaces this text with a message naming the results
        ' directory.
        If X Then
            ToolStripStatusLabel1.Text = "Ready: Use ""run"" pull-down menu to initialize and start calibration."
        End If
        ' Black marks a ready setup and red a setup with a blocking problem.
        If X Then ToolStripStatusLabel1.ForeColor = Color.Black Else ToolStripStatusLabel1.ForeColor = Color.Red
        If X Then
            ' With the override option checked the results directory text is always shown;
            ' otherwise the default directory is named only when the text is not empty.
            If SelectResultsDirectoryToolStripMenuItem.Checked Then
                ToolStripStatusLabel1.Text = "Ready to run in override directory " + ResultsDirectory.Text
            Else
                If ResultsDirectory.Text = "" Then
                    ToolStripStatusLabel1.Text = "Ready to run in default directory."
                Else
                    ToolStripStatusLabel1.Text = "Ready to run in default directory " + ResultsDirectory.Text
                End If
            End If
        End If
        ' DoEvents lets the status strip repaint at once; it also processes other queued messages,
        ' so other handlers can run before this method returns.
        Application.DoEvents()
    End Sub

End Class
