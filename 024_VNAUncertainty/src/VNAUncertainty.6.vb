' Menu, button and combo-box events on the main form drive the calibration run and keep the form's
' controls in step. UpdateResultsDirectory picks the results folder in one of two ways: the folder
' the user chose, or a folder named after the menu file. RunCalibration needs that folder first.
' It then saves the menu into an XML document and passes it to a support object. For a plain
' calibration run it also passes the document to a framework driver, which reports progress back
' through UpdateToolStrip. Most selection handlers exit early while the shared
' SuspendChangeHandler flag is set, and most end with CheckFrequencies. ThisMenuHasBeenInitialized
' is set after an initialize run and cleared when the results folder changes or an example menu is
' loaded.
Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "Handle Menu and Change Results Directory"

    ''' <summary>
    ''' Returns True only when the results directory text is non-empty after the update. If the
    ''' select-directory menu item is unchecked, the path is built from MenuFile. If MenuFile is
    ''' empty, SaveNow(False) runs first so that MenuFile may get set; if it is still empty, the
    ''' trimmed text already in the box is kept.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        Dim ResultsDir As String = ""

        ' Trimming first means a path of only spaces counts as empty in the final check and in the
        ' create step.
        ResultsDirectory.Text = ResultsDirectory.Text.Trim
        If Not SelectResultsDirectoryToolStripMenuItem.Checked Then
            If MenuFile = "" Then SaveNow(False)
            ' Every dot in the file name becomes an underscore. For example,
            ' C:\work\cal.v2.vnauncert gives C:\work\cal_v2_vnauncert_Results. The separator is a
            ' literal backslash.
            If Not MenuFile = "" Then ResultsDir = IO.Path.GetDirectoryName(MenuFile) & "\" & IO.Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            If ResultsDir = "" Then ResultsDir = ResultsDirectory.Text.Trim
            ResultsDirectory.Text = ResultsDir
        End If
        ' RunCalibration passes True and the directory handler passes False, so only a calibration
        ' run creates the folder on disk. A failure inside CreateDirectory shows up as an
        ' exception, not as a False return.
        If CreateDirectory Then
            If ResultsDirectory.Text <> "" Then
                If My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) = False Then My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
            End If
        End If
        Return (ResultsDirectory.Text <> "")
    End Function

    '******************************************
    '*** Results directory handlers ***********
    '******************************************

    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
        ' The handler is wired to CheckedChanged, so it runs on both checking and unchecking. The
        ' SuspendChangeHandler guard skips it while the form sets the check state itself.
        If SuspendChangeHandler Then Exit Sub
        If SelectResultsDirectoryToolStripMenuItem.Checked = True Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            ' Cancelling the dialog leaves the item checked and returns at once, so the flag reset
            ' and CheckFrequencies below do not run.
            If FolderBrowserDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
            If Not ResultsDirectory.Text = "" Then
                ' Each of the three measurement list views gets its own fixed subfolder under the
                ' chosen results directory.
                flvBeforeCalibration.MeasurementLocation = ResultsDirectory.Text & "\Measurements_Main"
                flvAfterCalibration.MeasurementLocation = ResultsDirectory.Text & "\Measurements_Repeat"
                flvDUT.MeasurementLocation = ResultsDirectory.Text & "\Measurements_DUT"
            End If
        End If
        ' The menu is marked not initialized because the results location changed. When the item
        ' is unchecked, the UpdateResultsDirectory call replaces the text with the path built from
        ' MenuFile, without creating it.
        ThisMenuHasBeenInitialized = False
        UpdateResultsDirectory(False)
        CheckFrequencies()
    End Sub

#End Region

#Region "Run VNA Calibration"

    Private Sub InitializeCalibrationEngineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InitializeCalibrationEngineToolStripMenuItem.Click
        ' Mode 1 (and mode 2 below) makes RunCalibration stop after Support.Setup; only mode 0
        ' reaches the framework driver. The flag is set however RunCalibration returned, including
        ' an early exit.
        RunCalibration(1)
        ThisMenuHasBeenInitialized = True
        CheckFrequencies()
    End Sub

    Private Sub ReInitializeCalibrationEngineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReInitializeCalibrationEngineToolStripMenuItem.Click
        RunCalibration(2)
        ThisMenuHasBeenInitialized = True
        CheckFrequencies()
    End Sub

    Private Sub CalibrateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateToolStripMenuItem.Click
        ' With no argument the mode is 0, which runs the full calibration through the driver.
        RunCalibration()
    End Sub

    Private Sub ViewErrorListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewErrorListToolStripMenuItem.Click
        ' Shows the report text that the last full calibration run left in ErrorReportTextBox.
        MsgBox(ErrorReportTextBox.Text, MsgBoxStyle.Information, "Error Report")
    End Sub

    ''' <summary>
    ''' The driver calls this back through the ToolStripDelegate built in RunCalibration. Maximum is
    ''' set before Value because the progress bar throws if Value falls outside its range. For
    ''' example, moving from a maximum of 100 to 50 with value 40 works in this order.
    ''' </summary>
    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        ' DoEvents lets the label and bar repaint during the long synchronous run, but it also
        ' lets other queued UI events run in the meantime.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads the initialize menu file from the Initialize subfolder of the results directory into
    ''' CalibrationMenuTextBox. Engine index 0 uses the .scm file and every other index uses the
    ''' .txt file. If the file is missing, the text box keeps its old contents.
    ''' </summary>
    Private Sub FillCalibrationMenuTextBox()
        Dim MenuFileName As String = ResultsDirectory.Text & "\Initialize\Initialize_Menu.txt"
        Select Case CalibrationEngine.SelectedIndex
            Case 0
                MenuFileName = ResultsDirectory.Text & "\Initialize\Initialize_Menu.scm"
        End Select

        If My.Computer.FileSystem.FileExists(MenuFileName) Then
            Using reader As New System.IO.StreamReader(MenuFileName)
                Dim counter As Integer = -1
                CalibrationMenuTextBox.Clear()
                Do Until reader.EndOfStream
                    counter += 1
                    ' Each line is added with vbNewLine, so the text ends with one trailing
                    ' newline.
                    CalibrationMenuTextBox.Text = CalibrationMenuTextBox.Text & reader.ReadLine() & vbNewLine
                Loop
            End Using
        End If
    End Sub

    'InitializeMenu = 1  - Initialize
    'InitializeMenu = 2  - Re_Initialize
    Public Sub RunCalibration(Optional ByVal InitializeMenu As Integer = 0)
        ' The results folder is resolved and created before anything else. An empty path stops the
        ' run with a message, before any XML or engine work.
        If Not UpdateResultsDirectory(True) Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If


        ' SelectedIndex <= 0 covers engine 0 and also no selection (-1). Choosing OK turns off the
        ' parallel option and continues; Cancel stops the run.
        If CalibrationEngine.SelectedIndex <= 0 And RunCalculationsInParallel.Checked Then
            If MsgBox("Cannot run StatistiCAL calibration engine on multiple threads.", MsgBoxStyle.OkCancel, "VNA Calibration Engine") = Microsoft.VisualBasic.MsgBoxResult.Cancel Then Exit Sub
            RunCalculationsInParallel.Checked = False
        End If

        UpdateToolStrip("Initializing XML database.", 0, 100)
        Dim menuDoc As New Xml.XmlDocument
        ' The text box is refreshed from disk before the menu is saved into menuDoc and expanded.
        FillCalibrationMenuTextBox()
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, , "MenuItem", menuDoc, , ArchiveDoc, My.Application.Info.Version.ToString)
        CustomFormControls.MenuModule.ExpandXMLMenu(menuDoc)
        Dim ExperimentName As String = SetExperimentName.Text
        If ExperimentName = "" Then
            Dim HighPrecisionTimer As Double = Microsoft.VisualBasic.DateAndTime.Timer()
            ' When no experiment name is set, a name is built from the seconds-since-midnight
            ' timer: the distance to the nearest whole second, to four decimals, times 10000. For
            ' example, 45296.78912 rounds to 45296.7891, the nearest whole is 45297, the
            ' difference is 0.2109, and the name is "_EXP2109". Values run from 0 to 5000.
            ExperimentName = "_EXP" & CInt(10000 * Math.Abs(Math.Round(HighPrecisionTimer, 4) - Math.Round(HighPrecisionTimer, 0))).ToString
        End If
        Dim ErrorReport As String = ""
        ' This delegate is how the driver reaches UpdateToolStrip on this form.
        Dim FWUpdater As New CustomFormControls.ToolStripDelegate(AddressOf UpdateToolStrip)
        Dim Support As New VNAUncertaintySupportModule.VNAUncertaintySupport(ExperimentName, MenuFile)
        ' Setup runs in every mode. ErrorReport is checked afterwards, and a non-empty report
        ' skips the driver.
        Support.Setup(InitializeMenu, menuDoc, ErrorReport, DLLPath, Application.StartupPath)
        ' Modes 1 and 2 end here, leaving the error text box and the error-list menu item as they
        ' were.
        If InitializeMenu <= 0 Then
            If ErrorReport = "" Then
                Dim uncDriver As New UncertaintyFrameworkDriver.FrameworkDriver(FWUpdater, DLLPath, , MenuFile)
                uncDriver.RunVNACalibrationParallel(InitializeMenu, ErrorReport, Application.StartupPath, Support)
            Else
                ' On a setup error, the report text goes to the status label with the bar at 0 of
                ' 100.
                FWUpdater.Invoke(ErrorReport, 0, 100)
            End If

            ' The error-list menu item is enabled only when this run produced a non-empty report.
            ErrorReportTextBox.Text = ErrorReport
            If ErrorReport = "" Then
                ViewErrorListToolStripMenuItem.Enabled = False
            Else
                ViewErrorListToolStripMenuItem.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region "VNA Data Type/Number of Ports or Algorithm Changed"

    ''' <summary>
    ''' The handler is wired to VNANumberOfPorts. It refreshes, in order, the pull-downs, the VNA
    ''' type, the port boxes and then the frequency check.
    ''' </summary>
    Private Sub VNAType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VNANumberOfPorts.SelectedIndexChanged
        If SuspendChangeHandler Then Exit Sub
        InitializePullDown()
        setVNAType()
        SetUpPortBoxes()
        CheckFrequencies()
    End Sub

    ''' <summary>
    ''' It handles both data type and engine changes. It adds UpdateNumberOfPorts first so the
    ''' dependent setup sees the corrected port count. Setting VNANumberOfPorts.SelectedIndex to a
    ''' new value raises that combo's SelectedIndexChanged, so the port handler can run inside this
    ''' one.
    ''' </summary>
    Private Sub VNADataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VNADataType.SelectedIndexChanged, CalibrationEngine.SelectedIndexChanged
        If SuspendChangeHandler Then Exit Sub
        UpdateNumberOfPorts()
        InitializePullDown()
        setVNAType()
        SetUpPortBoxes()
        CheckFrequencies()
    End Sub

    Private Sub UpdateNumberOfPorts()
        ' This applies only to data type index 0 with a non-wave algorithm: a one-port algorithm
        ' selects port index 1, otherwise index 0. Other data types keep the user's port
        ' selection.
        If VNADataType.SelectedIndex = 0 And Not myAlgorithIsWaveRepresentation Then
            If myAlgorithmIsOneport Then
                VNANumberOfPorts.SelectedIndex = 1
            Else
                VNANumberOfPorts.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' A port selection made while SuspendChangeHandler is set does not toggle the port boxes.
    ''' </summary>
    Private Sub ComboBoxPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPort.SelectedIndexChanged
        If SuspendChangeHandler Then Exit Sub
        TogglePortBoxes()
    End Sub

