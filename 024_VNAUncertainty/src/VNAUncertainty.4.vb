' Keeps the VNA uncertainty form's port selectors, calibration-engine settings and menu files in
' step with one another. InitializePullDown reads the chosen engine's capabilities, builds the
' standard-type list, then calls setVNAType and SetUpPortBoxes, which rebuild the port combo boxes
' and let TogglePortBoxes show only the selected port's controls. Saving, opening and creating
' menus go through SaveNow, myOpenMenu and NewToolStripMenuItem_Click, which share MenuFile,
' ArchiveDoc and CurrentSaveDirectory. SuspendChangeHandler is raised while controls are filled or
' a menu is loaded, so InitializePullDown returns at once until loading ends. Most paths finish by
' calling CheckFrequencies.
Imports System.IO
Imports System.Math
Imports System.Object
Imports System.Windows.Forms
Imports VNAUncertaintySupportModule.GeneralDeclarations
Imports CustomFormControls.Complex
Imports VNAUncertaintySupportModule
Imports System.Xml
Imports System.Runtime.InteropServices
Imports CustomFormControls.MenuModule
Imports CustomFormControls.CallSubordinates

Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the three port combo boxes with one entry per port, numbered from 1, so
    ''' myNumberOfPorts must be at least 1 (setVNAType guarantees this) or setting SelectedIndex to
    ''' 0 fails.
    ''' </summary>
    Private Sub SetUpPortBoxes()

        ' Clearing and reselecting the combo boxes raises change events; the flag makes
        ' InitializePullDown return at once instead of re-entering while the lists are half built.
        SuspendChangeHandler = True

        Call ComboBoxPort.Items.Clear()
        Call PM_Port.Items.Clear()
        Call HPR_Port.Items.Clear()
        ' With 3 ports each box gets "Port 1", "Port 2" and "Port 3", and ComboBoxPort also gets
        ' the "cable and connector models" suffix.
        For i As Integer = 1 To myNumberOfPorts
            Call ComboBoxPort.Items.Add("Port " + i.ToString + " cable and connector models")
            Call PM_Port.Items.Add("Port " + i.ToString)
            Call HPR_Port.Items.Add("Port " + i.ToString)
        Next i
        ComboBoxPort.SelectedIndex = 0
        PM_Port.SelectedIndex = 0
        HPR_Port.SelectedIndex = 0
        ' Runs before the flag is lowered, so the first port's controls are shown without change
        ' handlers running.
        Call TogglePortBoxes()

        SuspendChangeHandler = False
        ' Runs only after the flag is cleared, so the frequency check sees the finished port
        ' lists.
        Call CheckFrequencies()
    End Sub
    ''' <summary>
    ''' Shows and enables only the eight control sets whose index matches ComboBoxPort.SelectedIndex
    ''' and hides the rest; a selection of -1 hides all of them.
    ''' </summary>
    Private Sub TogglePortBoxes()

        Dim SelectorState As Boolean

        ' Port connectors and cables

        SelectorState = ComboBoxPort.SelectedIndex = 0
        ' Each block handles one fixed port: flvPort and flvDUTPort index n pair with GroupBox,
        ' Panel and DUT controls numbered n + 1.
        flvPort(0).Enabled = SelectorState
        flvPort(0).Visible = SelectorState
        flvDUTPort(0).Enabled = SelectorState
        flvDUTPort(0).Visible = SelectorState
        GroupBoxPort1.Enabled = SelectorState
        GroupBoxPort1.Visible = SelectorState
        GroupBoxDUT1.Enabled = SelectorState
        GroupBoxDUT1.Visible = SelectorState

        PanelTP1.Enabled = SelectorState
        PanelTP1.Visible = SelectorState
        PanelDUT1.Enabled = SelectorState
        PanelDUT1.Visible = SelectorState

        SelectorState = ComboBoxPort.SelectedIndex = 1
        flvPort(1).Enabled = SelectorState
        flvPort(1).Visible = SelectorState
        flvDUTPort(1).Enabled = SelectorState
        flvDUTPort(1).Visible = SelectorState
        GroupBoxPort2.Enabled = SelectorState
        GroupBoxPort2.Visible = SelectorState
        GroupBoxDUT2.Enabled = SelectorState
        GroupBoxDUT2.Visible = SelectorState

        PanelTP2.Enabled = SelectorState
        PanelTP2.Visible = SelectorState
        PanelDUT2.Enabled = SelectorState
        PanelDUT2.Visible = SelectorState

        SelectorState = ComboBoxPort.SelectedIndex = 2
        flvPort(2).Enabled = SelectorState
        flvPort(2).Visible = SelectorState
        flvDUTPort(2).Enabled = SelectorState
        flvDUTPort(2).Visible = SelectorState
        GroupBoxPort3.Enabled = SelectorState
        GroupBoxPort3.Visible = SelectorState
        GroupBoxDUT3.Enabled = SelectorState
        GroupBoxDUT3.Visible = SelectorState

        PanelTP3.Enabled = SelectorState
        PanelTP3.Visible = SelectorState
        PanelDUT3.Enabled = SelectorState
        PanelDUT3.Visible = SelectorState

        SelectorState = ComboBoxPort.SelectedIndex = 3
        flvPort(3).Enabled = SelectorState
        flvPort(3).Visible = SelectorState
        flvDUTPort(3).Enabled = SelectorState
        flvDUTPort(3).Visible = SelectorState
        GroupBoxPort4.Enabled = SelectorState
        GroupBoxPort4.Visible = SelectorState
        GroupBoxDUT4.Enabled = SelectorState
        GroupBoxDUT4.Visible = SelectorState

        PanelTP4.Enabled = SelectorState
        PanelTP4.Visible = SelectorState
        PanelDUT4.Enabled = SelectorState
        PanelDUT4.Visible = SelectorState


        SelectorState = ComboBoxPort.SelectedIndex = 4
        flvPort(4).Enabled = SelectorState
        flvPort(4).Visible = SelectorState
        flvDUTPort(4).Enabled = SelectorState
        flvDUTPort(4).Visible = SelectorState
        GroupBoxPort5.Enabled = SelectorState
        GroupBoxPort5.Visible = SelectorState
        GroupBoxDUT5.Enabled = SelectorState
        GroupBoxDUT5.Visible = SelectorState

        PanelTP5.Enabled = SelectorState
        PanelTP5.Visible = SelectorState
        PanelDUT5.Enabled = SelectorState
        PanelDUT5.Visible = SelectorState

        SelectorState = ComboBoxPort.SelectedIndex = 5
        flvPort(5).Enabled = SelectorState
        flvPort(5).Visible = SelectorState
        flvDUTPort(5).Enabled = SelectorState
        flvDUTPort(5).Visible = SelectorState
        GroupBoxPort6.Enabled = SelectorState
        GroupBoxPort6.Visible = SelectorState
        GroupBoxDUT6.Enabled = SelectorState
        GroupBoxDUT6.Visible = SelectorState

        PanelTP6.Enabled = SelectorState
        PanelTP6.Visible = SelectorState
        PanelDUT6.Enabled = SelectorState
        PanelDUT6.Visible = SelectorState


        SelectorState = ComboBoxPort.SelectedIndex = 6
        flvPort(6).Enabled = SelectorState
        flvPort(6).Visible = SelectorState
        flvDUTPort(6).Enabled = SelectorState
        flvDUTPort(6).Visible = SelectorState
        GroupBoxPort7.Enabled = SelectorState
        GroupBoxPort7.Visible = SelectorState
        GroupBoxDUT7.Enabled = SelectorState
        GroupBoxDUT7.Visible = SelectorState

        PanelTP7.Enabled = SelectorState
        PanelTP7.Visible = SelectorState
        PanelDUT7.Enabled = SelectorState
        PanelDUT7.Visible = SelectorState

        SelectorState = ComboBoxPort.SelectedIndex = 7
        flvPort(7).Enabled = SelectorState
        flvPort(7).Visible = SelectorState
        flvDUTPort(7).Enabled = SelectorState
        flvDUTPort(7).Visible = SelectorState
        GroupBoxPort8.Enabled = SelectorState
        GroupBoxPort8.Visible = SelectorState
        GroupBoxDUT8.Enabled = SelectorState
        GroupBoxDUT8.Visible = SelectorState

        PanelTP8.Enabled = SelectorState
        PanelTP8.Visible = SelectorState
        PanelDUT8.Enabled = SelectorState
        PanelDUT8.Visible = SelectorState

        ' Lets the form repaint after dozens of visibility changes before control returns to the
        ' caller.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Copies the chosen calibration engine's standard types, length flags, description, menu need
    ''' and algorithm kind into form fields, then pushes them to the calibration file lists and
    ''' rebuilds the port selectors.
    ''' </summary>
    Private Sub InitializePullDown()
        ' While a menu is loading or the port boxes are being rebuilt, the engine list is left
        ' untouched; myOpenMenu calls this again once loading is done.
        If SuspendChangeHandler Then Return
        CalibrationEngineDescriptionTextBox.Clear()

        Select Case CalibrationEngine.SelectedIndex

            ' No selection (-1) is treated like the first engine, so the fields are always filled.
            Case 0, -1
                myPullDownList = CalEng_StatistiCAL.StandardTypes
                myLengthsNeeded = CalEng_StatistiCAL.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_StatistiCAL.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_StatistiCAL.MenuNeeded
                myAlgorithmIsMultiport = CalEng_StatistiCAL.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_StatistiCAL.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_StatistiCAL.AlgorithmIsOneport
            Case 1
                myPullDownList = CalEng_SOLT.StandardTypes
                myLengthsNeeded = CalEng_SOLT.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_SOLT.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_SOLT.MenuNeeded
                myAlgorithmIsMultiport = CalEng_SOLT.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_SOLT.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_SOLT.AlgorithmIsOneport

            Case 2
                myPullDownList = CalEng_TSM.StandardTypes
                myLengthsNeeded = CalEng_TSM.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_TSM.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_TSM.MenuNeeded
                myAlgorithmIsMultiport = CalEng_TSM.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_TSM.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_TSM.AlgorithmIsOneport
            Case 3
                myPullDownList = CalEng_SOL.StandardTypes
                myLengthsNeeded = CalEng_SOL.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_SOL.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_SOL.MenuNeeded
                myAlgorithmIsMultiport = CalEng_SOL.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_SOL.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_SOL.AlgorithmIsOneport

            Case 4
                myPullDownList = CalEng_WaveMatrix.StandardTypes
                myLengthsNeeded = CalEng_WaveMatrix.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_WaveMatrix.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_WaveMatrix.MenuNeeded
                myAlgorithmIsMultiport = CalEng_WaveMatrix.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_WaveMatrix.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_WaveMatrix.AlgorithmIsOneport
            Case 5
                myPullDownList = CalEng_mTRL.StandardTypes
                myLengthsNeeded = CalEng_mTRL.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_mTRL.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_mTRL.MenuNeeded
                myAlgorithmIsMultiport = CalEng_mTRL.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_mTRL.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_mTRL.AlgorithmIsOneport

            Case 6
                myPullDownList = CalEng_LS.StandardTypes
                myLengthsNeeded = CalEng_LS.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = CalEng_LS.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = CalEng_LS.MenuNeeded
                myAlgorithmIsMultiport = CalEng_LS.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = CalEng_LS.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = CalEng_LS.AlgorithmIsOneport

            Case Is > 6
                Dim calEng As Object
                ' User engines are numbered from 1 upward: index 7 loads
                ' "UserDLL.UserDLL_CalEng1", index 8 loads "UserDLL_CalEng2". The members below
                ' are bound late, so a DLL class lacking one of them fails only at run time.
                Dim myDLL As String = "UserDLL.UserDLL_CalEng" & (CalibrationEngine.SelectedIndex - 6).ToString
                ' The object comes from the DLL found at DLLPath; its properties are read in the
                ' same order as for the built-in engines.
                calEng = GetObjectInDLL(myDLL, DLLPath)
                myPullDownList = calEng.StandardTypes
                myLengthsNeeded = calEng.LengthNeeded
                CalibrationEngineDescriptionTextBox.Lines = calEng.Description
                InitializeCalibrationEngineToolStripMenuItem.Enabled = calEng.MenuNeeded
                myAlgorithmIsMultiport = calEng.AlgorithmIsMultiport
                myAlgorithIsWaveRepresentation = calEng.AlgorithIsWaveRepresentation
                myAlgorithmIsOneport = calEng.AlgorithmIsOneport

        End Select
        ' The engine CheckFrequencies asks what it supports.
        myCurrentCalibrationEngine = VNAUncertaintySupport.NewCalibrationEngine(CalibrationEngine.SelectedIndex, DLLPath)
        ' The re-initialize item follows the initialize item, so both are available only when the
        ' engine reports that it needs a menu.
        ReInitializeCalibrationEngineToolStripMenuItem.Enabled = InitializeCalibrationEngineToolStripMenuItem.Enabled

        ' Any engine change marks the menu as not yet initialized; myOpenMenu sets it back to True
        ' after its own call here.
        ThisMenuHasBeenInitialized = False

        ' if it isn't there, add reciprocal calibration to the pulldown list - but never if it is a multiport calibration (meaningless) or wave representation

        Dim ReciprocalFound As Boolean = False
        ' The match is on any item containing "Reciprocal", not only an item equal to it, so an
        ' engine listing a variant suppresses the extra entry.
        For Each s In myPullDownList
            If InStr(s, "Reciprocal") > 0 Then
                ReciprocalFound = True
                Exit For
            End If
        Next
        If Not ReciprocalFound Then
            ' The port count tested here is the value held before setVNAType below refreshes it.
            ' For example, with 2 ports the entry is added only for a one-port algorithm; with 3
            ' or more ports it is added for any engine that is neither multiport nor wave
            ' representation.
            If (Not (myAlgorithmIsMultiport Or myAlgorithIsWaveRepresentation)) And _
                ((myNumberOfPorts > 2) Or ((myNumberOfPorts = 2) And myAlgorithmIsOneport)) Then
                ' With 5 items N is 5; ReDim Preserve makes indexes 0 to 5 and "Reciprocal" goes
                ' in the new last slot, keeping the existing order.
                Dim N As Integer = myPullDownList.Count
                ReDim Preserve myPullDownList(N)
                myPullDownList(N) = "Reciprocal"
            End If
        End If

        ' Both calibration file lists get the same list and length flags, so the before and after
        ' calibrations offer identical standard types.
        flvBeforeCalibration.SetPullDownList = myPullDownList
        flvBeforeCalibration.SetLengthsNeeded = myLengthsNeeded
        flvAfterCalibration.SetPullDownList = myPullDownList
        flvAfterCalibration.SetLengthsNeeded = myLengthsNeeded

        ' Port count and data type must be set before SetUpPortBoxes, which builds one entry per
        ' port from myNumberOfPorts.
        setVNAType()

        Call SetUpPortBoxes()

        Call CheckFrequencies()

    End Sub

    ''' <summary>
    ''' Turns the VNANumberOfPorts selection into a port count and passes it, with the
    ''' wave-representation flag, to both calibration file lists.
    ''' </summary>
    Private Sub setVNAType()


        ' The list order is 2 ports first and 1 port second; index 0 keeps the default of 2, index
        ' 1 gives 1.
        myNumberOfPorts = 2
        If VNANumberOfPorts.SelectedIndex = 1 Then myNumberOfPorts = 1
        ' From index 2 onward the count is index + 1, so index 2 gives 3 ports and index 7 gives
        ' 8.
        If VNANumberOfPorts.SelectedIndex > 1 Then myNumberOfPorts = VNANumberOfPorts.SelectedIndex + 1
        flvBeforeCalibration.NumberOfPorts = myNumberOfPorts
        ' Any data type other than the first counts as wave representation.
        flvBeforeCalibration.IsWaveRepresentation = VNADataType.SelectedIndex > 0

        flvAfterCalibration.NumberOfPorts = myNumberOfPorts
        flvAfterCalibration.IsWaveRepresentation = VNADataType.SelectedIndex > 0

        ' Re-applies the before/after selection once the lists know the new port count.
        LSNA_Before_After_SelectedIndexChanged_()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Public entry point run when a file is added; it remembers the file's folder for later
    ''' dialogs and, when an archive element is given, writes it into the temporary fragment through
    ''' CreateXMLFragment.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As System.Xml.XmlElement)
        ' Only a non-empty name of an existing file moves the save directory, so a missing file
        ' leaves the dialogs where they were.
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If ArchiveElement IsNot Nothing Then
            Call CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If

        ' Added files can change the frequency range, so it is checked again and the form is
        ' refreshed.
        Call CheckFrequencies()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns True when the DUT files, at least one of the before or after calibration sets, and
    ''' all eight port and DUT-port lists have every file present, or when the user accepts
    ''' incomplete data.
    ''' </summary>
    Private Function AllOKToSave() As Boolean


        ' The Nothing and False arguments are passed unchanged to each list's own existence check.
        AllOKToSave = flvDUT.AllFilesExist(Nothing, False)
        ' Either calibration set is enough; both need not be complete.
        AllOKToSave = AllOKToSave And (flvBeforeCalibration.AllFilesExist(Nothing, False) Or flvAfterCalibration.AllFilesExist(Nothing, False))

        ' All eight port slots are checked whatever myNumberOfPorts is.
        For i As Integer = 0 To 7
            AllOKToSave = AllOKToSave And flvPort(i).AllFilesExist
            AllOKToSave = AllOKToSave And flvDUTPort(i).AllFilesExist
        Next

        ' The prompt appears only while myAskIfNotComplete is True; once it is False an incomplete
        ' form returns False without asking.
        If (AllOKToSave = False) And myAskIfNotComplete Then
            AllOKToSave = MsgBox("Data on form incomplete. Continue?", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Model save error") = MsgBoxResult.Ok
            ' Accepting once clears the flag, so the question is not asked again by this method.
            If AllOKToSave Then myAskIfNotComplete = False
        End If

        ' Runs on every path, after any prompt, before the result is returned.
        CheckFrequencies()
    End Function


    ''' <summary>
    ''' Refreshes the calibration menu text before saving to the current file, showing a dialog only
    ''' if none exists yet.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        FillCalibrationMenuTextBox()

        SaveNow(False)

    End Sub
    ''' <summary>
    ''' Always shows the save dialog, even when MenuFile already exists.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub


    ''' <summary>
    ''' Chooses the target file (through a dialog when needed), warns about saves into the temporary
    ''' folder, then writes either a plain menu or an archive according to FilterIndex.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)

        Dim MenuExtension As String = "vnauncert"
        Dim MenuTitle As String = "VNA Uncertainty Calculator"
        Dim TempPath As String

        ' An empty or missing MenuFile forces the dialog, so a new form is never saved without a
        ' name.
        If Not My.Computer.FileSystem.FileExists(MenuFile) Or SaveAs Then

            With SaveFileDialog1


                .Title = "Save " & MenuTitle & " menu."
                .Filter = "Menu File|*." & MenuExtension & "|Archive File|*." & MenuExtension & "_archive"
                ' The dialog's starting format follows the current file: a name whose extension
                ' contains "_archive" preselects the archive filter, any other name the menu
                ' filter.
                If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                    .DefaultExt = MenuExtension
                    .FilterIndex = 1
                Else
                    .DefaultExt = MenuExtension & "_archive"
                    .FilterIndex = 2
                End If

                ' An overwrite prompt is shown whenever a file name is chosen in the dialog.
                .OverwritePrompt = True
                If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                    .InitialDirectory = CurrentSaveDirectory
                    If MenuFile <> "" Then
                        .FileName = Path.GetFileName(MenuFile)
                    End If

                End If


                ' Cancel leaves MenuFile and the form title unchanged.
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

                TempPath = Path.GetTempPath.ToLower
                ' Both sides are lowered, so the test is case-insensitive and matches the temp
                ' path anywhere in the chosen name.
                If InStr(.FileName.ToLower, TempPath) > 0 Then

                    If MsgBox("You are trying to save to the temporary directory." & vbCrLf & "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                        "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                        "Do you wish to continue with the menu save?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MenuTitle) = MsgBoxResult.Cancel Then Exit Sub

                End If

                ' MenuFile is updated only after the dialog and the temp-folder warning are both
                ' accepted.
                MenuFile = .FileName
            End With

        Else
            TempPath = Path.GetTempPath.ToLower
            ' Without a dialog the format follows the menu file's extension.
            If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
            ' Without a dialog this step tests MenuFile.
            If InStr(MenuFile.ToLower, TempPath) > 0 Then

                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & _
                    "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                            "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                            "Do you wish to continue with the menu save?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MenuTitle) = MsgBoxResult.Cancel Then Exit Sub

            End If

        End If

        With SaveFileDialog1
            ' The format is chosen from the FilterIndex, which follows the menu file's extension
            ' when no dialog was shown for this save.
            Select Case .FilterIndex
                ' Writes the form straight to MenuFile, carrying ArchiveDoc and the application
                ' version.
                Case 1          ' save a non-archive based menu

                    FillCalibrationMenuTextBox()
                    Call SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
                Case 2, 3      ' save an Archive based menu
                    Dim DN As New XmlDocument
                    ' Builds the archive into the in-memory document DN rather than a file,
                    ' passing MenuFile as the archive's own name.
                    Call SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", DN, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                    ' Expands the menu inside DN before it is written; the archive menu command
                    ' passes False here instead of True.
                    Call ExpandXMLMenu(DN, True)

                    DN.Save(MenuFile)
                    ' Reopening the saved archive reloads ArchiveDoc from the file and re-runs
                    ' engine setup, so the form matches what was written.
                    Call myOpenMenu(MenuFile)
            End Select
        End With

        ' The title shows the saved file's name, and its folder becomes the starting folder for
        ' later dialogs.
        Text = MenuTitle
        If MenuFile <> "" Then
            Text = Text & " - " & Path.GetFileName(MenuFile)
            CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If

        Call CheckFrequencies()


    End Sub

    ''' <summary>
    ''' Asks for a menu or archive file and hands it to myOpenMenu; Cancel leaves the form as it
    ''' was.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click

        With OpenFileDialog1
            .Title = "Open VNA Uncertainty Calculator Menu"
            .Filter = "VNA Uncertainty Calculator Menu|*.vnauncert|Archive|*.vnauncert_archive"

            ' Clearing the name makes the dialog start with no file preselected.
            .FileName = ""
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                .InitialDirectory = CurrentSaveDirectory
            End If

            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Call myOpenMenu(.FileName)
        End With
    End Sub

    ''' <summary>
    ''' Asks every file list on the form to add its images: eight port and DUT-port pairs plus the
    ''' post, calibration, DUT and power-meter lists.
    ''' </summary>
    Private Sub AddNewImages()
        For i As Integer = 0 To 7
            flvPort(i).AddImages()
            flvDUTPort(i).AddImages()
        Next i
        flvPost.AddImages()
        flvBeforeCalibration.AddImages()
        flvAfterCalibration.AddImages()
        flvDUT.AddImages()

        flvBeforePMMeasurement.AddImages()
        flvBeforePMAdapter.AddImages()
        flvBeforePMMismatch.AddImages()
        flvBeforePM.AddImages()
        flvBeforeHPRMeasurement.AddImages()
        flvBeforeHPRAdapter.AddImages()
        flvBeforeHPRMismatch.AddImages()
        flvBeforeHPR.AddImages()

        flvBeforePMEfficiency.AddImages()

        flvAfterPMMeasurement.AddImages()
        flvAfterPMAdapter.AddImages()
        flvAfterPMMismatch.AddImages()
        flvAfterPM.AddImages()
        flvAfterHPRMeasurement.AddImages()
        flvAfterHPRAdapter.AddImages()
        flvAfterHPRMismatch.AddImages()
        flvAfterHPR.AddImages()

        flvAfterPMEfficiency.AddImages()

    End Sub
    ''' <summary>
    ''' Loads a menu or archive into the form, then redoes the setup that depends on it; the setup
    ''' steps run even when the file is missing.
    ''' </summary>
    Public Sub myOpenMenu(ByVal FileName As String)


        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName

            ' Loading sets many controls; the flag keeps their change handlers from running
            ' InitializePullDown on half-loaded data.
            SuspendChangeHandler = True
            ArchiveDoc = OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False

            Text = "VNA Uncertainty Calculator"
            If MenuFile <> "" Then
                Text = Text & " - " & Path.GetFileName(MenuFile)
                CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If


        End If

        ' Images, measurement folders and engine setup are redone after loading, with the change
        ' handler active again.
        Call AddNewImages()
        ' A results directory R gives measurement folders R\Measurements_Main,
        ' R\Measurements_Repeat and R\Measurements_DUT; an empty one leaves the existing
        ' locations.
        If ResultsDirectory.Text <> "" Then
            flvBeforeCalibration.MeasurementLocation = ResultsDirectory.Text & "\Measurements_Main"
            flvAfterCalibration.MeasurementLocation = ResultsDirectory.Text & "\Measurements_Repeat"
            flvDUT.MeasurementLocation = ResultsDirectory.Text & "\Measurements_DUT"
        End If

        Call InitializePullDown()

        ' Set after InitializePullDown, which clears it, so a freshly opened menu counts as
        ' initialized.
        ThisMenuHasBeenInitialized = True
        Call CheckFrequencies()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Walks column ICol of every row: with Strip it blanks the text and tag, otherwise it moves
    ''' each file name into MenuFile's folder, but only when a file of that name exists there.
    ''' </summary>
    Private Sub StuffNewMenu(ByVal Cntrl As ListView, ByVal ICol As Integer, Optional ByVal Strip As Boolean = False)
        Dim Num As Integer = Cntrl.Items.Count
        Dim FileName As String
        Dim sName As String

        If Num > 0 Then
            For i As Integer = 0 To Num - 1
                If Strip Then
                    Cntrl.Items(i).SubItems(ICol).Text = ""
                    Cntrl.Items(i).SubItems(ICol).Tag = Nothing
                Else
                    sName = Cntrl.Items(i).SubItems(ICol).Text
                    If sName <> "" Then
                        ' Only the file name is kept, so an entry naming old\a.s2p becomes a.s2p
                        ' in the folder of the current menu file.
                        FileName = Path.GetDirectoryName(MenuFile) & "\" & Path.GetFileName(sName)
                        If My.Computer.FileSystem.FileExists(FileName) Then Cntrl.Items(i).SubItems(ICol).Text = FileName
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Resets the form to defaults through NewMenu with the "MenuItemNew" tag, then sets the fields
    ''' that reset does not cover.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click

        Call NewMenu(Me, MenuStrip1, True, "MenuItemNew")
        Text = "VNA Uncertainty Calculator"
        ' With MenuFile empty the next Save opens the save dialog.
        MenuFile = ""

        ViewErrorListToolStripMenuItem.Enabled = False
        ResultsDirectory.Text = ""
        CalibrationMenuTextBox.Clear()
        CovarianceAnalysisToolStripMenuItem.Checked = True
        MonteCarloAnalysisToolStripMenuItem.Checked = True
        NumberMonteCarloSimulations.Text = "100"

        EpsEffR.Text = "6.95"
        EpsEffI.Text = "-0.01"

        ThisMenuHasBeenInitialized = False

        PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Checked = False
        FormAverageOfDUTMeasurementsToolStripMenuItem.Checked = False
        UseConventionalCrosstalkModel.Checked = False
        VerboseReportingToolStripMenuItem.Checked = False
        ViewErrorListToolStripMenuItem.Checked = False


        ' Dropping the archive means the next save starts without the previous archive's contents.
        ArchiveDoc = Nothing
        Call AddNewImages()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Saves the whole form as an archive file after AllOKToSave passes, without changing MenuFile
    ''' or the title.
    ''' </summary>
    Private Sub ArchiveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If AllOKToSave() Then

            With SaveFileDialog1

                .Title = "Save Archive file"
                .Filter = "Archive Files|*.vnauncert_archive|All files|*.*"
                ' No overwrite prompt is shown here, so an existing archive of the same name is
                ' replaced without asking.
                .OverwritePrompt = False

                If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                    .InitialDirectory = CurrentSaveDirectory
                End If

                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                Dim DN As New XmlDocument

                Call SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", DN, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
                ' Here ExpandXMLMenu gets False, unlike the archive branch of SaveNow, which
                ' passes True.
                Call ExpandXMLMenu(DN, False)


                DN.Save(.FileName)
                ' ArchiveDoc keeps a copy of the document just written, so later saves carry this
                ' archive forward.
                ArchiveDoc = DN.Clone
            End With

        End If
    End Sub
    ''' <summary>
    ''' Closing the form goes through the form's normal closing events.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

End Class
