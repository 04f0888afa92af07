' The form keeps a list of .parameter files in a custom list control and saves or restores its
' whole state as a menu file through CustomFormControls.MenuModule. A menu is opened from the
' command line or the Open command. Files enter the list through the add-file and add-directory
' commands, the file-system watcher, and Button1, which first writes the form's entry fields to a
' new .parameter file. CurrentSaveDirectory is shared state: opens, saves and the list's
' CallWhenNewFileAdded callback update it, and every file dialog starts there when it exists. Save
' as can instead export the list rows as CSV.
Imports System.Xml
Imports System.ComponentModel

Public Class ParameterViewer
    ''' <summary>
    ''' Starts True and is cleared only at the end of Load; myOpenMenu raises it again around its
    ''' OpenMenu call, so it is True while form state is being filled in from code.
    ''' </summary>
    Dim SuspendChangeHandler As Boolean = True
    ''' <summary>
    ''' Empty until a file is opened, saved or added; dialogs use it only when DirectoryExists is
    ''' true, so an empty or stale value leaves their starting folder unchanged.
    ''' </summary>
    Dim CurrentSaveDirectory As String = ""
    ''' <summary>
    ''' Empty means the menu has no file yet, which makes Save fall back to a dialog;
    ''' OriginalMenuFile is set with it on open and not changed by saving.
    ''' </summary>
    Dim MenuFile As String = ""
    Dim OriginalMenuFile As String = ""
    Dim flvHorizFiles As CustomFormControls.FLV_VariableDetailsList_Parameter
    Dim mivChecked As CustomFormControls.MenuItemView
    Dim Mechanisms() As CustomFormControls.MechanismSuppport
    ''' <summary>
    ''' True until the user accepts an incomplete form once in AllOKToSave.
    ''' </summary>
    Dim myAskIfNotComplete As Boolean = True
    ''' <summary>
    ''' The list control is built here and placed in GroupBox10 before any menu is opened, because
    ''' myOpenMenu calls AddImages on it.
    ''' </summary>
    Private Sub ExplorerStyleViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CallbackDelegate As CustomFormControls.MakeDelegate = AddressOf CallWhenNewFileAdded
        HelpProvider1.HelpNamespace = Application.StartupPath & "\" & "PELSALIO Microwave Uncertainty Framework.chm"
        Dim ExtList(0) As String
        ExtList(0) = ".parameter"
        flvHorizFiles = New CustomFormControls.FLV_VariableDetailsList_Parameter(ExtList)
        flvHorizFiles.Width = GroupBox10.Width
        flvHorizFiles.CallbackDelegate = CallbackDelegate
        flvHorizFiles.ToolTipText = "List of the mechanisms in the selected directory. Double click to edit."
        flvHorizFiles.Text = "List of the mechanisms in the selected directory"
        flvHorizFiles.UpdateToolTipText = True
        flvHorizFiles.Name = "ParameterList"
        ' Same tag as the one passed to NewMenu; Button1 blanks it only for the length of its
        ' SaveMenu call and then restores it.
        flvHorizFiles.Tag = "MenuItemNew"
        flvHorizFiles.AllowDuplicates = False
        GroupBox10.Controls.Add(flvHorizFiles)
        Dim FileName As String = ""
        ' Arguments are rejoined with single spaces so an unquoted path that was split at its
        ' spaces is rebuilt, e.g. "C:\My" and "menu.parameterviewer" give "C:\My
        ' menu.parameterviewer". With no arguments FileName stays empty, FileExists is false and
        ' nothing opens.
        For Each CommandLineBit As String In My.Application.CommandLineArgs()
            If FileName <> "" Then FileName = FileName & " "
            FileName = FileName & CommandLineBit
        Next
        If My.Computer.FileSystem.FileExists(FileName) Then
            myOpenMenu(FileName)
        End If
        ' Cleared only after any menu from the command line has been loaded.
        SuspendChangeHandler = False
    End Sub

    ''' <summary>
    ''' Reached through the list's MakeDelegate callback; with an empty or missing FileName only
    ''' DoEvents runs.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(Optional ByVal FileName As String = "", Optional ByVal ArchiveElement As System.Xml.XmlElement = Nothing)
        If My.Computer.FileSystem.FileExists(FileName) Then
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(FileName)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
        ' Lets pending window messages, such as repaints, run between files added in a loop.
        System.Windows.Forms.Application.DoEvents()
    End Sub