#End Region

#Region "Run post processors from this menu"

    ''' <summary>
    ''' Button1 and Button2 share this handler. Both open and run each listed file in turn. Button2
    ''' also closes each window after its calculation, and Button1 leaves the windows open. The file
    ''' path comes from the item's second column. `sender.name` is late-bound.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click
        If flvPost.Items.Count <= 0 Then
            MsgBox("No postprocessors to run!", MsgBoxStyle.Exclamation, "VNA Uncertainty Error")
            Exit Sub
        End If
        Dim index2 As Integer
        For index2 = 0 To flvPost.Items.Count - 1
            Dim PostProcessorFile As String = flvPost.Items(index2).SubItems(1).Text
            ' A missing file only shows a message; the loop goes on to the next item.
            If System.IO.File.Exists(PostProcessorFile) = False Then
                MsgBox("File " & PostProcessorFile & " does not exist!", MsgBoxStyle.Exclamation, "VNA Uncertainty")
            Else
                ' Lower-casing makes the extension match case-insensitive. Each plain extension
                ' and its _archive form open the same kind of window.
                Dim Extension As String = System.IO.Path.GetExtension(PostProcessorFile).ToLower
                Select Case Extension
                    Case ".post", ".post_archive"
                        Dim newPost As PostProcessor.PostProcessor = New PostProcessor.PostProcessor
                        newPost.Show()
                        newPost.myOpenMenu(PostProcessorFile)
                        newPost.RunCalculation()
                        If sender.name = "Button2" Then newPost.Close()
                    Case ".combine", ".combine_archive"
                        Dim newCombine As Combine.Combine = New Combine.Combine
                        newCombine.Show()
                        newCombine.myOpenMenu(PostProcessorFile)
                        newCombine.CalculateCombine()
                        If sender.name = "Button2" Then newCombine.Close()
                    Case ".vnauncert", ".vnauncert_archive"
                        ' A .vnauncert file opens a new instance of this form and runs a full
                        ' mode-0 calibration on it.
                        Dim newVNACal As VNAUncertainty = New VNAUncertainty
                        newVNACal.Show()
                        newVNACal.myOpenMenu(PostProcessorFile)
                        newVNACal.RunCalibration()
                        If sender.name = "Button2" Then newVNACal.Close()
                    Case Else
                        ' An unknown extension is reported and skipped, like a missing file.
                        MsgBox("Unrecognized extention for file " & PostProcessorFile, MsgBoxStyle.Exclamation, "VNA Uncertainty")
                End Select
            End If
        Next index2
    End Sub

