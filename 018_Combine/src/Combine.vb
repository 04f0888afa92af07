' Collects the measurement files to combine, an optional ideal measurement, and a results name and
' directory, then saves them as a menu file and passes the expanded menu to a calculation driver.
' Load builds both file lists, reads the command line to open a menu, and can run the calculation
' and close the form. Two flags, SuspendChangeHandler and SupressChangeHandler, are raised while a
' menu loads so that AllOKToRun, ChangeSize and RefreshScreen do nothing until the controls are
' settled. The flags are then cleared and the checks run explicitly. AllOKToRun decides whether
' Calculate is enabled, and CalculateCombine resolves the results folder, serializes and expands
' the menu, and hands it to FrameworkDriver.
Imports CustomFormControls
Imports Microsoft.VisualBasic.FileIO


Public Class Combine
    ''' <summary>
    ''' When this is non-empty and a menu file is known, UpdateResultsDirectory puts the results
    ''' folder under this path instead of beside the menu file.
    ''' </summary>
    Public OutsideSavePath As String
    Public CurrentNotification As String 'Current notificaiton displayed to user
    ''' <summary>
    ''' Read by AllOKToRun, ChangeSize and the results-directory toggle handler, which all return
    ''' early while it is True.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True 'Set to true to stop change handler from processing a change
    Private CurrentSaveDirectory As String = "" 'Current directory where menu/measurements/ideal/chopper/calibrations are saved
    Private MenuFile As String = "" 'Name of the file where menu is saved
    Dim flvPerturbedSParams As FLV_VariableDetailsList 'File list displaying perturbed data/variance/significance parameters
    Private myComplexNCols As Integer = 0
    ''' <summary>
    ''' Holds 41 slots, indices 0 to 40, and Load fills every one of them. The whole array is passed
    ''' to both file lists and to AllFilesExist.
    ''' </summary>
    Private FileExtensions(40) As String
    ''' <summary>
    ''' Gates only RefreshScreen. The code raises and clears it together with SuspendChangeHandler.
    ''' </summary>
    Private SupressChangeHandler As Boolean = True
    ''' <summary>
    ''' Set from OpenMenuReturnArchive when a menu opens and passed to every SaveMenu call. New
    ''' resets it to Nothing.
    ''' </summary>
    Private ArchiveDoc As System.Xml.XmlDocument = Nothing
    ''' <summary>
    ''' This array and the next one are handed to CreateXMLFragment whenever a file arrives with an
    ''' archive element.
    ''' </summary>
    Private myTempFileName(0) As String
    Private myTempFileElement(0) As System.Xml.XmlNode
    Dim flvIdeal As FLV_FixedDetailsList = Nothing 'File view list with just mean file

    Private Sub ExplorerStyleViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        ' Both file lists share this one delegate, so adding a file to either list ends in
        ' CallWhenNewFileAdded.
        Dim NewFileHandler As New MakeDelegate(AddressOf CallWhenNewFileAdded)
        HelpProvider1.HelpNamespace = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"

        FileExtensions(0) = ".meas"
        FileExtensions(1) = ".model"
        FileExtensions(2) = ".cascade"
        FileExtensions(3) = ".waveform"
        FileExtensions(4) = ".meas_archive"
        FileExtensions(5) = ".model_archive"
        FileExtensions(6) = ".cascade_archive"
        FileExtensions(7) = ".variables"
        FileExtensions(8) = ".complex"
        ' Each pass fills two slots. For example, f=1 writes .s1p and .w1p to indices 9 and 10,
        ' and f=16 writes .s16p and .w16p to 39 and 40, the last slot.
        For f As Integer = 1 To 16
            FileExtensions(9 + (f - 1) * 2) = ".s" & f.ToString & "p"
            FileExtensions(10 + (f - 1) * 2) = ".w" & f.ToString & "p"
        Next f
        Dim ExtensionsLikeFileNames() As String
        ExtensionsLikeFileNames = CType(FileExtensions.Clone, String())
        ExtensionsLikeFileNames(0) = ""
        ExtensionsLikeFileNames(1) = ""
        ExtensionsLikeFileNames(2) = ""
        ExtensionsLikeFileNames(4) = ""
        ExtensionsLikeFileNames(5) = ""
        ExtensionsLikeFileNames(6) = ""
        ' The ideal list carries the single fixed name "Ideal value" and rejects duplicates.
        ' ChangeSize shows it only while SubstitueIdealForMean is checked.
        flvIdeal = New FLV_FixedDetailsList(FileExtensions, True)
        flvIdeal.Width = Panel3.Width
        flvIdeal.CallbackDelegate = NewFileHandler
        flvIdeal.ToolTipText = "The ideal measurement that replaces the mean in the calculations"
        flvIdeal.Text = "The ideal measurement that replaces the mean in the calculations"
        flvIdeal.UpdateToolTipText = False
        flvIdeal.Name = "Ideal"
        flvIdeal.AllowDuplicates = False
        flvIdeal.Tag = "MenuItemNew"
        flvIdeal.AllowDrop = True
        Panel3.Controls.Add(flvIdeal)
        Dim TempList(0 To 0) As String
        TempList(0) = "Ideal value"
        flvIdeal.NameList = TempList


        flvPerturbedSParams = New FLV_VariableDetailsList(FileExtensions, Nothing, Nothing, True)
        flvPerturbedSParams.Width = Panel1.Width
        flvPerturbedSParams.CallbackDelegate = NewFileHandler
        flvPerturbedSParams.ToolTipText = "List of individual measurements to be combined"
        flvPerturbedSParams.Text = "File View of the individual measurements to be combined"
        flvPerturbedSParams.Name = "CombineSParams"
        flvPerturbedSParams.Tag = "MenuItemNew"
        flvPerturbedSParams.AllowDuplicates = False
        flvPerturbedSParams.SetUpList()
        flvPerturbedSParams.AllowDrop = True
        Panel1.Controls.Add(flvPerturbedSParams)

        ' Raised so that opening a menu and the setup below do not trigger validation or layout
        ' halfway through. They are cleared again before the explicit calls further down.
        SupressChangeHandler = True
        SuspendChangeHandler = True
        Dim RunAfterLoad As Boolean = False
        Dim MenuToRun As String = ""

        ' Any of -r, --run or /r asks for a batch run. Every other argument is joined back with
        ' spaces, so a path split by spaces is rebuilt. For example, "C:\My", "Menus\a.combine"
        ' and "-r" give "C:\My Menus\a.combine" plus a run.
        For Each Str As String In My.Application.CommandLineArgs
            Select Case Str
                Case "-r", "--run", "/r"
                    RunAfterLoad = True
                Case Else
                    MenuToRun &= Str & " "
            End Select
        Next

        MenuToRun = MenuToRun.Trim

        ' The rebuilt path is opened only if it exists, otherwise the form starts empty.
        If My.Computer.FileSystem.FileExists(MenuToRun) Then
            myOpenMenu(MenuToRun)
        End If
        SuspendChangeHandler = False
        SupressChangeHandler = False

        ' The handlers were skipped while the flags were up, so validation and layout are run once
        ' here.
        AllOKToRun()
        RefreshScreen()

        ' In batch mode, DoEvents lets the form paint, then the calculation runs and the form
        ' closes.
        If RunAfterLoad Then
            Application.DoEvents()
            CalculateCombine()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Each failed check overwrites the status text, so the last failing message is the one left on
    ''' screen. The combined result enables Calculate and turns the status red or black.
    ''' </summary>
    Private Sub AllOKToRun()
        If Not SuspendChangeHandler Then
            Dim bAllOKToRun As Boolean = flvPerturbedSParams.AllFilesExist(FileExtensions, True)

            If Not bAllOKToRun Then UpdateToolStrip("Some measurements to be combined do not exist.", 0, 100)
            ' A combination needs at least two measurements.
            If flvPerturbedSParams.Items.Count < 2 Then
                bAllOKToRun = False
                UpdateToolStrip("Not enough measurements to be combined.", 0, 100)
            End If
            If Not My.Computer.FileSystem.FileExists(MenuFile) Then
                bAllOKToRun = False
                UpdateToolStrip("Menufile does not exist.", 0, 100)
            End If
            If ResultsName.Text = "" Then
                bAllOKToRun = False
                UpdateToolStrip("Results name not set.", 0, 100)
            End If
            ' An ideal file is required only when it is to replace the mean.
            If SubstitueIdealForMean.Checked Then
                If flvIdeal.Items.Count < 1 Then
                    bAllOKToRun = False
                    UpdateToolStrip("Ideal measurement missing.", 0, 100)
                End If
            End If
            CalculateToolStripMenuItem.Enabled = bAllOKToRun
            ' UpdateToolStrip stores this text in CurrentNotification, but the lines below replace
            ' the visible label with the directory-specific text.
            If bAllOKToRun Then UpdateToolStrip("Ready. Click Run>Calculate to run problem.", 0, 100)
            If bAllOKToRun Then
                ToolStripStatusLabel1.ForeColor = Color.Black
                If SelectResultsDirectoryToolStripMenuItem.Checked Then
                    ToolStripStatusLabel1.Text = "Ready to run in override directory " & ResultsDirectory.Text
                Else
                    If ResultsDirectory.Text = "" Then
                        ToolStripStatusLabel1.Text = "Ready to run in default directory."
                    Else
                        ToolStripStatusLabel1.Text = "Ready to run in default directory " & ResultsDirectory.Text
                    End If

                End If
            Else
                ToolStripStatusLabel1.ForeColor = Color.Red
            End If
            ChangeSize()
        End If
    End Sub
    ''' <summary>
    ''' Called through the shared delegate when a file is added to either list. An existing file's
    ''' folder becomes the default for later dialogs, an archive element is recorded into the temp
    ''' arrays, and the run checks are repeated.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As System.Xml.XmlElement)
        If (FileName <> "") Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = IO.Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If Not ArchiveElement Is Nothing Then CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        AllOKToRun()
        Application.DoEvents()
    End Sub


    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub
    ''' <summary>
    ''' A dialog is shown when no menu file exists yet or Save As was chosen, otherwise the menu is
    ''' saved in place. Either way the filter index decides between a plain save and an archive
    ''' save. The overwrite prompt appears only for Save As.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Const DefaultExt As String = "combine"
        Const DefaultName = "Combine"

        Dim Msg As String
        If My.Computer.FileSystem.FileExists(MenuFile) = False Or SaveAs = True Then
            SaveFileDialog1.Title = "Save " & DefaultName & " menu."
            SaveFileDialog1.Filter = "Menu File|*." & DefaultExt & "|Archive File|*." & DefaultExt & "_archive"
            ' InStr returns 0 when "_archive" is absent, so a plain extension selects filter 1 and
            ' an archive extension selects filter 2.
            If InStr(IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = DefaultExt
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.DefaultExt = DefaultExt & "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If
            SaveFileDialog1.OverwritePrompt = SaveAs
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If MenuFile <> "" Then SaveFileDialog1.FileName = IO.Path.GetFileName(MenuFile)
            End If
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Dim TempStr As String = IO.Path.GetTempPath.ToLower
            ' The temp path is compared case-insensitively as a substring of the chosen file.
            ' Cancelling here returns before MenuFile is changed.
            If InStr(SaveFileDialog1.FileName.ToLower, TempStr) > 0 Then
                Msg = "You are trying to save to the temporary directory." & Chr(13) & Chr(10)
                Msg &= "The menu may have been created to allow you to browse an archive file." & Chr(13) & Chr(10)
                Msg &= "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & Chr(13) & Chr(10)
                Msg &= "Do you wish to continue with the menu save?"
                If MsgBox(Msg, CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), DefaultName) = MsgBoxResult.Cancel Then Exit Sub
            End If
            MenuFile = SaveFileDialog1.FileName
        Else
            If InStr(IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then SaveFileDialog1.FilterIndex = 1 Else SaveFileDialog1.FilterIndex = 2
            Dim TempStr As String = IO.Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, TempStr) > 0 Then
                Msg = "You are trying to save to the temporary directory." & Chr(13) & Chr(10)
                Msg &= "The menu may have been created to allow you to browse an archive file." & Chr(13) & Chr(10)
                Msg &= "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & Chr(13) & Chr(10)
                Msg &= "Do you wish to continue with the menu save?"
                If MsgBox(Msg, CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), DefaultName) = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If

        ' In the branch without a dialog, the filter index is set from the menu file extension,
        ' so an archive menu keeps saving as an archive.
        Select Case SaveFileDialog1.FilterIndex
            ' A plain menu is written straight to MenuFile.
            Case 1
                SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            ' An archive is built in memory, expanded with the True flag and written to MenuFile.
            ' It is then reopened so the form shows what was actually saved, with the change flags
            ' raised around the reload.
            Case 2, 3
                'Save as an archive
                Dim ArchiveMenuArchive As New Xml.XmlDocument
                SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", ArchiveMenuArchive, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                ExpandXMLMenu(ArchiveMenuArchive, True)
                ArchiveMenuArchive.Save(MenuFile)
                SuspendChangeHandler = True
                SupressChangeHandler = True
                myOpenMenu(MenuFile)
                SuspendChangeHandler = False
                SupressChangeHandler = False
        End Select

        ' The title and default folder are refreshed after either save branch.
        Me.Text = DefaultName
        If MenuFile <> "" Then
            Me.Text &= " - " & IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
        RefreshScreen()
        AllOKToRun()
    End Sub

    ''' <summary>
    ''' The filter offers both plain and archive menus, and Cancel leaves the form untouched.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open Combine menu."
        OpenFileDialog1.Filter = "Combine Menu|*.combine|Archive|*.combine_archive"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        myOpenMenu(OpenFileDialog1.FileName)

    End Sub


    Private Sub AddNewImages()
        flvPerturbedSParams.AddImages()
    End Sub

    ''' <summary>
    ''' The change flags are raised around OpenMenuReturnArchive because loading sets control values
    ''' that would otherwise fire the handlers. If the file is missing, MenuFile and the title are
    ''' kept, but images, layout and checks still run.
    ''' </summary>
    Public Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            SuspendChangeHandler = True
            SupressChangeHandler = True
            ArchiveDoc = OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem" _
                      , False, Nothing)
            SuspendChangeHandler = False
            SupressChangeHandler = False
            Me.Text = "Combine"
            If MenuFile <> "" Then
                Me.Text &= " - " & IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        AddNewImages()
        RefreshScreen()
        AllOKToRun()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resets the menu controls, forgets the menu file and archive, and removes the measurement
    ''' entries from the end of the list until it is empty.
    ''' </summary>
    Private Sub StartNewMenu1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        NewMenu(Me, MenuStrip1, True, "MenuItem")
        Me.Text = "Combine"
        MenuFile = ""
        Do While flvPerturbedSParams.Items.Count > 0
            flvPerturbedSParams.Items.RemoveAt(flvPerturbedSParams.Items.Count - 1)
        Loop
        ArchiveDoc = Nothing
        Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        ' Opens the help file from the program's startup folder at a fixed topic.
        Const CHMFileName As String = "PELSALIO Microwave Uncertainty Framework.chm"
        Dim ProgChmFile As String = Application.StartupPath & "\" & CHMFileName
        Help.ShowHelp(Me, ProgChmFile, HelpNavigator.TopicId, "31")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub
    ''' <summary>
    ''' Also used as the progress callback for the calculation driver. Maximum is set before Value
    ''' so a value above the old maximum is accepted. DoEvents keeps the window painting during long
    ''' runs.
    ''' </summary>
    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, _
      ByVal ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        CurrentNotification = ToolStripText
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        Application.DoEvents()
    End Sub


    Private Sub CalculateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalculateToolStripMenuItem.Click
        CalculateCombine()
    End Sub
    ''' <summary>
    ''' Stops with a message if no results folder can be resolved. Otherwise the menu is saved into
    ''' an in-memory document, expanded with the False flag, and passed to the driver together with
    ''' the progress delegate and the menu file name.
    ''' </summary>
    Public Sub CalculateCombine()
        If Not UpdateResultsDirectory(True) Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        UpdateToolStrip("Expand the XML menu.", 0, 100)
        Dim ExpandedMenu As New System.Xml.XmlDocument
        SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", ExpandedMenu, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        ExpandXMLMenu(ExpandedMenu, False)
        UpdateToolStrip("Run combine calculation.", 0, 100)
        Dim MyUpdateToolStrip As New ToolStripDelegate(AddressOf UpdateToolStrip)
        Dim FD As New UncertaintyFrameworkDriver.FrameworkDriver(MyUpdateToolStrip, "", False, MenuFile)
        FD.CalculateCombineResult(ExpandedMenu, -1)

    End Sub
    ''' <summary>
    ''' Unless the override item is checked, the folder is derived from the menu file. For example,
    ''' "C:\Data\run1.combine" gives "C:\Data\run1_combine_Results", and with OutsideSavePath
    ''' "D:\Out" it gives "D:\Out\run1_combine_Results". The result is written back to the text box,
    ''' and the function returns True when that text is non-empty.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        'True if telling the calculations to look at the results directory menu
        'If false, return the name of the results directory to use.
        Dim ReturnDirectory As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim
        If Not SelectResultsDirectoryToolStripMenuItem.Checked Then 'We are using the default directory or alternate directory
            ' The default location depends on the menu file, so an unsaved menu prompts a save
            ' first. If that save is cancelled, the text already in the box is used.
            If MenuFile = "" Then SaveNow(False)
            If MenuFile <> "" Then ReturnDirectory = IO.Path.GetDirectoryName(MenuFile) & "\" & IO.Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            If MenuFile <> "" And OutsideSavePath <> "" Then ReturnDirectory = OutsideSavePath & "\" & IO.Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            'Try alternate directory
            If ReturnDirectory = "" Then ReturnDirectory = ResultsDirectory.Text.Trim
            ResultsDirectory.Text = ReturnDirectory
        End If
        ' The folder is created only when the caller asks for it, as CalculateCombine does and the
        ' toggle handler does not.
        If CreateDirectory Then
            If ResultsDirectory.Text <> "" Then 'We are using a real directory and should create it if it is not there
                If My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) = False Then
                    My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
                End If
            End If
        End If

        Return (ResultsDirectory.Text <> "")

    End Function

    ''' <summary>
    ''' Runs on CheckedChanged. When the item is checked, the user picks a folder; on Cancel the
    ''' item stays checked and the text is unchanged. When it is unchecked, the default folder is
    ''' recomputed.
    ''' </summary>
    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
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
    ''' Typing in either the directory box or the name box repeats the run checks.
    ''' </summary>
    Private Sub ResultsDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsDirectory.TextChanged, ResultsName.TextChanged
        AllOKToRun()
    End Sub

    ''' <summary>
    ''' Resets the option text colours to black and redoes the layout. It does nothing while
    ''' SupressChangeHandler is raised.
    ''' </summary>
    Public Sub RefreshScreen()
        If SupressChangeHandler Then Exit Sub

        FormMeanOfPowers.ForeColor = Color.Black
        UncertInMean.ForeColor = Color.Black
        UncertInFirst.ForeColor = Color.Black

        ChangeSize()
        Application.DoEvents()
    End Sub


    Private Sub ReportMean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncertInMean.CheckedChanged, FormMeanOfPowers.CheckedChanged
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Layout depends on the form size and on whether the ideal panel is shown, so both events lead
    ''' here.
    ''' </summary>
    Private Sub Combine_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged, SubstitueIdealForMean.CheckedChanged
        ChangeSize()
    End Sub
    ''' <summary>
    ''' Worked example for a form 628 pixels high: GroupBox2 is 628+50-317 = 361 pixels high without
    ''' the ideal panel. With the panel it is 301, and Panel3 sits at Y = 505 in the 60 pixels freed
    ''' below it.
    ''' </summary>
    Private Sub ChangeSize()
        If SuspendChangeHandler Then Exit Sub
        If SubstitueIdealForMean.Checked Then
            GroupBox2.Width = Me.Width - 27
            GroupBox2.Height = Me.Height + 50 - 317 - 60
            Dim temppoint As Point
            temppoint.X = 9
            temppoint.Y = 505 + Me.Height - 628
            Panel3.Location = temppoint
            Panel3.Width = Me.Width - 31
            flvIdeal.Visible = True
            Panel3.Visible = True
        Else
            GroupBox2.Width = Me.Width - 27
            GroupBox2.Height = Me.Height + 50 - 317
            flvIdeal.Visible = False
            Panel3.Visible = False
        End If
    End Sub
End Class
