' Drives a Windows form that takes repeated oscilloscope measurements in .dat files, plus up to
' two optional auxiliary measurements, and corrects their time base through routines in DLL1.dll.
' The corrected waveforms are then handed to the uncertainty framework's combine step. Menu state
' is saved and reopened as XML through CustomFormControls, either as a plain .tbc menu or as a
' .tbc_archive. On Calculate the form is serialised to an XmlDocument, and CalculateTBC reads
' every setting back from that document. It calls tbdseq once on the first scope file and tbcseq
' once per file, writes Meas_n.waveform files, lists them for FrameworkDriver to combine, while
' two flags, SuspendChangeHandler and SupressChangeHandler, mute the validation and preset
' handlers whenever the code itself is changing controls.
Imports System.IO
Imports CustomFormControls
Imports UncertaintyFrameworkDriver
Imports Complex_Number_Class.modComplexFunctions
Imports System.Xml
Public Class TBC

#Region "Private Variable Declarations"
    ''' <summary>
    ''' Stays True until Load finishes and is raised again around menu loading, so AllOKToRun and
    ''' the results-directory handler do nothing while controls are being filled by code.
    ''' </summary>
    Dim SuspendChangeHandler As Boolean = True
    ''' <summary>
    ''' Folder last used for a menu or for a newly added file; it seeds the save and open dialogs
    ''' and the folder browser.
    ''' </summary>
    Dim CurrentSaveDirectory As String = ""
    ''' <summary>
    ''' Full path of the current .tbc or .tbc_archive menu. Empty means no menu yet, which keeps
    ''' Calculate disabled and makes UpdateResultsDirectory prompt for a save.
    ''' </summary>
    Dim MenuFile As String = ""
    Private flvScopeMeasurements As FLV_VariableDetailsList     'The control for scope measurements
    Private flvAuxMeasurements As FLV_FixedDetailsList     'The control for aux measurements
    Private flvPerturbedSParams As FLV_VariableDetailsList     'The control for the combined files
    Private myComplexNCols As Integer = 0
    ''' <summary>
    ''' Forty extensions accepted by the combine list: eight fixed menu and archive types in slots 0
    ''' to 7, then a .sNp and .wNp pair for each N from 1 to 16 in slots 8 to 39.
    ''' </summary>
    Private FileExtensions(39) As String
    ''' <summary>
    ''' The single ".dat" extension shared by the scope and aux lists, and also the extension set
    ''' AllOKToRun checks the scope files against.
    ''' </summary>
    Private FileExtensions1(0) As String
    ''' <summary>
    ''' Separate from SuspendChangeHandler: it guards only the common-selection handler and
    ''' RefreshScreen, so setting checkboxes from a preset does not re-enter the highlighting logic.
    ''' </summary>
    Private SupressChangeHandler As Boolean = True
#End Region

#Region "Special Subroutines"
    ''' <summary>
    ''' Returned by OpenMenuReturnArchive whenever a menu is opened, passed into every SaveMenu
    ''' call, and reset to Nothing when a new menu is started.
    ''' </summary>
    Private ArchiveDoc As XmlDocument = Nothing         'The archive document data.

    'These variables are used to keep track of new files. When a new file is added, the file is moved to the archive directory, and an XML segment is attached to the end of this XML document containing the current menu.
    'Once the new file is added, these arrays are updated to reflect the location of the file in the archive. The files in the archive are also saved in menu format. This approximately doubles the amount of storage space used.
    'However, this yields the most recent version of the measured results, so the archive can be closed at any time and the system settings will be correctly restored the next time the archive is opened.
    Private myTempFileName(0) As String         'The file names of the input files used in the calculation, which are being modified to add the menu
    ''' <summary>
    ''' Both arrays are passed to CreateXMLFragment on every archive callback; being form fields,
    ''' whatever is stored in them persists from one callback to the next.
    ''' </summary>
    Private myTempFileElement(0) As XmlNode     'The node in the ArchiveDoc containing this data.
#End Region

#Region "PInvoke Calls"
    ''' <summary>
    ''' Every argument is declared ByRef, so the caller must allocate each array at its full length
    ''' before the call, and scalars such as the row count can come back changed. IntFile carries an
    ''' output file path as 256 character codes.
    ''' </summary>
    Public Declare Sub tbdseq Lib "DLL1.dll" (ByRef TBDTimes As Double(), ByRef ScopeTimes As Double(), ByRef ScopeI As Double(), ByRef ScopeQ As Double(), ByRef Aux1I As Double(), ByRef Aux2I As Double(), ByRef Aux1Q As Double(), ByRef Aux2Q As Double(), ByRef VoltageToJitterRatio As Double, ByRef AuxFreq1 As Double, ByRef AuxFreq2 As Double, ByRef MeasFreq As Double, ByRef NumberOfRows As Integer, ByRef NumberPointsPerBlock As Integer, ByRef NumberOfHarmonics1 As Integer, ByRef IntFile As Integer())
    Public Declare Sub testm Lib "DLL1.dll" (ByRef a As Double)
    ''' <summary>
    ''' Takes the distortion times produced by tbdseq together with one file's voltages, times and
    ''' I/Q channels, and fills NewTimeBase with NumberOfTimeGridPoints1 values for the grid
    ''' starting at StartTime1 with spacing TimeStep1.
    ''' </summary>
    Public Declare Sub tbcseq Lib "DLL1.dll" (ByRef TBDTimes As Double(), ByRef ScopeVoltages As Double(), ByRef ScopeTimes As Double(), ByRef ScopeI As Double(), ByRef ScopeQ As Double(), ByRef VoltageToJitterRatio As Double, ByRef MeasFreq As Double, ByRef NumberOfRows As Integer, ByRef NumberPointsPerBlock As Integer, ByRef NumberOfHarmonics1 As Integer, ByRef StartTime1 As Double, ByRef TimeStep1 As Double, ByRef NumberOfTimeGridPoints1 As Integer, ByRef NewTimeBase As Double(), ByRef ScopeVoltagesInter As Double())