#End Region

#Region "Handle form resize"

    Private Sub MySizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' SplitContainer2 is kept 14 pixels narrower than the form, and the cal kit description
        ' follows the engine description's width.
        SplitContainer2.Width = Width - 14
        CalKitDescription.Width = CalibrationEngineDescription.Width
    End Sub

#End Region

#Region "Example menus"

    Private Sub LoadOneportSOLExampleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadOneportSOLExampleToolStripMenuItem.Click
        ' The example archives are loaded from the application's startup folder. Clearing the flag
        ' marks the loaded menu as not yet initialized.
        Dim FileName As String = Application.StartupPath & "\SOL_new.vnauncert_archive"
        myOpenMenu(FileName)
        ThisMenuHasBeenInitialized = False
    End Sub

    Private Sub LoadTwoportSOLTExampleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTwoportSOLTExampleToolStripMenuItem.Click
        ' This loads the two-port example archive from the startup folder in the same way.
        Dim FileName As String = Application.StartupPath & "\SOLT_new.vnauncert_archive"
        myOpenMenu(FileName)
        ThisMenuHasBeenInitialized = False
    End Sub

    Private Sub LoadTwoportTSMExampleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTwoportTSMExampleToolStripMenuItem.Click
        Dim FileName As String = Application.StartupPath & "\TSM_new_CalKit.vnauncert_archive"
        myOpenMenu(FileName)
        ThisMenuHasBeenInitialized = False
    End Sub

    Private Sub LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.Click
        ' This example archive is loaded like the others; it is opened by path and its engine
        ' choice comes from the file.
        Dim FileName As String = Application.StartupPath & "\AgilentTRL_newest.vnauncert_archive"
        myOpenMenu(FileName)
        ThisMenuHasBeenInitialized = False
    End Sub