#Region "Menu processing"
    Private Function AllOKToSave() As Boolean
        ' VB's Or does not short-circuit, so AllFilesExist is still called after the question has
        ' been switched off.
        AllOKToSave = flvHorizFiles.AllFilesExist(Nothing, False) Or Not myAskIfNotComplete
        ' Once the user accepts an incomplete form, the question is not asked again for the rest
        ' of the session, and saves go ahead without it.
        If Not AllOKToSave And myAskIfNotComplete Then
            ' Cancel returns False and leaves myAskIfNotComplete True, so the next save asks
            ' again.
            AllOKToSave = MsgBox("Data on form incomplete. Continue?", vbInformation + vbOKCancel, Text) = vbOK
            If AllOKToSave Then myAskIfNotComplete = False
        End If
    End Function
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If AllOKToSave() Then
            ' The dialog appears only when MenuFile does not name an existing file, as after New
            ' or if the file was deleted. An existing file is then overwritten without asking.
            If Not My.Computer.FileSystem.FileExists(MenuFile) Then
                Me.SaveFileDialog1.Title = "Save menu."
                Me.SaveFileDialog1.Filter = "Parameter Viewer Menu Files|*.parameterviewer|All files|*.*"
                Me.SaveFileDialog1.OverwritePrompt = False
                If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                    SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                End If
                If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                MenuFile = SaveFileDialog1.FileName
            End If
            ' The "MenuItem" tag and the application version are passed to SaveMenu; Save as and
            ' Button1 pass the same.
            CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
            Text = "Parameter Viewer"
            If MenuFile <> "" Then
                Text = Text & " - " & IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike Save, this always shows the dialog and prompts before overwriting.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        If AllOKToSave() Then
            Me.SaveFileDialog1.Title = "Save menu."
            Me.SaveFileDialog1.Filter = "Parameter Viewer Menu File|*.parameterviewer|Summary in Excel format|*.csv|All files|*.*"
            Me.SaveFileDialog1.OverwritePrompt = True
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
            End If
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' FilterIndex is 1-based, so 2 is the CSV entry; choosing "All files" (3) with a .csv
            ' name still writes a menu file.
            If SaveFileDialog1.FilterIndex <> 2 Then
                MenuFile = SaveFileDialog1.FileName
                CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
                Text = "Parameter Viewer"
                If MenuFile <> "" Then
                    Text = Text & " - " & IO.Path.GetFileName(MenuFile)
                    CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
                    Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
                End If
            Else
                ' The CSV branch changes neither MenuFile nor the title, so a later Save still
                ' targets the menu file.
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
                Dim SW As New System.IO.StreamWriter(SaveFileDialog1.FileName)
                ' Each preamble line is padded with 16 commas to reach the 17 columns of the
                ' header row.
                SW.WriteLine("PELSALIO Microwave Uncertainty Framework: Parameter Viewer,,,,,,,,,,,,,,,,")
                SW.WriteLine("File name: " & SaveFileDialog1.FileName & ",,,,,,,,,,,,,,,,")
                SW.WriteLine("Name,Location,Mean value,Dist limits,Dist type,Deg. of freedom,Random,Optimize,Description,Numeric mean,Units,Conversion factor,Numeric distribution limit,Mechanism name,Upper Gaussian limit,Lower Gaussian limit,OverrideUniqueName")
                SW.WriteLine("")
                ' An empty list gives a file with the preamble and one message line.
                If Me.flvHorizFiles.Items.Count > 0 Then
                    For I As Integer = 0 To Me.flvHorizFiles.Items.Count - 1
                        Dim TextStr As String = ""
                        ' Columns 0 to 15 each take a trailing comma and column 16 ends the row.
                        ' That gives 17 fields and 16 commas per line, matching the header.
                        For J As Integer = 0 To 15
                            ' SubItems(16) is read directly, so each row must carry at least 17
                            ' subitems.
                            TextStr &= Me.flvHorizFiles.Items.Item(I).SubItems(J).Text & ","
                        Next
                        TextStr &= Me.flvHorizFiles.Items.Item(I).SubItems(16).Text
                        SW.WriteLine(TextStr)
                    Next
                Else
                    SW.WriteLine("No parameters in list!")
                End If
                ' Closing flushes the writer; nothing after the dialog closes the file if a write
                ' throws.
                SW.Close()
            End If
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Me.OpenFileDialog1.Title = "Open menu."
        Me.OpenFileDialog1.Filter = "Parameter Viewer|*.parameterviewer|All files|*.*"
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Multiselect = False
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        myOpenMenu(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' A missing file loads nothing and keeps MenuFile, but AddImages and DoEvents still run.
    ''' </summary>
    Private Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            OriginalMenuFile = MenuFile
            ' The flag is raised only around OpenMenu so that code filling the controls runs with
            ' it set.
            SuspendChangeHandler = True
            CustomFormControls.MenuModule.OpenMenu(Me, Me.MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Text = "Parameter Viewer"
            If MenuFile <> "" Then
                Text = Text & " - " & IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
                Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        ' Called after loading so the rows restored by OpenMenu get their images.
        Me.flvHorizFiles.AddImages()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' Resets the controls via the "MenuItemNew" tag; CurrentSaveDirectory and OriginalMenuFile
        ' are kept.
        CustomFormControls.MenuModule.NewMenu(Me, Me.MenuStrip1, True, "MenuItemNew")
        Text = "Parameter Viewer"
        ' Blanking MenuFile makes the next Save ask for a path.
        MenuFile = ""
        Me.flvHorizFiles.AddImages()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim HelpFileName As String = Application.StartupPath & "\" & "PELSALIO Microwave Uncertainty Framework.chm"
        ' Opens the same .chm that Load assigns to HelpProvider1, at a fixed topic id.
        Help.ShowHelp(Me, HelpFileName, HelpNavigator.TopicId, "46")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub
#End Region
    Private Sub AddFilesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFilesToolStripMenuItem.Click
        Me.OpenFileDialog1.Title = "Select parameters for list"
        Me.OpenFileDialog1.Filter = "Parameter|*.parameter"
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Multiselect = True
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileNames.Count > 0 Then
            For Each FileName As String In OpenFileDialog1.FileNames
                ' New entries pass -1, whereas the watcher passes the index of the row it removed.
                flvHorizFiles.AddToList(FileName, -1)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Public entry so other code can add one file without a dialog.
    ''' </summary>
    Public Sub AddFileToParameterViewer(ByVal FileName As String)
        flvHorizFiles.AddToList(FileName, -1)
    End Sub
    Private Sub AddDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDirectoryToolStripMenuItem.Click
        AddDirectory(False)
    End Sub

    Private Sub AddDirectoryAndAllSubdirectoriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDirectoryAndAllSubdirectoriesToolStripMenuItem.Click
        AddDirectory(True)
    End Sub
    Private Sub AddDirectory(ByVal IncludeSubdirectories As Boolean)
        ' The browser starts at SelectedPath, which open, Save as and the add callback set to the
        ' last used directory.
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        Me.FolderBrowserDialog1.Description = "Select directory containing parameters to add to list"
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim Filenames As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        If IncludeSubdirectories Then
            ' Only files matching "*.parameter" are collected; an empty result adds nothing.
            Filenames = My.Computer.FileSystem.GetFiles(FolderBrowserDialog1.SelectedPath, FileIO.SearchOption.SearchAllSubDirectories, "*.parameter")
        Else
            Filenames = My.Computer.FileSystem.GetFiles(FolderBrowserDialog1.SelectedPath, FileIO.SearchOption.SearchTopLevelOnly, "*.parameter")
        End If
        If Filenames.Count > 0 Then
            For Each FileName As String In Filenames
                flvHorizFiles.AddToList(FileName, -1)
            Next
        End If
    End Sub
    Private Sub ClearListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearListToolStripMenuItem.Click
        ' Clears only the list; the menu file and the other fields are untouched.
        flvHorizFiles.ClearItems()
    End Sub

    Private Sub FileSystemWatcher1_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        Dim FullPath As String = e.FullPath
        If flvHorizFiles.Items.Count > 0 Then
            For I As Integer = 0 To flvHorizFiles.Items.Count - 1
                ' A row matches when its Location column, SubItems(1), equals the changed path
                ' ignoring case. The watcher reports LastWrite changes to .parameter files
                ' anywhere under c:\ (under the user's folder where there is no c:\).
                If flvHorizFiles.Items.Item(I).SubItems(1).Text.ToLower = FullPath.ToLower Then
                    flvHorizFiles.Items.Item(I).Remove()
                    If My.Computer.FileSystem.FileExists(FullPath) Then
                        flvHorizFiles.AddToList(FullPath, I)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The entry boxes are copied into the named controls that SaveMenu stores, so the
        ' parameter file holds what was typed.
        DescriptiveName.Text = TextBox1.Text
        MechanismValue.Text = TextBox2.Text
        ' The index is copied by position, so both lists must keep the same order. Units holds the
        ' same 15 entries as ComboBox1.
        Units.SelectedIndex = ComboBox1.SelectedIndex
        DistributionLimits.Text = TextBox3.Text
        DistributionType.SelectedIndex = ComboBox2.SelectedIndex
        MakeMeRandom.Checked = CheckBox1.Checked
        AllowCalAlgToVary.Checked = CheckBox2.Checked
        Me.SaveFileDialog1.Title = "Save parameter menu."
        Me.SaveFileDialog1.Filter = "Parameter Menu Files|*.parameter"
        ' The suggested file name is the descriptive name.
        Me.SaveFileDialog1.FileName = DescriptiveName.Text
        Me.SaveFileDialog1.OverwritePrompt = True
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
            SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' With OverrideUniqueName checked the mechanism name is the descriptive name, otherwise
        ' the full saved path, e.g. "C:\Data\Loss.parameter".
        If OverrideUniqueName.Checked Then
            MechanismName.Text = DescriptiveName.Text
        Else
            MechanismName.Text = SaveFileDialog1.FileName
        End If
        ' The title and the list Tag are changed only for the SaveMenu call and restored after it,
        ' so SaveMenu sees "Parameter" and an empty Tag while the viewer keeps its own.
        Dim OriginalText As String = Me.Text
        Text = "Parameter"
        flvHorizFiles.Tag = ""
        CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, SaveFileDialog1.FileName, "MenuItem", Nothing, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
        Text = OriginalText
        flvHorizFiles.Tag = "MenuItemNew"
        ' The new file is then added to the list and opened with the program the shell associates
        ' with .parameter files.
        CurrentSaveDirectory = System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
        flvHorizFiles.AddToList(SaveFileDialog1.FileName, -1)
        Process.Start(SaveFileDialog1.FileName)
    End Sub
End Class