#End Region

    ''' <summary>
    ''' Builds the three file lists in their panels, applies the default channel and preset, then
    ''' opens a menu named on the command line. Both change flags stay True until the end, so
    ''' handlers fired by this setup do nothing, and the first real validation runs only once
    ''' everything is in place.
    ''' </summary>
    Private Sub ExplorerStyleViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        'This form takes a list of scope measurements and auxiliary measurements, corrects them, and lists the corrected waveforms to be combined.
        Dim MyCallBack As MakeDelegate = AddressOf CallWhenNewFileAdded

        HelpProvider1.HelpNamespace = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        FileExtensions(0) = ".meas"
        FileExtensions(1) = ".model"
        FileExtensions(2) = ".cascade"
        FileExtensions(3) = ".waveform"
        FileExtensions(4) = ".meas_archive"
        FileExtensions(5) = ".model_archive"
        FileExtensions(6) = ".cascade_archive"
        FileExtensions(7) = ".waveform_archive"
        ' Worked example: Idx = 1 fills slots 8 and 9 with ".s1p" and ".w1p"; Idx = 16 fills slots
        ' 38 and 39 with ".s16p" and ".w16p", which is exactly the last index of
        ' FileExtensions(39).
        For Idx As Integer = 1 To 16
            FileExtensions(8 + 2 * (Idx - 1)) = ".s" & Idx.ToString & "p"
            FileExtensions(9 + 2 * (Idx - 1)) = ".w" & Idx.ToString & "p"
        Next
        'allow clicks for selecting combined files.
        flvPerturbedSParams = New FLV_VariableDetailsList(FileExtensions, Nothing, Nothing, True)
        With flvPerturbedSParams
            .Width = Panel1.Width
            .CallbackDelegate = MyCallBack                              'call back when new files are added
            .ToolTipText = "List of individual measurements to be combined"
            .Text = "File View of the individual measurements to be combined"
            .Name = "CombineSParams"
            .Tag = "MenuItemNew"
            .AllowDuplicates = False
            .SetUpList()
            .AllowDrop = True
            Panel1.Controls.Add(flvPerturbedSParams)
        End With

        FileExtensions1(0) = ".dat"
        ' The scope list holds the repeated measurements; AllOKToRun requires at least two of
        ' them, and all must exist as .dat files.
        flvScopeMeasurements = New FLV_VariableDetailsList(FileExtensions1, Nothing, Nothing, True)
        With flvScopeMeasurements
            .Width = Panel_ScopeMeasurements.Width
            .CallbackDelegate = MyCallBack            'call back when new scope files are added
            .ToolTipText = "List of repeated scope measurements to be processed"
            .Text = "File View of the individual scope measurements to be processed"
            .Name = "ScopeMeasurements"
            .Tag = "MenuItemNew"
            .AllowDuplicates = False
            .SetUpList()
            .AllowDrop = True
            Panel_ScopeMeasurements.Controls.Add(flvScopeMeasurements)
        End With

        ' A fixed list with exactly two named slots. CalculateTBC reads slot 0 as aux 1 and slot 1
        ' as aux 2, and AllOKToRun looks at the file text in SubItems(1) of each slot.
        Dim AuxNames(1) As String
        AuxNames(0) = "Auxiliary frequency 1"
        AuxNames(1) = "Auxiliary frequency 2"
        flvAuxMeasurements = New FLV_FixedDetailsList(FileExtensions1, True)
        With flvAuxMeasurements
            .Width = Panel_AuxFreq.Width
            .CallbackDelegate = MyCallBack            'call back when new aux files are added
            .ToolTipText = "Optional list of auxilary measurements"
            .Text = "File View of the auxilary measurements"
            .Name = "AuxMeasurements"
            .Tag = "MenuItemNew"
            .AllowDuplicates = False
            .NameList = AuxNames
            .AllowDrop = True
            Panel_AuxFreq.Controls.Add(flvAuxMeasurements)
        End With

        ' Index 2 selects data column 4, because CalculateTBC adds 2 to the saved SelectedIndex.
        ComboBox_MeasCol.SelectedIndex = 2

        SupressChangeHandler = True

        ' SupressChangeHandler is still True here, so this selection only sets the combo and does
        ' not apply preset 0's checkboxes.
        CommonSelections.SelectedIndex = 0

        ' Arguments are rejoined with single spaces, so an unquoted menu path containing spaces,
        ' which arrives split into several arguments, still resolves to one file name.
        Dim MyCommandLine As String = ""
        For Each Str As String In My.Application.CommandLineArgs
            If MyCommandLine <> "" Then MyCommandLine = MyCommandLine & " "
            MyCommandLine = MyCommandLine & Str
        Next
        If My.Computer.FileSystem.FileExists(MyCommandLine) Then
            myOpenMenu(MyCommandLine)
        End If
        ' The flags are cleared before the two calls below; otherwise both would exit at once.
        SuspendChangeHandler = False
        SupressChangeHandler = False

        AllOKToRun()
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' ReadyToRun is True when every input is valid, and that value enables Calculate. Each
    ''' failing check overwrites the status text, so the last failure found is the message shown.
    ''' </summary>
    Private Sub AllOKToRun()
        'Ok to run if the correct input files are present.
        If SuspendChangeHandler Then Exit Sub

        ' Starts from the scope-file check; each later test can only turn the result off, never
        ' back on.
        Dim ReadyToRun As Boolean = flvScopeMeasurements.AllFilesExist(FileExtensions1, True)
        If Not ReadyToRun Then UpdateToolStrip("Not all scope data is present.", 0, 100)
        ' At least two scope files are needed, which is the same minimum CalculateTBC enforces
        ' from the saved count.
        If flvScopeMeasurements.Items.Count < 2 Then
            ReadyToRun = False
            UpdateToolStrip("Not enough scope measurements.", 0, 100)
        End If
        ' A run needs a saved menu on disk, because the results-directory name and the framework
        ' driver both use MenuFile.
        If Not My.Computer.FileSystem.FileExists(MenuFile) Then
            ReadyToRun = False
            UpdateToolStrip("Menu file does not exist.", 0, 100)
        End If

        If Not IsNumericInternational(TextBox_MeasFreq.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Measurement frequency not a number.", 0, 100)
        End If
        ' An aux frequency is checked only when a file sits in that aux slot; an empty slot leaves
        ' its frequency box unconstrained.
        If flvAuxMeasurements.Items(0).SubItems(1).Text <> "" Then
            If Not IsNumericInternational(TextBox_AuxFreq1.Text) Then
                ReadyToRun = False
                UpdateToolStrip("Auxilary frequency 1 is not a number.", 0, 100)
            End If
        End If
        If flvAuxMeasurements.Items(1).SubItems(1).Text <> "" Then
            If Not IsNumericInternational(TextBox_AuxFreq2.Text) Then
                ReadyToRun = False
                UpdateToolStrip("Auxilary frequency 2 is not a number.", 0, 100)
            End If
        End If

        If Not IsNumericInternational(VoltageToJitterRatio.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Jitter to voltage ratio is not a number.", 0, 100)
        End If

        ' The harmonic counts accepted are 1, 2 or 3. For example, 0 fails the first range test
        ' and 4 fails the second.
        If Not IsNumericInternational(NumberOfHarmonics.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Number of harmonics not a number.", 0, 100)
        Else
            If ValInternational(NumberOfHarmonics.Text) < 1 Then
                ReadyToRun = False
                UpdateToolStrip("Number of harmonics must be greater than 1.", 0, 100)
            End If
            If ValInternational(NumberOfHarmonics.Text) > 3 Then
                ReadyToRun = False
                UpdateToolStrip("Number of harmonics must be less than 4.", 0, 100)
            End If
        End If

        If Not IsNumericInternational(StartTime.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Start time not a number.", 0, 100)
        End If
        If Not IsNumericInternational(TimeStep.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Time step not a number.", 0, 100)
        Else
            If ValInternational(TimeStep.Text) <= 0 Then
                ReadyToRun = False
                UpdateToolStrip("Time step <= 0.", 0, 100)
            End If
        End If
        ' At least 4 grid points are required, so a value of 3 fails this test.
        If Not IsNumericInternational(NumberOfTimeGridPoints.Text) Then
            ReadyToRun = False
            UpdateToolStrip("Number of time grid points not a number.", 0, 100)
        Else
            If ValInternational(NumberOfTimeGridPoints.Text) <= 3 Then
                ReadyToRun = False
                UpdateToolStrip("Number of time grid points must be greater than 3.", 0, 100)
            End If
        End If

        CalculateToolStripMenuItem.Enabled = ReadyToRun
        ' The modulated-signal settings group is usable only while its checkbox is ticked.
        GroupBox12.Enabled = CheckBox_ModulatedSignalCorrection.Checked

        ' The "Ready" message replaces any earlier status text, and is then overwritten below by
        ' the text that names the results directory.
        If ReadyToRun Then UpdateToolStrip("Ready. Use Run>Calculate to run problem.", 0, 100)
        If ReadyToRun Then
            ' With the override on, the chosen folder is shown; otherwise the derived default is
            ' shown, or a generic message while no name has been derived yet.
            If SelectResultsDirectoryToolStripMenuItem.Checked Then
                ToolStripStatusLabel1.Text = "Ready to run in override directory " & ResultsDirectory.Text
            Else
                If ResultsDirectory.Text = "" Then
                    ToolStripStatusLabel1.Text = "Ready to run in default directory."
                Else
                    ToolStripStatusLabel1.Text = "Ready to run in default directory " & ResultsDirectory.Text
                End If
            End If
        End If

        ' Red status text signals that at least one check failed and Calculate is disabled.
        If ReadyToRun Then
            ToolStripStatusLabel1.ForeColor = Color.Black
        Else
            ToolStripStatusLabel1.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Callback from any of the three lists after a file is added. A name that exists on disk moves
    ''' the default save folder to that file's folder. An archive element, when supplied, is merged
    ''' through the form's temp-file arrays. Validation always reruns, and DoEvents lets the list
    ''' redraw before returning.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As System.Xml.XmlElement)
        If FileName <> "" AndAlso My.Computer.FileSystem.FileExists(FileName) Then        'A new file was added. Save changes.
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(FileName)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
        If Not ArchiveElement Is Nothing Then
            'TempFileName contains a complete list of the file names, new and old.
            'TempFileElement contains the current XML node (if an archive) and the next node down, in the format: MenuItemNode\File. The construct is empty for files that have no context, and contain a \MenuItem\MenuStrip terminated branch if a file that used a menu.
            CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If

        AllOKToRun()
        Application.DoEvents()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        'Save the menu.
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        'Save the menu, and ask where to save it.
        SaveNow(True)
    End Sub

    ''' <summary>
    ''' Shared by Save and Save As. It shows the save dialog when there is no menu on disk yet or
    ''' Save As was chosen, and otherwise reuses MenuFile; in both cases it asks before writing into
    ''' the system temp folder. Filter index 1 writes a plain menu, while index 2 writes an archive
    ''' and reopens it.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim DialogTitle As String = "TBC"
        Dim WindowTitle As String

        Dim CustomExtension As String = "tbc"
        If Not My.Computer.FileSystem.FileExists(MenuFile) Or SaveAs Then
            SaveFileDialog1.Title = "Save " & DialogTitle & " menu."
            SaveFileDialog1.Filter = "Menu File|*." & CustomExtension & "|Archive File|*." & CustomExtension & "_archive"
            ' Preselects the format from the current file's extension. For example,
            ' "run.tbc_archive" contains "_archive" and picks filter 2, while "run.tbc" or an
            ' empty name picks filter 1.
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = CustomExtension
                SaveFileDialog1.FilterIndex = 1      'save menu in non archive format, or as an archive?
            Else
                SaveFileDialog1.DefaultExt = CustomExtension & "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If
            ' The overwrite prompt appears only on Save As; on a first Save the user has just
            ' picked the name in this dialog.
            SaveFileDialog1.OverwritePrompt = SaveAs
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                'the save directory has been changed. Save it to that directory
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If MenuFile <> "" Then
                    SaveFileDialog1.FileName = System.IO.Path.GetFileName(MenuFile)
                End If
            End If
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' Case-insensitive substring test, so any path that contains the temp folder path,
            ' including its subfolders, triggers the question.
            Dim TestForTemp As String = System.IO.Path.GetTempPath.ToLower
            If InStr(SaveFileDialog1.FileName.ToLower, TestForTemp) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & _
                          "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                          "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                          "Do you wish to continue with the menu save?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, DialogTitle) = MsgBoxResult.Cancel Then Exit Sub
            End If
            MenuFile = SaveFileDialog1.FileName
        Else
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
            'We are saving to the same file name, possibly in an archive. Check whether we save to the Temp directory.
            'If so, ask whether to save.
            Dim TestForTemp As String = System.IO.Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, TestForTemp) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & _
                          "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                          "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                          "Do you wish to continue with the menu save?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, DialogTitle) = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If
        ' On a plain Save the dialog is skipped, so FilterIndex is set from the extension of
        ' MenuFile.
        Select Case SaveFileDialog1.FilterIndex
            Case 1
                ' A plain menu is written straight to MenuFile, together with the current
                ' ArchiveDoc.
                SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 2, 3 'the archive files.
                Dim doc As New System.Xml.XmlDocument
                ' For an archive, the menu is built in memory with MenuFile as its archive target,
                ' then expanded and saved. Reopening it makes ArchiveDoc and the lists reflect
                ' what was actually written.
                SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", doc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                ExpandXMLMenu(doc, True)
                doc.Save(MenuFile)
                myOpenMenu(MenuFile)
        End Select

        ' Reached only when no dialog was cancelled, so the title and save folder follow the file
        ' just written.
        WindowTitle = DialogTitle
        If MenuFile <> "" Then
            WindowTitle = WindowTitle & " - " & System.IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If

        Me.Text = WindowTitle

        RefreshScreen()
        AllOKToRun()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        'Open a file, and interpret the results.
        OpenFileDialog1.Title = "Open TBC menu."
        OpenFileDialog1.Filter = "TBC Menu|*.tbc|Archive|*.tbc_archive"
        ' The name is cleared so the dialog does not propose the previously opened file.
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            'Read in the menu, but do not calculate values.
            myOpenMenu(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the icons in all three lists after their contents have been replaced by loading a
    ''' menu.
    ''' </summary>
    Private Sub AddNewImages()
        flvPerturbedSParams.AddImages()
        flvScopeMeasurements.AddImages()
        flvAuxMeasurements.AddImages()
    End Sub

    ''' <summary>
    ''' Loads a menu or archive into the form. SuspendChangeHandler is raised around the load, so
    ''' handlers fired by restored control values do not revalidate half-way through, and the
    ''' returned archive document replaces ArchiveDoc. A missing file leaves the form unchanged, but
    ''' the form is still refreshed and revalidated.
    ''' </summary>
    Private Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            SuspendChangeHandler = True
            ArchiveDoc = CustomFormControls.OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Me.Text = "Time-Base Distortion"
            If MenuFile <> "" Then
                Me.Text = Me.Text & " - " & System.IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        AddNewImages()
        RefreshScreen()
        AllOKToRun()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resets the form to an empty menu. MenuFile and ArchiveDoc are cleared, so the next Save asks
    ''' for a name and no archive is carried over.
    ''' </summary>
    Private Sub StartNewMenu1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        'Start a new menu.
        Dim AuxNames() As String = flvAuxMeasurements.NameList
        SuspendChangeHandler = True
        NewMenu(Me, MenuStrip1, True, "MenuItem")
        ' NewMenu copies a new form that has not loaded, so it empties all three lists; the aux
        ' slots and the channel are set again as Load sets them.
        flvAuxMeasurements.NameList = AuxNames
        ComboBox_MeasCol.SelectedIndex = 2
        SuspendChangeHandler = False
        Me.Text = "Time-Base Correction"
        MenuFile = ""
        ' Items are removed from the end, so each RemoveAt index stays valid while the count
        ' shrinks.
        While flvPerturbedSParams.Items.Count > 0
            flvPerturbedSParams.Items.RemoveAt(flvPerturbedSParams.Items.Count - 1)
        End While
        ArchiveDoc = Nothing
        RefreshScreen()
        AllOKToRun()
        Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        'Stop the application.
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim HelpFile As String = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        System.Windows.Forms.Help.ShowHelp(Me, HelpFile, HelpNavigator.TopicId, "55")      'Open file at index number 55
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        'Show information about the system.
        AboutBox1.Show()
    End Sub

    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
        'This subroutine updates the Tool Bar in the status bar at the bottom of this form.
        'This is used to report the stage of calculation.
        ToolStripStatusLabel1.Text = ToolStripText
        ' Maximum is set before Value, so a Value above the old Maximum is not rejected by the
        ' progress bar.
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        ' DoEvents lets the status bar repaint during long calculations that run on the UI thread.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Run sequence: make sure a results directory exists, serialise the form into an XmlDocument,
    ''' and correct the scope files in CalculateTBC. The form is then serialised again and the
    ''' framework's combine step runs on the corrected waveforms. Any failure in CalculateTBC sets
    ''' ErrorFlag and skips the combine.
    ''' </summary>
    Private Sub CalculateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculateToolStripMenuItem.Click
        'Run the model.
        Dim ErrorFlag As Boolean

        ' A False return means no directory name could be found, for example when the save prompt
        ' was cancelled and the directory box is empty.
        If Not UpdateResultsDirectory(True) Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' testing fortran interface
        Dim atest As Double = 1
        testm(atest)

        UpdateToolStrip("Run TBC calculation.", 0, 100)
        ' CalculateTBC reads every setting from this document, not from the live controls.
        Dim doc As New System.Xml.XmlDocument
        SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", doc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        ExpandXMLMenu(doc, False)

        'set up the calculation
        Dim UpdateDelegate As ToolStripDelegate = AddressOf UpdateToolStrip
        ' The driver reports its progress through UpdateToolStrip and is given the menu path.
        Dim Combine As New FrameworkDriver(UpdateDelegate, "", False, MenuFile)

        CalculateTBC(doc, ErrorFlag)
        If Not ErrorFlag Then
            UpdateToolStrip("Run combine calculation.", 0, 100)
            ' Serialised again so the document now includes the waveform files that CalculateTBC
            ' has just put in the combine list.
            SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", doc, Nothing, ArchiveDoc, Nothing, Nothing)
            ExpandXMLMenu(doc, False)
            Combine.CalculateCombineResult(doc, -1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the settings back from the expanded menu XML and checks the inputs. It then estimates
    ''' the time-base distortion once, from the first scope file and the aux data, with tbdseq, and
    ''' corrects every scope file against that estimate with tbcseq. Each corrected waveform is
    ''' written to BeforeAveraging\Meas_n.waveform, with n counting from 1, and added to the combine
    ''' list. Any rejected input shows a message, sets ErrorFlag and returns.
    ''' </summary>
    Private Sub CalculateTBC(ByRef doc As XmlDocument, ByRef ErrorFlag As Boolean)
        'Correct the time base of a series of scope measurements.
        UpdateToolStrip("Expand XML.", 0, 100)

        ErrorFlag = False
        ExpandXMLMenu(doc, False)
        Dim root As XmlElement = doc.DocumentElement
        Dim TBDNode As XmlElement
        Dim TBCNode As XmlElement
        Dim SubElem As XmlElement

        '------------------------------------------------------------------------------
        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/ResultsDirectory")
        ' The results directory comes from the menu; it and its BeforeAveraging subfolder are
        ' created when absent.
        Dim ResultsDirectory As String = TBDNode.GetAttribute("Text")
        If Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory) Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory)
        End If
        If Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory & "\BeforeAveraging") Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory & "\BeforeAveraging")
        End If

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/NumberOfHarmonics")
        ' Defaults apply only when the text is not numeric: 3 harmonics, -1 for points per block
        ' and for drift iterations, and 0 for time step, start time and grid size. Numeric text is
        ' rounded to whole numbers by CInt where an Integer is needed.
        Dim NumberHarmonicToUse As Integer = 3
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then NumberHarmonicToUse = CInt(ValInternational(TBDNode.GetAttribute("Text")))

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/NumberPointsPerBlock")
        Dim NumberPointsPerBlocks As Integer = -1
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then NumberPointsPerBlocks = CInt(ValInternational(TBDNode.GetAttribute("Text")))

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/NumberDriftCorrectionIterations")
        Dim NumberDriftCorrectionIterations As Integer = -1
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then NumberDriftCorrectionIterations = CInt(ValInternational(TBDNode.GetAttribute("Text")))

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/TimeStep")
        Dim TimeStep As Double = 0.0
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then TimeStep = ValInternational(TBDNode.GetAttribute("Text"))

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/StartTime")
        Dim StartTime As Double = 0.0
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then StartTime = ValInternational(TBDNode.GetAttribute("Text"))

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/NumberOfTimeGridPoints")
        Dim NumberOfTimeGridPoints As Integer = 0
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then NumberOfTimeGridPoints = CInt(ValInternational(TBDNode.GetAttribute("Text")))

        ' this is optional
        TBDNode = root.SelectSingleNode("Controls/TextBox_AuxFreq1")
        Dim AuxFreq1 As Double = 0.0
        If IsNumericInternational(TBDNode.GetAttribute("ControlText")) Then AuxFreq1 = ValInternational(TBDNode.GetAttribute("ControlText"))
        ' this is optional
        TBDNode = root.SelectSingleNode("Controls/TextBox_AuxFreq2")
        Dim AuxFreq2 As Double = 0.0
        If IsNumericInternational(TBDNode.GetAttribute("ControlText")) Then AuxFreq2 = ValInternational(TBDNode.GetAttribute("ControlText"))

        TBDNode = root.SelectSingleNode("Controls/TextBox_MeasFreq")
        Dim MeasFreq As Double = 0.0
        If IsNumericInternational(TBDNode.GetAttribute("ControlText")) Then MeasFreq = ValInternational(TBDNode.GetAttribute("ControlText"))

        TBDNode = root.SelectSingleNode("Controls/ComboBox_MeasCol")
        ' The saved combo index plus 2 gives the voltage column: index 0 gives column 2, and index
        ' 2 gives column 4.
        Dim MeasCol As Integer = CInt(ValInternational(TBDNode.GetAttribute("SelectedIndex")) + 2)
        ' this column contains the meas waveform

        TBDNode = root.SelectSingleNode("MenuStripTextBoxes/VoltageToJitterRatio")
        Dim VoltageToJitterRatio As Double = 1
        If IsNumericInternational(TBDNode.GetAttribute("Text")) Then VoltageToJitterRatio = ValInternational(TBDNode.GetAttribute("Text"))
        TBCNode = root.SelectSingleNode("Controls/ScopeMeasurements")
        ' Val returns 0 when the Count attribute is missing or empty, and that fails the minimum
        ' test below.
        Dim NumDataFiles As Integer = CInt(Val(TBCNode.GetAttribute("Count")))

        If NumDataFiles < 2 Then
            '---------------------------------------------------------------------------------------------------------------------------------
            MsgBox("Not enough scope measurements!", MsgBoxStyle.Exclamation, "TBC")
            UpdateToolStrip("Calculation aborted. Not enough measurements.", 0, 100)
            ErrorFlag = True
            Exit Sub
        End If

        ' The column and row counts of the first scope file set the shape that every other file
        ' must match.
        SubElem = TBCNode.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
        Dim NumberMeasurementColumns As Integer = CInt(Val(SubElem.GetAttribute("NCols")))
        If NumberMeasurementColumns < 4 Or NumberMeasurementColumns > 5 Then
            ErrorFlag = True
            MsgBox("Number of columns in input data is incorrect!", MsgBoxStyle.Exclamation, "Time-base distortion")
            UpdateToolStrip("Number of columns in input data is incorrect.", 0, 100)
            Exit Sub
        End If

        ' For example, a 4-column file with index 3 selected gives MeasCol 5 and is rejected.
        If NumberMeasurementColumns < MeasCol Then
            ErrorFlag = True
            MsgBox("The selectgred data column does not exist in the input data!", MsgBoxStyle.Exclamation, "Time-base distortion")
            UpdateToolStrip("The selectgred data column does not exist in the input data.", 0, 100)
            Exit Sub
        End If

        Dim NumberFileMeasurementRows As Integer = CInt(Val(SubElem.GetAttribute("Count")))
        Dim Measurement As Complex_Number_Class.RealMatrix
        Dim ReadError As Boolean = False

        ' All vectors are sized from the first scope file's row count.
        Dim ScopeTimes As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim ScopeI As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim ScopeQ As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim ScopeV As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")

        Dim TBDNode2 As XmlElement
        Dim ODRArray As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")

        TBDNode = root.SelectSingleNode("Controls/AuxMeasurements")
        Dim Aux1I As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim Aux2I As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim Aux1Q As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Dim Aux2Q As New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, 1, "")
        Measurement = New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, NumberMeasurementColumns, "")

        TBDNode2 = TBDNode.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']")
        ' A non-positive aux frequency means no aux 1 data: the file is not read and 0 goes to
        ' tbdseq. A read failure also falls back to 0 rather than stopping the run, but a file
        ' with too few rows stops it.
        If AuxFreq1 <= 0 Then AuxFreq1 = 0
        If AuxFreq1 > 0 Then
            'read file 1
            Call GetRealMatrix(TBDNode2, Measurement, ReadError)
            If ReadError Then AuxFreq1 = 0
            If Not ReadError AndAlso Measurement.NRows < NumberFileMeasurementRows Then
                ErrorFlag = True
                MsgBox("Number of rows in auxiliary data is too small!", MsgBoxStyle.Exclamation, "Time-base distortion")
                UpdateToolStrip("Number of rows in auxiliary data is too small.", 0, 100)
                Exit Sub
            End If
        End If
        Aux1I = Measurement.Vector(2)
        Aux1Q = Measurement.Vector(3)

        '
        TBDNode2 = TBDNode.SelectSingleNode("Item[@Index='1']/SubItem[@Index='1']")
        ' The second aux slot is handled the same way; any path that skips the read leaves
        ' AuxFreq2 at 0 for tbdseq.
        If AuxFreq2 > 0 And 1 Then
            'read file 2
            Call GetRealMatrix(TBDNode2, Measurement, ReadError)
            If ReadError Then AuxFreq2 = 0
            If Not ReadError AndAlso Measurement.NRows < NumberFileMeasurementRows Then
                ErrorFlag = True
                MsgBox("Number of rows in auxiliary data is too small!", MsgBoxStyle.Exclamation, "Time-base distortion")
                UpdateToolStrip("Number of rows in auxiliary data is too small.", 0, 100)
                Exit Sub
            End If
        Else
            AuxFreq2 = 0
        End If
        Aux2I = Measurement.Vector(2)
        Aux2Q = Measurement.Vector(3)

        ' Earlier outputs are cleared from the combine list before the new waveforms are added.
        flvPerturbedSParams.ClearItems()
        TBCNode = root.SelectSingleNode("Controls/ScopeMeasurements")
        For Idx As Integer = 1 To NumDataFiles
            Measurement = New Complex_Number_Class.RealMatrix(NumberFileMeasurementRows, NumberMeasurementColumns, "")
            ' Items are indexed from 0 in the XML, while files are numbered from 1 in the output
            ' names.
            SubElem = TBCNode.SelectSingleNode("Item[@Index='" & (Idx - 1).ToString & "']/SubItem[@Index='1']")
            Call GetRealMatrix(SubElem, Measurement, ReadError)
            If ReadError Then
                ErrorFlag = True
                MsgBox("Scope data is missing!", MsgBoxStyle.Exclamation, "Time-base distortion")
                UpdateToolStrip("Scope data is missing.", 0, 100)
                Exit Sub
            End If
            If NumberMeasurementColumns <> Measurement.NCols Then
                ErrorFlag = True
                MsgBox("Number of columns in input data are inconsistent!", MsgBoxStyle.Exclamation, "Time-base distortion")
                UpdateToolStrip("Number of columns in input data are inconsistent.", 0, 100)
                Exit Sub
            End If

            If NumberFileMeasurementRows <> Measurement.NRows Then
                ErrorFlag = True
                MsgBox("Number of rows in input data are inconsistent!", MsgBoxStyle.Exclamation, "Time-base distortion")
                UpdateToolStrip("Number of rows in input data are inconsistent.", 0, 100)
                Exit Sub
            End If

            ScopeI = Measurement.Vector(2)
            ScopeQ = Measurement.Vector(3)
            ScopeV = Measurement.Vector(MeasCol)
            ' Only the first file supplies ScopeTimes and the distortion estimate in ODRArray; all
            ' later files reuse both.
            If Idx = 1 Then
                ScopeTimes = Measurement.Vector(1)
                'Check times
                'test if the start, stop times, and number of times will fit 
                If TimeStep <= 0 Or StartTime <= ScopeTimes.Element(1, 1) Or (StartTime + (NumberOfTimeGridPoints - 1) * TimeStep) >= ScopeTimes.Element(ScopeTimes.NRows, 1) Then
                    MsgBox("Interpolation grid must be inside the scope times!", MsgBoxStyle.Exclamation, "TBC")
                    UpdateToolStrip("Interpolation grid must be inside the scope times.", 0, 100)
                    ErrorFlag = True
                    Exit Sub
                End If
                ' The ODR_0.txt path is handed to the DLL, encoded into character codes by
                ' CallJacksTBC1.
                Dim ODRFilePath As String = ResultsDirectory & "\BeforeAveraging\ODR_0.txt"
                Call CallJacksTBC1(ODRArray, ScopeTimes, ScopeI, ScopeQ, Aux1I, Aux2I, Aux1Q, Aux2Q, VoltageToJitterRatio, AuxFreq1, AuxFreq2, MeasFreq, NumberHarmonicToUse, NumberPointsPerBlocks, ODRFilePath)
                Dim TBDTimesFilePath As String = ResultsDirectory & "\BeforeAveraging\TBDTimes.txt"
                ' The distortion estimate is also written out as TBDTimes.txt.
                ODRArray.Write(TBDTimesFilePath, Nothing)
            End If

            '----------------------
            'jitter corrected file
            Dim ODRFilePath1 As String = ResultsDirectory & "\BeforeAveraging\ODR_" & Idx.ToString & ".txt"
            ' Each file gets its own ODR_n.txt path and is corrected against the shared ODRArray
            ' and ScopeTimes.
            Dim InterArray As Complex_Number_Class.RealMatrix = CallJacksTBC2(ODRArray, ScopeV, ScopeTimes, ScopeI, ScopeQ, VoltageToJitterRatio, MeasFreq, NumberHarmonicToUse, StartTime, TimeStep, NumberOfTimeGridPoints, NumberPointsPerBlocks, NumberDriftCorrectionIterations, ODRFilePath1)
            Dim InterpFile As String = ResultsDirectory & "\BeforeAveraging\Meas_" & Idx.ToString & ".waveform"
            InterArray.Write(InterpFile, Nothing)
            ' The path just written is listed, so the combine step picks up this waveform.
            flvPerturbedSParams.AddToList(InterpFile, -1, True)
        Next

        '-------------------------------------------------------------------------------------------------------------------------------
        flvPerturbedSParams.AddImages()

        UpdateToolStrip("Done.", 0, 100)
    End Sub

    ''' <summary>
    ''' Rebuilds a matrix from the XML a list item stores under SubItem 1: the first child element
    ''' is copied into a fresh XmlDocument and parsed by FileMeasurementSupport. ReadError is set
    ''' when the sub-item has no child element, as happens for an empty aux slot. myRealMatrix is
    ''' replaced by a new object, so its earlier shape does not matter.
    ''' </summary>
    Private Sub GetRealMatrix(ByRef SubElem As System.Xml.XmlElement, ByRef myRealMatrix As Complex_Number_Class.RealMatrix, ByRef ReadError As Boolean)
        Dim GetFileContents As Integer = 0
        ReadError = False
        If GetFileContents <> 0 Then
            Dim contents As String
            contents = SubElem.GetAttribute("Text")
            myRealMatrix.Read(contents, Nothing)
        Else
            Dim root As XmlElement = SubElem.FirstChild
            If IsNothing(root) Then
                ReadError = True
                Exit Sub
            End If
            Dim doc As New XmlDocument
            Dim xmldecl As XmlDeclaration = doc.CreateXmlDeclaration("1.0", Nothing, Nothing)
            doc.AppendChild(xmldecl)
            Dim nodecopy As XmlNode = doc.ImportNode(root, True)
            doc.AppendChild(nodecopy)
            Dim MeasurementSupport As New FileMeasurementSupport(doc, Nothing)
            myRealMatrix = MeasurementSupport.getSParams()
        End If
    End Sub

    ''' <summary>
    ''' Copies the RealMatrix columns, which are indexed from 1, into zero-based Double arrays for
    ''' tbdseq, then copies the returned distortion times back into TBDTimes. All arrays are sized
    ''' from TBDTimes, so the scope and aux vectors need at least that many rows.
    ''' </summary>
    Private Sub CallJacksTBC1(ByRef TBDTimes As Complex_Number_Class.RealMatrix, ByRef ScopeTimes As Complex_Number_Class.RealMatrix, ByRef ScopeI As Complex_Number_Class.RealMatrix, ByRef ScopeQ As Complex_Number_Class.RealMatrix, ByRef Aux1I As Complex_Number_Class.RealMatrix, ByRef Aux2I As Complex_Number_Class.RealMatrix, ByRef Aux1Q As Complex_Number_Class.RealMatrix, ByRef Aux2Q As Complex_Number_Class.RealMatrix, ByVal VoltageToJitterRatio As Double, ByVal AuxFreq1 As Double, ByVal AuxFreq2 As Double, ByVal MeasFreq As Double, ByVal NumberOfHarmonics1 As Integer, ByVal NumberPointsPerBlock1 As Integer, ByVal TempPath As String)
        Dim NumberOfRows As Long = ScopeTimes.NRows
        ' The path is passed as a fixed 256-entry array of character codes padded with spaces. For
        ' example, "C:\r\ODR_0.txt" fills the first 14 entries and the rest hold the code for a
        ' space; characters past position 256 are not passed.
        Dim IntFile(255) As Integer
        For Idx As Integer = 0 To 255
            Dim TempChar As String = " "
            If Idx < TempPath.Count Then TempChar = Mid(TempPath, Idx + 1, 1)
            IntFile(Idx) = Asc(TempChar)
        Next
        Dim TBDTimesArr(TBDTimes.NRows - 1) As Double
        Dim ScopeTimesArr(TBDTimes.NRows - 1) As Double
        Dim ScopeIArr(TBDTimes.NRows - 1) As Double
        Dim ScopeQArr(TBDTimes.NRows - 1) As Double
        Dim Aux1IArr(TBDTimes.NRows - 1) As Double
        Dim Aux2IArr(TBDTimes.NRows - 1) As Double
        Dim Aux1QArr(TBDTimes.NRows - 1) As Double
        Dim Aux2QArr(TBDTimes.NRows - 1) As Double
        For K As Integer = 1 To TBDTimes.NRows
            TBDTimesArr(K - 1) = TBDTimes.Element(K, 1)
            ScopeTimesArr(K - 1) = ScopeTimes.Element(K, 1)
            ScopeIArr(K - 1) = ScopeI.Element(K, 1)
            ScopeQArr(K - 1) = ScopeQ.Element(K, 1)
            Aux1IArr(K - 1) = Aux1I.Element(K, 1)
            Aux2IArr(K - 1) = Aux2I.Element(K, 1)
            Aux1QArr(K - 1) = Aux1Q.Element(K, 1)
            Aux2QArr(K - 1) = Aux2Q.Element(K, 1)
        Next K
        ' The Long row count is narrowed to Integer for the DLL, and whatever value the DLL leaves
        ' there is read back.
        Dim NumberOfRowsInt As Integer = NumberOfRows
        tbdseq(TBDTimesArr, ScopeTimesArr, ScopeIArr, ScopeQArr, Aux1IArr, Aux2IArr, Aux1QArr, Aux2QArr, VoltageToJitterRatio, AuxFreq1, AuxFreq2, MeasFreq, NumberOfRowsInt, NumberPointsPerBlock1, NumberOfHarmonics1, IntFile)
        NumberOfRows = NumberOfRowsInt
        ' Only the distortion times are copied back; the other arrays are inputs.
        For K As Integer = 1 To TBDTimes.NRows
            TBDTimes.Element(K, 1) = TBDTimesArr(K - 1)
        Next K
    End Sub

    ''' <summary>
    ''' Uses the same marshalling for tbcseq, with one file's voltages. It returns a 3-column
    ''' waveform matrix with NumberOfTimes rows: column 1 holds the requested grid and column 2 the
    ''' NewTimeBase values returned by the DLL.
    ''' </summary>
    Private Function CallJacksTBC2(ByRef TBDTimes As Complex_Number_Class.RealMatrix, ByRef ScopeVoltages As Complex_Number_Class.RealMatrix, ByRef ScopeTimes As Complex_Number_Class.RealMatrix, ByRef ScopeI As Complex_Number_Class.RealMatrix, ByRef ScopeQ As Complex_Number_Class.RealMatrix, ByVal VoltageToJitterRatio As Double, ByVal MeasFreq As Double, ByVal NumberOfHarmonics1 As Integer, ByVal StartTime As Double, ByVal TimeStep As Double, ByVal NumberOfTimes As Integer, ByVal NumberPointsPerBlock1 As Integer, ByVal NumberDriftCorrectionIterations1 As Integer, ByVal TempPath As String) As Complex_Number_Class.RealMatrix
        Dim NumberOfRows As Long = ScopeTimes.NRows
        Dim TBDTimesArr(TBDTimes.NRows - 1) As Double
        Dim ScopeTimesArr(TBDTimes.NRows - 1) As Double
        Dim ScopeIArr(TBDTimes.NRows - 1) As Double
        Dim ScopeQArr(TBDTimes.NRows - 1) As Double
        Dim ScopeVArr(TBDTimes.NRows - 1) As Double
        For K As Integer = 1 To TBDTimes.NRows
            TBDTimesArr(K - 1) = TBDTimes.Element(K, 1)
            ScopeTimesArr(K - 1) = ScopeTimes.Element(K, 1)
            ScopeIArr(K - 1) = ScopeI.Element(K, 1)
            ScopeQArr(K - 1) = ScopeQ.Element(K, 1)
            ScopeVArr(K - 1) = ScopeVoltages.Element(K, 1)
        Next K
        ' The output buffers are allocated before the call, one at the grid length and one at the
        ' row count.
        Dim NewTimeBase(NumberOfTimes - 1) As Double
        Dim ScopeVoltagesInter(NumberOfRows - 1) As Double
        Dim NumberOfRowsInt As Integer = NumberOfRows

        tbcseq(TBDTimesArr, ScopeVArr, ScopeTimesArr, ScopeIArr, ScopeQArr, VoltageToJitterRatio, MeasFreq, NumberOfRowsInt, NumberPointsPerBlock1, NumberOfHarmonics1, StartTime, TimeStep, NumberOfTimes, NewTimeBase, ScopeVoltagesInter)
        NumberOfRows = NumberOfRowsInt
        Dim InterpArray As New Complex_Number_Class.RealMatrix(NumberOfTimes, 3, ".waveform")
        ' Example: with StartTime 1e-9 and TimeStep 1e-11, K = 1 gives 1e-9 and K = 101 gives
        ' 2e-9.
        For K As Integer = 1 To NumberOfTimes
            InterpArray.Element(K, 1) = StartTime + (K - 1) * TimeStep
            InterpArray.Element(K, 2) = NewTimeBase(K - 1)
        Next K
        Return InterpArray
    End Function

#Region "The Tool Strip for the Front Panel"
    ''' <summary>
    ''' Resolves ResultsDirectory.Text. With the override off, the name is derived from the menu
    ''' path, prompting a save first if there is no menu; with the override on, the text box is used
    ''' as it stands. It optionally creates the directory and returns True when a name was found.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        'Select the results directory
        Dim AutoResultsDirectory As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim
        If Not SelectResultsDirectoryToolStripMenuItem.Checked Then
            If MenuFile = "" Then SaveNow(False)
            If MenuFile <> "" Then
                ' Example: "D:\m\run.tbc" gives "D:\m\run_tbc_Results"; every dot in the file name
                ' becomes an underscore.
                AutoResultsDirectory = IO.Path.GetDirectoryName(MenuFile) & "\" & IO.Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            End If
            If AutoResultsDirectory = "" Then
                'If the menu file is not available, use the current directory text.
                AutoResultsDirectory = ResultsDirectory.Text.Trim
            End If
            ResultsDirectory.Text = AutoResultsDirectory
        End If

        If CreateDirectory AndAlso ResultsDirectory.Text <> "" AndAlso Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) Then
            'Need to create a new directory
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
        End If
        Return (ResultsDirectory.Text <> "")
    End Function

    ''' <summary>
    ''' Fires on both checking and unchecking. Checking asks for a folder, and cancelling leaves the
    ''' old text in place; unchecking falls back to the name derived from the menu.
    ''' </summary>
    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
        'Select whether to override the default results directory
        If SuspendChangeHandler Then Exit Sub
        If SelectResultsDirectoryToolStripMenuItem.Checked Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
        End If
        UpdateResultsDirectory(False)
        AllOKToRun()
    End Sub

    ''' <summary>
    ''' Every input that affects the run triggers revalidation when it changes.
    ''' </summary>
    Private Sub ResultsDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsDirectory.TextChanged, ResultsName.TextChanged, TextBox_MeasFreq.TextChanged, TextBox_AuxFreq1.TextChanged, TextBox_AuxFreq2.TextChanged, NumberOfHarmonics.TextChanged, VoltageToJitterRatio.TextChanged, CheckBox_ModulatedSignalCorrection.CheckedChanged, StartTime.TextChanged, NumberOfTimeGridPoints.TextChanged, TimeStep.TextChanged
        AllOKToRun()
    End Sub

    ''' <summary>
    ''' Applies one of three preset checkbox combinations. SupressChangeHandler is raised while they
    ''' are set, so the RefreshScreen call triggered by each checkbox change exits at once, and a
    ''' single RefreshScreen at the end re-evaluates the result.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonSelections.SelectedIndexChanged
        'User has changed the common selections
        If SupressChangeHandler Then Exit Sub
        SupressChangeHandler = True
        Select Case CommonSelections.SelectedIndex
            Case 0
                'Issue a large number of common combined measurements ' intra measurement uncertainty is systematic
                FormMeanOfPowers.Checked = False
                UncertInMean.Checked = True
                IncludeSystematic.Checked = True
                IncludeRepeatability.Checked = False
                IncludeReproducibility.Checked = True
                SubRepeatElimNegEigen.Checked = False
                StandardReproduce.Checked = True
                SubRepeatElimNegEigen.Enabled = True
                StandardReproduce.Enabled = True
            Case 1
                'Issue a small number of common combined measurements ' intra measurement uncertainty includes a random component
                FormMeanOfPowers.Checked = False
                UncertInMean.Checked = True
                IncludeSystematic.Checked = True
                IncludeRepeatability.Checked = True
                IncludeReproducibility.Checked = True
                SubRepeatElimNegEigen.Checked = False
                StandardReproduce.Checked = True
                SubRepeatElimNegEigen.Enabled = True
                StandardReproduce.Enabled = True
            Case 2
                'Issue a large number of indepdendent common measurements for use in a lab intercomparison.
                'No information is given on the intra measurement uncertainty.
                'The repeatable uncertainty is subtracted from the reproducible uncertainty.
                FormMeanOfPowers.Checked = True
                UncertInFirst.Checked = True
                IncludeSystematic.Checked = False
                IncludeRepeatability.Checked = False
                IncludeReproducibility.Checked = True
                SubRepeatElimNegEigen.Checked = True
                StandardReproduce.Checked = False
                SubRepeatElimNegEigen.Enabled = True
                StandardReproduce.Enabled = True
        End Select
        SupressChangeHandler = False
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Compares the checkbox state against the three presets. A match selects that preset in the
    ''' combo and exits with every label black. With no match, the combo keeps its index, and each
    ''' setting that differs from that preset turns red along with the combo; StandardReproduce
    ''' plays no part in the match.
    ''' </summary>
    Public Sub RefreshScreen()
        If SupressChangeHandler Then Exit Sub
        CommonSelections.ForeColor = Color.Black
        FormMeanOfPowers.ForeColor = Color.Black
        UncertInMean.ForeColor = Color.Black
        UncertInFirst.ForeColor = Color.Black
        IncludeSystematic.ForeColor = Color.Black
        IncludeRepeatability.ForeColor = Color.Black
        IncludeReproducibility.ForeColor = Color.Black
        SubRepeatElimNegEigen.ForeColor = Color.Black
        StandardReproduce.ForeColor = Color.Black
        ' Both reproducibility options are usable only while reproducibility is included.
        SubRepeatElimNegEigen.Enabled = IncludeReproducibility.Checked
        StandardReproduce.Enabled = IncludeReproducibility.Checked

        ' Raised so that changing the combo here does not re-apply that preset's checkboxes
        ' through the selection handler.
        SupressChangeHandler = True
        If Not FormMeanOfPowers.Checked And UncertInMean.Checked And IncludeSystematic.Checked And Not IncludeRepeatability.Checked And IncludeReproducibility.Checked And Not SubRepeatElimNegEigen.Checked Then
            CommonSelections.SelectedIndex = 0
            SupressChangeHandler = False
            Application.DoEvents()
            Exit Sub
        End If

        If Not FormMeanOfPowers.Checked And UncertInMean.Checked And IncludeSystematic.Checked And IncludeRepeatability.Checked And IncludeReproducibility.Checked And Not SubRepeatElimNegEigen.Checked Then
            CommonSelections.SelectedIndex = 1
            SupressChangeHandler = False
            Application.DoEvents()
            Exit Sub
        End If

        If FormMeanOfPowers.Checked And UncertInFirst.Checked And Not IncludeSystematic.Checked And Not IncludeRepeatability.Checked And IncludeReproducibility.Checked And SubRepeatElimNegEigen.Checked Then
            CommonSelections.SelectedIndex = 2
            SupressChangeHandler = False
            Application.DoEvents()
            Exit Sub
        End If
        SupressChangeHandler = False

        'The common selection index has not been selected.
        'Highlight everything that is not on the common selection list.
        Select Case CommonSelections.SelectedIndex
            Case 0
                If FormMeanOfPowers.Checked Then
                    FormMeanOfPowers.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not UncertInMean.Checked Then
                    UncertInFirst.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeSystematic.Checked Then
                    IncludeSystematic.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If IncludeRepeatability.Checked Then
                    IncludeRepeatability.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeReproducibility.Checked Then
                    IncludeReproducibility.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If SubRepeatElimNegEigen.Checked Then
                    SubRepeatElimNegEigen.ForeColor = Color.Red
                    StandardReproduce.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
            Case 1
                If FormMeanOfPowers.Checked Then
                    FormMeanOfPowers.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not UncertInMean.Checked Then
                    UncertInFirst.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeSystematic.Checked Then
                    IncludeSystematic.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeRepeatability.Checked Then
                    IncludeRepeatability.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeReproducibility.Checked Then
                    IncludeReproducibility.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If SubRepeatElimNegEigen.Checked Then
                    SubRepeatElimNegEigen.ForeColor = Color.Red
                    StandardReproduce.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If

            Case 2
                If Not FormMeanOfPowers.Checked Then
                    FormMeanOfPowers.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not UncertInFirst.Checked Then
                    UncertInMean.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If IncludeSystematic.Checked Then
                    IncludeSystematic.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If IncludeRepeatability.Checked Then
                    IncludeRepeatability.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not IncludeReproducibility.Checked Then
                    IncludeReproducibility.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If
                If Not SubRepeatElimNegEigen.Checked Then
                    SubRepeatElimNegEigen.ForeColor = Color.Red
                    StandardReproduce.ForeColor = Color.Red
                    CommonSelections.ForeColor = Color.Red
                End If

        End Select

        GroupBox12.Enabled = CheckBox_ModulatedSignalCorrection.Checked

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Any change to an averaging checkbox re-checks the state against the presets.
    ''' </summary>
    Private Sub ReportMean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncertInMean.CheckedChanged, IncludeSystematic.CheckedChanged, IncludeRepeatability.CheckedChanged, FormMeanOfPowers.CheckedChanged, IncludeReproducibility.CheckedChanged, SubRepeatElimNegEigen.CheckedChanged, StandardReproduce.CheckedChanged
        'The user has changed an averaging setting. Update the highlighting of the common selections.
        RefreshScreen()
    End Sub

#End Region

End Class