#End Region

#Region "Handle selection of before after combobox"

    Private Sub LSNA_Before_After_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSNA_Before_After.SelectedIndexChanged
        ' The real work sits in a separate method with no event arguments, so it can also be
        ' called directly.
        LSNA_Before_After_SelectedIndexChanged_()
    End Sub

    Private Sub LSNA_Before_After_SelectedIndexChanged_()
        If SuspendChangeHandler Then Exit Sub
        ' The before/after panels apply only to data type index 2. ShowBefore is true for
        ' selection 0 or no selection (-1), and ShowAfter is its inverse.
        If VNADataType.SelectedIndex = 2 Then
            LSNA_Before_After.Enabled = True
            Dim ShowBefore = LSNA_Before_After.SelectedIndex <= 0
            Dim ShowAfter = Not ShowBefore
            Me.BeforePowerPhaseCalibrationBox.Enabled = ShowBefore
            Me.BeforeHPRAdaptBox.Enabled = ShowBefore
            Me.BeforeHPRAmplitude.Enabled = ShowBefore
            Me.BeforeHPRMeasurement.Enabled = ShowBefore
            Me.BeforeHPRMismatch.Enabled = ShowBefore
            Me.BeforePanelHPR.Enabled = ShowBefore
            Me.BeforePanelHPRAdapter.Enabled = ShowBefore
            Me.BeforePanelHPRMeasurement.Enabled = ShowBefore
            Me.BeforePanelHPRMismatch.Enabled = ShowBefore
            Me.BeforePanelPM.Enabled = ShowBefore
            Me.BeforePanelPMAdapter.Enabled = ShowBefore
            Me.BeforePanelPMMeasurement.Enabled = ShowBefore
            Me.BeforeEfficiencyBox.Enabled = ShowBefore
            Me.BeforePanelPMMismatch.Enabled = ShowBefore
            Me.BeforePMAdaptBox.Enabled = ShowBefore
            Me.BeforePMAmplitude.Enabled = ShowBefore
            Me.BeforePMMeasurement.Enabled = ShowBefore
            Me.BeforePMMismatch.Enabled = ShowBefore
            Me.BeforePowerAdapt.Enabled = ShowBefore
            flvBeforeHPR.Enabled = ShowBefore
            flvBeforeHPRAdapter.Enabled = ShowBefore
            flvBeforeHPRMeasurement.Enabled = ShowBefore
            flvBeforeHPRMismatch.Enabled = ShowBefore
            flvBeforePM.Enabled = ShowBefore
            flvBeforePMAdapter.Enabled = ShowBefore
            flvBeforePMMeasurement.Enabled = ShowBefore
            flvBeforePMEfficiency.Enabled = ShowBefore
            flvBeforePMMismatch.Enabled = ShowBefore

            ' Both Enabled and Visible are set for every control, so the hidden set also cannot
            ' take input.
            Me.BeforePowerPhaseCalibrationBox.Visible = ShowBefore
            Me.BeforeHPRAdaptBox.Visible = ShowBefore
            Me.BeforeHPRAmplitude.Visible = ShowBefore
            Me.BeforeHPRMeasurement.Visible = ShowBefore
            Me.BeforeHPRMismatch.Visible = ShowBefore
            Me.BeforePanelHPR.Visible = ShowBefore
            Me.BeforePanelHPRAdapter.Visible = ShowBefore
            Me.BeforePanelHPRMeasurement.Visible = ShowBefore
            Me.BeforePanelHPRMismatch.Visible = ShowBefore
            Me.BeforePanelPM.Visible = ShowBefore
            Me.BeforePanelPMAdapter.Visible = ShowBefore
            Me.BeforePanelPMMeasurement.Visible = ShowBefore
            Me.BeforeEfficiencyBox.Visible = ShowBefore
            Me.BeforePanelPMMismatch.Visible = ShowBefore
            Me.BeforePMAdaptBox.Visible = ShowBefore
            Me.BeforePMAmplitude.Visible = ShowBefore
            Me.BeforePMMeasurement.Visible = ShowBefore
            Me.BeforePMMismatch.Visible = ShowBefore
            Me.BeforePowerAdapt.Visible = ShowBefore
            flvBeforeHPR.Visible = ShowBefore
            flvBeforeHPRAdapter.Visible = ShowBefore
            flvBeforeHPRMeasurement.Visible = ShowBefore
            flvBeforeHPRMismatch.Visible = ShowBefore
            flvBeforePM.Visible = ShowBefore
            flvBeforePMAdapter.Visible = ShowBefore
            flvBeforePMMeasurement.Visible = ShowBefore
            flvBeforePMEfficiency.Visible = ShowBefore
            flvBeforePMMismatch.Visible = ShowBefore


            ' The after-calibration set mirrors the before set using ShowAfter. Some of its group
            ' boxes are referenced by generic GroupBox names.
            Me.AfterPowerPhaseCalibrationBox.Enabled = ShowAfter
            Me.GroupBox8.Enabled = ShowAfter
            Me.GroupBox12.Enabled = ShowAfter
            Me.GroupBox13.Enabled = ShowAfter
            Me.GroupBox14.Enabled = ShowAfter
            Me.AfterPanelHPR.Enabled = ShowAfter
            Me.AfterPanelHPRAdapter.Enabled = ShowAfter
            Me.AfterPanelHPRMeasurement.Enabled = ShowAfter
            Me.AfterPanelHPRMismatch.Enabled = ShowAfter
            Me.AfterPanelPM.Enabled = ShowAfter
            Me.AfterPanelPMAdapter.Enabled = ShowAfter
            Me.AfterPanelPMMeasurement.Enabled = ShowAfter
            Me.AfterEfficiencyBox.Enabled = ShowAfter
            Me.AfterPanelPMMismatch.Enabled = ShowAfter
            Me.AfterPMAdaptBox.Enabled = ShowAfter
            Me.GroupBox15.Enabled = ShowAfter
            Me.GroupBox16.Enabled = ShowAfter
            Me.GroupBox17.Enabled = ShowAfter
            Me.AfterPMAdaptBox.Enabled = ShowAfter
            flvAfterHPR.Enabled = ShowAfter
            flvAfterHPRAdapter.Enabled = ShowAfter
            flvAfterHPRMeasurement.Enabled = ShowAfter
            flvAfterHPRMismatch.Enabled = ShowAfter
            flvAfterPM.Enabled = ShowAfter
            flvAfterPMAdapter.Enabled = ShowAfter
            flvAfterPMMeasurement.Enabled = ShowAfter
            flvAfterPMEfficiency.Enabled = ShowAfter
            flvAfterPMMismatch.Enabled = ShowAfter

            Me.AfterPowerPhaseCalibrationBox.Visible = ShowAfter
            Me.GroupBox8.Visible = ShowAfter
            Me.GroupBox12.Visible = ShowAfter
            Me.GroupBox13.Visible = ShowAfter
            Me.GroupBox14.Visible = ShowAfter
            Me.AfterPanelHPR.Visible = ShowAfter
            Me.AfterPanelHPRAdapter.Visible = ShowAfter
            Me.AfterPanelHPRMeasurement.Visible = ShowAfter
            Me.AfterPanelHPRMismatch.Visible = ShowAfter
            Me.AfterPanelPM.Visible = ShowAfter
            Me.AfterPanelPMAdapter.Visible = ShowAfter
            Me.AfterPanelPMMeasurement.Visible = ShowAfter
            Me.AfterEfficiencyBox.Visible = ShowAfter
            Me.AfterPanelPMMismatch.Visible = ShowAfter
            Me.AfterPMAdaptBox.Visible = ShowAfter
            Me.GroupBox15.Visible = ShowAfter
            Me.GroupBox16.Visible = ShowAfter
            Me.GroupBox17.Visible = ShowAfter
            Me.AfterPMAdaptBox.Visible = ShowAfter
            flvAfterHPR.Visible = ShowAfter
            flvAfterHPRAdapter.Visible = ShowAfter
            flvAfterHPRMeasurement.Visible = ShowAfter
            flvAfterHPRMismatch.Visible = ShowAfter
            flvAfterPM.Visible = ShowAfter
            flvAfterPMAdapter.Visible = ShowAfter
            flvAfterPMMeasurement.Visible = ShowAfter
            flvAfterPMEfficiency.Visible = ShowAfter
            flvAfterPMMismatch.Visible = ShowAfter

            ' After the swap, images are refreshed and the frequency check runs again on the
            ' visible set.
            AddNewImages()
            CheckFrequencies()
        Else
            ' For any other data type, the combo is disabled and both power/phase calibration
            ' boxes are hidden. The controls inside keep their last state.
            LSNA_Before_After.Enabled = False
            Me.BeforePowerPhaseCalibrationBox.Enabled = False
            Me.BeforePowerPhaseCalibrationBox.Visible = False
            Me.AfterPowerPhaseCalibrationBox.Enabled = False
            Me.AfterPowerPhaseCalibrationBox.Visible = False
        End If
    End Sub

