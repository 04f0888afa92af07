''' <summary>
''' A form that keeps a list of parameter files to be summed, saves and reopens that list with the
''' rest of the menu state through CustomFormControls.MenuModule, and starts a calculation through
''' UncertaintyFrameworkDriver. Load builds the list control and may open a menu file named on the
''' command line. SaveNow, myOpenMenu and the New handler keep MenuFile, CurrentSaveDirectory,
''' ArchiveDoc and the window title in step. SuspendChangeHandler mutes the results-directory
''' CheckedChanged handler while menu state is being restored. OKtoRun decides whether the run item
''' is enabled. The run handler first resolves the results directory through UpdateResultsDirectory,
''' which can itself call SaveNow when no menu file exists yet.
''' </summary>
Public Class SumOfParameters
    ''' <summary>
    ''' Starts True so that CheckedChanged events raised while the form loads are ignored. Load
    ''' clears it as its last step, and myOpenMenu sets it again around OpenMenuReturnArchive.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True
    Private Sub ExplorerStyleViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        ' The list control receives this delegate as its CallbackDelegate, which makes
        ' CallWhenNewFileAdded the form's hook into the list.
        Dim myCallback As New CustomFormControls.MakeDelegate(AddressOf CallWhenNewFileAdded)
        'set help file name
        HelpProvider1.HelpNamespace = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"

        ' Kept for the run handler, which passes it to the FrameworkDriver constructor.
        DLLPath = Application.StartupPath & "\UserDLL.dll"

        'Set up file list
        flvHorizFiles = New CustomFormControls.FLV_VariableDetailsList_Parameter(New String() {".parameter"})
        ' The list lives inside GroupBox1, so it takes that box's width.
        flvHorizFiles.Width = GroupBox1.Width

        flvHorizFiles.CallbackDelegate = myCallback

        flvHorizFiles.ToolTipText = "List of model parameters to be summed. Double click to edit individual parameters."
        flvHorizFiles.Text = "List of the model parameters to be summed."
        flvHorizFiles.UpdateToolTipText = True

        With flvHorizFiles
            .Name = "ParameterList"
            .Tag = "MenuItemNew"
            .AllowDuplicates = False
        End With
        GroupBox1.Controls.Add(flvHorizFiles)

        'if program opened with command line argument, open corresponding menu.
        Dim ArgumentString As String = ""
        ' Arguments are joined with spaces, so a path containing spaces that arrives split into
        ' several arguments becomes one path again. A menu is opened only if the joined text names
        ' an existing file.
        For Each s As String In My.Application.CommandLineArgs
            If ArgumentString <> "" Then ArgumentString &= " "
            ArgumentString &= s
        Next
        If My.Computer.FileSystem.FileExists(ArgumentString) Then myOpenMenu(ArgumentString)

        ' Cleared only after the optional menu open, so restoring a checked menu item during load
        ' does not pop up a folder dialog.
        SuspendChangeHandler = False
    End Sub
    Private CurrentSaveDirectory As String = ""
    Private MenuFile As String = ""
    Private OriginalMenuFile As String = ""
    Private flvHorizFiles As CustomFormControls.FLV_VariableDetailsList_Parameter
    Private mivChecked As CustomFormControls.MenuItemView
    Private Mechanisms() As CustomFormControls.MechanismSuppport
    Private Sub changeSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Keeps the bottom of GroupBox1 tied to the top of GroupBox2. For example, if GroupBox2
        ' sits at Y=517, the height becomes 383 + 100 = 483.
        GroupBox1.Height = 383 + (GroupBox2.Location.Y - 417)
        GroupBox2.Width = GroupBox1.Width
    End Sub
    ''' <summary>
    ''' Remembers the folder of an added file as the starting folder for later dialogs. When an
    ''' archive element comes with the file, it is written into the one-slot temp arrays. DoEvents
    ''' lets the list repaint.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As System.Xml.XmlElement)
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(FileName)
                Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        'Set up temp files.
        If ArchiveElement IsNot Nothing Then CustomFormControls.CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        Application.DoEvents()
    End Sub
    Private myAskIfNotComplete As Boolean = True
    Private Function AllOKToSave() As Boolean
        ' True only when every listed file exists. If any is missing, the user is asked, but only
        ' while myAskIfNotComplete is set. Answering OK clears that flag, so a later incomplete
        ' check returns False with no prompt.
        AllOKToSave = flvHorizFiles.AllFilesExist(Nothing, False)
        If Not AllOKToSave And myAskIfNotComplete Then
            AllOKToSave = MsgBox("Data on form incomplete. Continue?", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, Me.Text) = MsgBoxResult.Ok
            If AllOKToSave Then myAskIfNotComplete = False
        End If
    End Function
    Private ArchiveDoc As System.Xml.XmlDocument = Nothing
    ''' <summary>
    ''' One-slot arrays that CreateXMLFragment fills in CallWhenNewFileAdded.
    ''' </summary>
    Private myTempFileName(0) As String
    Private myTempFileElement(0) As System.Xml.XmlNode
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click

        SaveNow(False)
        Exit Sub

    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim FileExtension As String = "sumofparameters"
        Dim ProgramName As String = "Sum of Parameters"

        ' A dialog is shown when MenuFile does not exist on disk or Save As was chosen. Otherwise
        ' MenuFile is reused as it is. Cancelling at any prompt leaves MenuFile unchanged.
        If (Not My.Computer.FileSystem.FileExists(MenuFile)) Or SaveAs Then
            SaveFileDialog1.Title = "Save " & ProgramName & " menu."
            SaveFileDialog1.Filter = "Menu File|*." & FileExtension & "|Archive File|*." & FileExtension & "_archive"
            ' The default format follows the current file's extension: ".sumofparameters" selects
            ' index 1 and ".sumofparameters_archive" selects index 2.
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = FileExtension
                SaveFileDialog1.FilterIndex = 1
            ElseIf InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "csv") > 0 Then
                SaveFileDialog1.DefaultExt = ".csv"
                SaveFileDialog1.FilterIndex = 3
            Else
                SaveFileDialog1.DefaultExt = FileExtension & "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If

            ' Only Save As asks before overwriting. A plain Save to a file that does not yet exist
            ' goes through the dialog without that prompt.
            SaveFileDialog1.OverwritePrompt = SaveAs
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory

                If MenuFile <> "" Then SaveFileDialog1.FileName = System.IO.Path.GetFileName(MenuFile)
            End If
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' Both strings are lowered, which makes the test case-insensitive. Any chosen path
            ' that contains the temp path triggers the warning.
            Dim TempDirectoryString As String = System.IO.Path.GetTempPath.ToLower
            If InStr(SaveFileDialog1.FileName.ToLower, TempDirectoryString) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf &
                   "The menu may have been created to allow you to browse an archive file." & vbCrLf &
                   "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf &
                   "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, ProgramName) = MsgBoxResult.Cancel Then Exit Sub
            End If
            ' MenuFile changes only after the dialog and the temp-directory question are both
            ' accepted.
            MenuFile = SaveFileDialog1.FileName
        Else
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then SaveFileDialog1.FilterIndex = 1 Else SaveFileDialog1.FilterIndex = 2
            Dim TempDirectoryString As String = System.IO.Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, TempDirectoryString) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf &
                   "The menu may have been created to allow you to browse an archive file." & vbCrLf &
                   "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf &
                   "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, ProgramName) = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If

        ' On a plain Save to an existing file no dialog is shown, so FilterIndex is set from the
        ' extension of MenuFile.
        Select Case SaveFileDialog1.FilterIndex
            Case 1
                ' Writes the menu straight to MenuFile, together with ArchiveDoc and the
                ' application version.
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 2
                ' Builds the menu in memory, passing MenuFile as the last argument, expands it and
                ' saves it. It then reopens the saved file through myOpenMenu, so ArchiveDoc and
                ' the title come from what was written.
                Dim MenuDocument As New System.Xml.XmlDocument
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuDocument, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                CustomFormControls.MenuModule.ExpandXMLMenu(MenuDocument, False)
                MenuDocument.Save(MenuFile)

                myOpenMenu(MenuFile)
            Case 3
                ' Writes three header lines and a blank line, then one row per list item that
                ' joins sub-items 0 to 16 with commas. Exit Sub skips the title and directory
                ' updates below.
                Dim CSVfile As New System.IO.StreamWriter(SaveFileDialog1.FileName)
                CSVfile.WriteLine("PELSALIO Microwave Uncertainty Framework: Parameter Viewer,,,,,,,,,,,,,,,")
                CSVfile.WriteLine("File name: " & SaveFileDialog1.FileName & ",,,,,,,,,,,,,,,")
                CSVfile.WriteLine("Name,Location,Mean value,Dist limits,Dist type,Random,Optimize,Description,Numeric mean,Units,Conversion factor,Numeric distribution limit,Mechanism name,Upper Gaussian limit,Lower Gaussian limit,OverrideUniqueName")

                CSVfile.WriteLine("")
                If flvHorizFiles.Items.Count > 0 Then
                    For i As Integer = 0 To flvHorizFiles.Items.Count - 1
                        Dim myOutput As String = ""
                        For ColumnIndex As Integer = 0 To 15
                            myOutput &= flvHorizFiles.Items(i).SubItems(ColumnIndex).Text & ","
                        Next
                        myOutput &= flvHorizFiles.Items(i).SubItems(16).Text
                        CSVfile.WriteLine(myOutput)
                    Next
                Else
                    CSVfile.WriteLine("No parameters in list!")
                End If

                CSVfile.Close()
                Exit Sub
        End Select

        ' The title becomes the program name plus the saved file's name. The file's folder becomes
        ' the default for later dialogs.
        Text = ProgramName
        If MenuFile <> "" Then
            Text &= " - " & System.IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
            Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open menu."
        OpenFileDialog1.Filter = "Sum of Parameters|*.sumofparameters"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Multiselect = False
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        myOpenMenu(OpenFileDialog1.FileName)
    End Sub
    Private Sub myOpenMenu(ByVal FileName As String)
        ' A missing file leaves MenuFile, ArchiveDoc and the title untouched. The images and the
        ' run status below are still refreshed.
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            OriginalMenuFile = MenuFile
            ' Restoring the menu can change the checked state of the results-directory item.
            ' Muting the handler stops that change from opening a folder dialog or calling
            ' SaveNow.
            SuspendChangeHandler = True
            ArchiveDoc = CustomFormControls.MenuModule.OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Text = "Sum of Parameters"

            If MenuFile <> "" Then
                Text &= " - " & System.IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
                Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        flvHorizFiles.AddImages()
        OKtoRun()
        Application.DoEvents()
    End Sub
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' Resets the menu and drops ArchiveDoc so the next save does not carry the old archive.
        ' Clearing MenuFile makes the next Save show the dialog.
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItemNew")
        ArchiveDoc = Nothing
        Me.Text = "Sum of Parameters"
        MenuFile = ""

        flvHorizFiles.AddImages()
        Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim HelpFileName As String = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        ' Opens the same help file that HelpProvider1 uses, at a fixed topic id.
        Help.ShowHelp(Me, HelpFileName, HelpNavigator.TopicId, "53")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub AddFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilesToolStripMenuItem.Click
        OpenFileDialog1.Title = "Select parameters for list"
        OpenFileDialog1.Filter = "Parameter|*.parameter"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Multiselect = True
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileNames.Count > 0 Then
            ' Each selected file is passed to the list in the order the dialog returns them.
            For Each MenuName As String In OpenFileDialog1.FileNames
                flvHorizFiles.AddToList(MenuName, -1)
            Next
        End If
    End Sub
    Private Sub AddDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDirectoryToolStripMenuItem.Click
        AddDirectory(False)
    End Sub
    Private Sub AddDirectoryAndAllSubdirectoriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDirectoryAndAllSubdirectoriesToolStripMenuItem.Click
        AddDirectory(True)
    End Sub
    ''' <summary>
    ''' The dialog opens at SelectedPath, which the other handlers set to the last used folder.
    ''' Files matching "*.parameter" are taken from the top level only, or from the whole tree when
    ''' IncludeSubdirectories is True, and each one is added in the order GetFiles returns it.
    ''' </summary>
    Private Sub AddDirectory(ByVal IncludeSubdirectories As Boolean)
        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.Description = "Select directory containing parameters to add to list"
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim ParameterFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        If IncludeSubdirectories Then
            ParameterFiles = My.Computer.FileSystem.GetFiles(FolderBrowserDialog1.SelectedPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, "*.parameter")
        Else
            ParameterFiles = My.Computer.FileSystem.GetFiles(FolderBrowserDialog1.SelectedPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.parameter")
        End If
        If ParameterFiles.Count > 0 Then
            For Each FileName As String In ParameterFiles
                flvHorizFiles.AddToList(FileName, -1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each item whose sub-item 1 (the Location column in the CSV header) matches the changed path,
    ''' ignoring case, is removed. If the file still exists, it is re-added at the same index, which
    ''' refreshes its values.
    ''' </summary>
    Private Sub FileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        Dim FileName As String = e.FullPath
        If flvHorizFiles.Items.Count > 0 Then
            ' Runs backwards so that removing an item does not shift the indices still to be
            ' visited.
            For i As Integer = flvHorizFiles.Items.Count - 1 To 0 Step -1
                If flvHorizFiles.Items(i).SubItems(1).Text.ToLower = FileName.ToLower Then
                    flvHorizFiles.Items(i).Remove()
                    If My.Computer.FileSystem.FileExists(FileName) Then flvHorizFiles.AddToList(FileName, i)
                End If
            Next
        End If
    End Sub
    Private Sub SetExpressionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestExpressionToolStripMenuItem.Click
        ' Saves the menu to an in-memory document and expands it. It then builds
        ' SumOfParametersSupport from that document and shows MechanismValue(Nothing) as the
        ' nominal result.
        Dim MenuDocument As New System.Xml.XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuDocument, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        CustomFormControls.MenuModule.ExpandXMLMenu(MenuDocument, False)
        Dim mySumOfParameterSupport As New CustomFormControls.SumOfParametersSupport(MenuDocument)
        Dim result As Double = 0
        result = mySumOfParameterSupport.MechanismValue(Nothing)
        MsgBox("Nominal value of the expression is " & result.ToString, MsgBoxStyle.Information, "Sum of Parameters")
    End Sub
    ''' <summary>
    ''' Wired to CheckedChanged despite its name. On checking, a cancelled folder dialog exits with
    ''' the item still checked and OKtoRun not called. On unchecking, UpdateResultsDirectory
    ''' recomputes the default directory and may prompt to save.
    ''' </summary>
    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
        If SuspendChangeHandler Then Exit Sub
        If SelectResultsDirectoryToolStripMenuItem.Checked Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
        End If
        UpdateResultsDirectory(False)
        OKtoRun()
    End Sub
    Private Sub NumberMonteCarloSimulations_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NumberMonteCarloSimulations.TextChanged
        OKtoRun()
    End Sub
    Private Sub OKtoRun()
        ' OK needs numeric text with a value of zero or more. For example, "100" passes, while
        ' "-5" and "abc" fail and disable the run item.
        Dim OK As Boolean = IsNumeric(NumberMonteCarloSimulations.Text)
        If OK Then OK = Val(NumberMonteCarloSimulations.Text) >= 0
        If Not OK Then
            ToolStripStatusLabel1.Text = "Set number of Monte-Carlo simulations."
        ElseIf Not OK Then
            ToolStripStatusLabel1.Text = "Set results directory."
        End If
        CreateResultWithUncertaintiesToolStripMenuItem.Enabled = OK
        If OK Then
            ' The status line says whether the run will use an override directory or the default
            ' one, and shows the path when one is known.
            If SelectResultsDirectoryToolStripMenuItem.Checked Then
                ToolStripStatusLabel1.Text = "Ready to run in override directory " & ResultsDirectory.Text
            ElseIf ResultsDirectory.Text = "" Then
                ToolStripStatusLabel1.Text = "Ready to run in default directory."
            Else
                ToolStripStatusLabel1.Text = "Ready to run in default directory " & ResultsDirectory.Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' When no override is checked, the directory is derived from the menu file. For example,
    ''' C:\Work\a.sumofparameters gives C:\Work\a_sumofparameters_Results. With no menu file,
    ''' SaveNow(False) prompts first; if there is still none, the trimmed text is kept. The return
    ''' value is True when any path text remains.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        Dim SuggestedDirectory As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim()
        If Not SelectResultsDirectoryToolStripMenuItem.Checked Then
            If MenuFile = "" Then SaveNow(False)
            If MenuFile <> "" Then SuggestedDirectory = System.IO.Path.GetDirectoryName(MenuFile) & "\" & System.IO.Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            If SuggestedDirectory = "" Then SuggestedDirectory = ResultsDirectory.Text.Trim()
            ResultsDirectory.Text = SuggestedDirectory
        End If
        If CreateDirectory Then
            'Create results directory if it does not exist
            If ResultsDirectory.Text <> "" Then
                If Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) Then
                    My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
                End If
            End If
        End If
        Return ResultsDirectory.Text <> ""
    End Function
    Private DLLPath As String = ""
    Private Sub CreateResultWithUncertaintiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateResultWithUncertaintiesToolStripMenuItem.Click
        ' Resolves the results directory and creates it if needed, and stops if no path results.
        If Not UpdateResultsDirectory(True) Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ToolStripStatusLabel1.Text = "Initializing XML database."
        ToolStripProgressBar1.Value = 0
        ' Disabling the form blocks edits during the run. DoEvents paints the status text first.
        Enabled = False
        Application.DoEvents()

        Try
            Dim MenuDocument As New System.Xml.XmlDocument
            ' Unlike the test handler, the menu document is passed to the driver without
            ' ExpandXMLMenu. Progress reports come back through UpdateToolStrip.
            CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuDocument, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Dim UpdateToolStripDelegate As CustomFormControls.ToolStripDelegate = New CustomFormControls.ToolStripDelegate(AddressOf UpdateToolStrip)

            Dim myFW As UncertaintyFrameworkDriver.FrameworkDriver = New UncertaintyFrameworkDriver.FrameworkDriver(UpdateToolStripDelegate, DLLPath, False, MenuFile)
            ' The base name of MenuFile is passed as the result name.
            myFW.CalculatePostProcessorResult(MenuDocument, System.IO.Path.GetFileNameWithoutExtension(MenuFile), "", 0, 0, -1)
        Finally
            Enabled = True
        End Try

    End Sub
    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        ' Maximum is set before Value, because a Value outside the bar's range throws
        ' ArgumentOutOfRangeException. DoEvents repaints while the run holds the UI thread.
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        Application.DoEvents()
        Focus()
    End Sub
End Class