#End Region

#Region "Handle Change in Power Meter and Net Analyzer Port"

    Private Sub PM_Port_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PM_Port.SelectedIndexChanged, HPR_Port.SelectedIndexChanged
        ' This handler is wired to both combos and updates both labels each time. Index -1 (no
        ' selection) shows "Port 1", and an index above 1 leaves the label unchanged.
        Select Case PM_Port.SelectedIndex
            Case -1, 0
                PM_Port_Label.Text = "Port 1"
            Case 1
                PM_Port_Label.Text = "Port 2"
        End Select
        Select Case HPR_Port.SelectedIndex
            Case -1, 0
                HPR_Port_Label.Text = "Port 1"
            Case 1
                HPR_Port_Label.Text = "Port 2"
        End Select
    End Sub

#End Region

#Region "Export ADS Example Files"
    ''' <summary>
    ''' The example folder is copied from the startup path into the chosen folder. The True argument
    ''' overwrites files that already exist there.
    ''' </summary>
    Private Sub ADSExampleFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ADSExampleFilesToolStripMenuItem.Click
        Dim exampleFilesPath As String = Application.StartupPath & "\ADSExamples"
        ' The dialog starts in the current menu file's folder only when that file exists on disk.
        If My.Computer.FileSystem.FileExists(MenuFile) Then
            FolderBrowserDialog1.SelectedPath = IO.Path.GetDirectoryName(MenuFile)
        End If
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Select a directory for the ADS example files"
        Dim result = FolderBrowserDialog1.ShowDialog
        If result <> DialogResult.Cancel Then
            My.Computer.FileSystem.CopyDirectory(exampleFilesPath, FolderBrowserDialog1.SelectedPath, True)
        End If
    End Sub
#End Region

End Class
