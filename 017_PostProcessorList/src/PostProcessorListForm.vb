' Lets a user build, save and reopen a list of processor menu files, then run every listed file in
' order. Files are dropped into a file-list control created at load, and its callback records the
' folder and any archive fragment. SaveNow and myOpenMenu move the form's menu strip to and from
' plain or archive files, keeping MenuFile, ArchiveDoc and the title in step. RunAllProcessors
' walks the list and picks a processor form by each file's extension; nested lists recurse through
' a new instance of this form.
Imports CustomFormControls.MenuModule


Public Class PostProcessorListForm

    Private flvPost As CustomFormControls.FLV_VariableDetailsList
    ''' <summary>
    ''' Set True while a menu file is loaded into MenuStrip1 and False afterwards; it starts True,
    ''' so it stays set until the first open.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True
    ''' <summary>
    ''' Folder last used for saving, opening or dropping; it seeds the file dialogs and
    ''' FolderBrowserDialog1.
    ''' </summary>
    Private CurrentSaveDirectory As String = ""
    ''' <summary>
    ''' Path of the menu currently shown; empty for a new, unsaved menu, which makes the next Save
    ''' behave as Save As.
    ''' </summary>
    Private MenuFile As String = ""
    ''' <summary>
    ''' These two one-slot arrays are passed together to CreateXMLFragment each time a dropped file
    ''' arrives with an archive element.
    ''' </summary>
    Private myTempFileName(0) As String
    Private myTempFileElement(0) As Xml.XmlNode
    Private DLLPath As String = Nothing
    ''' <summary>
    ''' Archive document returned when a menu is opened, passed back into SaveMenu so archive
    ''' content survives a save; New clears it.
    ''' </summary>
    Private ArchiveDoc As Xml.XmlDocument = Nothing

    Private Sub PostProcessorListForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DLLPath = System.Windows.Forms.Application.StartupPath & "\UserDLL.dll"

        ' The help file is expected in the application's startup folder; the Help menu opens the
        ' same file at a fixed topic.
        HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"

        Dim myHandlerDelegate As New CustomFormControls.MakeDelegate(AddressOf CallWhenNewFileAdded)

        ' These extensions match the cases handled in RunAllProcessors, so only file types the
        ' runner can dispatch are accepted.
        flvPost = New CustomFormControls.FLV_VariableDetailsList(New String() {".post", ".post_archive", ".combine", ".combine_archive", ".vnauncert", ".vnauncert_archive", ".postlist", ".postlist_archive", ".pnagrabber"}, Nothing, Nothing, True)
        flvPost.Width = SplitContainer1.Panel1.Width
        ' Routes each file added to the list into CallWhenNewFileAdded.
        flvPost.CallbackDelegate = myHandlerDelegate
        flvPost.ToolTipText = "Drag and drop post processors and combine processors into this menu"
        flvPost.Text = "File View of the post processors"
        flvPost.Name = "PostProcessors"
        flvPost.Tag = "MenuItemNew"
        ' A file already in the list is not added a second time.
        flvPost.AllowDuplicates = False
        flvPost.SetUpList()
        SplitContainer1.Panel1.Controls.Add(flvPost)
        ToolStripStatusLabel1.Text = ""
    End Sub

    ''' <summary>
    ''' Runs for each file added to the list, so the next save or open dialog starts in that file's
    ''' folder. FileName may be empty, and then only the archive element is handled.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As Xml.XmlElement)
        If Not FileName = "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If Not ArchiveElement Is Nothing Then
            CustomFormControls.CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If
        ' Lets pending window messages run so the list repaints before control returns to the
        ' caller.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Call SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Call SaveNow(True)
    End Sub

    ''' <summary>
    ''' Shows a dialog when SaveAs is set or MenuFile is not an existing file, otherwise saves
    ''' straight to MenuFile. Filter index 1 writes a plain menu; index 2 writes an archive.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim MenuExt As String = "postlist"
        Dim DialogTitle As String = "Post-Processor List"
        ' Both operands are evaluated; a new menu has MenuFile empty, which fails FileExists and
        ' so forces the dialog.
        If Not My.Computer.FileSystem.FileExists(MenuFile) Or SaveAs Then
            SaveFileDialog1.Title = "Save " & DialogTitle & " menu."
            SaveFileDialog1.Filter = "Menu File|*." & MenuExt & "|Archive File|*." & MenuExt & "_archive"
            ' The dialog's default type follows the current file. ".postlist_archive" contains
            ' "_archive", so InStr returns a positive position and index 2 is chosen; an empty
            ' MenuFile gives an empty extension, InStr returns 0, and index 1 is chosen.
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = MenuExt
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.DefaultExt = MenuExt & "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If
            ' An overwrite prompt is shown whenever a file name is chosen in the dialog.
            SaveFileDialog1.OverwritePrompt = True
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If Not MenuFile = "" Then SaveFileDialog1.FileName = System.IO.Path.GetFileName(MenuFile)
            End If
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                ' The lower-cased substring test also finds the temp folder when it is written in
                ' a different letter case.
                Dim tempPath As String = System.IO.Path.GetTempPath.ToLower
                If InStr(SaveFileDialog1.FileName.ToLower, tempPath) > 0 Then
                    If MsgBox("You are trying to save to the temporary directory." & vbCrLf & _
                              "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                              "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                              "Do you wish to continue with the menu save?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), DialogTitle) = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If
                ' MenuFile changes only after the dialog and the temp-folder check both pass, so a
                ' cancel keeps the previous file.
                MenuFile = SaveFileDialog1.FileName
            End If
        Else
            If InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
            ' The same temp-folder warning runs for a direct Save, because an archive opened for
            ' browsing may sit there.
            Dim tempPath As String = System.IO.Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, tempPath) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & _
                          "The menu may have been created to allow you to browse an archive file." & vbCrLf & _
                          "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & _
                          "Do you wish to continue with the menu save?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), DialogTitle) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If
        ' On a direct Save FilterIndex is set from the menu file's extension, so an archive stays
        ' an archive.
        Select Case SaveFileDialog1.FilterIndex
            Case 1
                ' Writes the menu straight to MenuFile, passing ArchiveDoc so archive data from
                ' the opened file is kept.
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 2, 3
                Dim doc As New Xml.XmlDocument
                ' Builds the menu into doc instead of a file, with MenuFile passed last.
                ' ExpandXMLMenu then expands doc before it is written, and reopening the result
                ' reloads the menu strip and ArchiveDoc from the saved archive.
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", doc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                CustomFormControls.MenuModule.ExpandXMLMenu(doc, True)
                doc.Save(MenuFile)
                Call myOpenMenu(MenuFile)
        End Select
        ' File is saved so set Text and reset directory.
        Me.Text = DialogTitle
        If Not MenuFile = "" Then
            Me.Text &= " - " & System.IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open Post-Processor List Menu"
        ' Only plain and archive list menus open here; other processor types come in through drag
        ' and drop on the list.
        OpenFileDialog1.Filter = "Post-Processor List Menu|*.postlist|Archive|*.postlist_archive"
        ' Clearing the name keeps a previous choice from being offered again.
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Call myOpenMenu(OpenFileDialog1.FileName)
        End If
    End Sub
    Private Sub AddNewImages()
        flvPost.AddImages()
    End Sub
    ''' <summary>
    ''' Private, but RunAllProcessors calls it on other instances of this form for nested lists. A
    ''' missing file changes nothing except the list images refresh.
    ''' </summary>
    Private Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            SuspendChangeHandler = True
            ' The flag is held True only during this load.
            ArchiveDoc = CustomFormControls.MenuModule.OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Me.Text = "Post-Processor List"
            If Not MenuFile = "" Then
                Me.Text &= " - " & System.IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        AddNewImages()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' Passes the same tag set on flvPost at load, then clears MenuFile and ArchiveDoc, so the
        ' next Save asks for a file name and no old archive data is written.
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItemNew")
        Me.Text = "Post-Processor List"
        MenuFile = ""
        ArchiveDoc = Nothing
        AddNewImages()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        Dim helpFileName As String = System.Windows.Forms.Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, helpFileName, HelpNavigator.TopicId, "71")
    End Sub
    Private Sub RunAllPostProcessorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunAllPostProcessorsToolStripMenuItem.Click
        Call RunAllProcessors()
    End Sub
    ''' <summary>
    ''' Runs each listed file in list order on the UI thread, and each processor finishes before the
    ''' next starts. A missing file or an unknown extension shows a message and the loop goes on.
    ''' </summary>
    Public Sub RunAllProcessors()
        If flvPost.Items.Count > 0 Then
            ' The bar has one more step than there are items. With 3 items, Maximum is 4, Value
            ' moves 1, 2, 3 as each item starts, and is set to 4 at the end.
            ToolStripProgressBar1.Maximum = flvPost.Items.Count + 1
            ToolStripProgressBar1.Minimum = 0
            ToolStripStatusLabel1.Text = "Running Processors"
            Dim i As Integer
            Dim thisMenuFilepath As String
            For i = 0 To flvPost.Items.Count - 1
                ' The second column of each row holds the file's full path.
                thisMenuFilepath = flvPost.Items(i).SubItems(1).Text
                ToolStripProgressBar1.Value = i + 1
                ToolStripStatusLabel1.Text = "Running Processor " & System.IO.Path.GetFileNameWithoutExtension(thisMenuFilepath)
                If System.IO.File.Exists(thisMenuFilepath) Then
                    Select Case System.IO.Path.GetExtension(thisMenuFilepath).ToLower
                        Case ".post", ".post_archive"
                            Dim thisPostProcessor As New PostProcessor.PostProcessor
                            ' Each processor form is shown before its menu is loaded and its run
                            ' method called.
                            thisPostProcessor.Show()
                            thisPostProcessor.myOpenMenu(thisMenuFilepath)
                            thisPostProcessor.RunCalculation()
                            If CloseProcessorsAfterRunningToolStripMenuItem.Checked Then thisPostProcessor.Close()
                        Case ".combine", ".combine_archive"
                            Dim thisCombine As New Combine.Combine
                            thisCombine.Show()
                            thisCombine.myOpenMenu(thisMenuFilepath)
                            thisCombine.CalculateCombine()
                            If CloseProcessorsAfterRunningToolStripMenuItem.Checked Then thisCombine.Close()
                        Case ".vnauncert", ".vnauncert_archive"
                            Dim thisVNA As New VNAUncertainty.VNAUncertainty
                            thisVNA.Show()
                            thisVNA.myOpenMenu(thisMenuFilepath)
                            thisVNA.RunCalibration(0)
                            If CloseProcessorsAfterRunningToolStripMenuItem.Checked Then thisVNA.Close()
                        Case ".postlist", ".postlist_archive"
                            ' A nested list gets its own form and recurses. Its own close option,
                            ' not this form's, decides whether its children are closed.
                            Dim thisList As New PostProcessorListForm
                            thisList.Show()
                            thisList.myOpenMenu(thisMenuFilepath)
                            thisList.RunAllProcessors()
                            If CloseProcessorsAfterRunningToolStripMenuItem.Checked Then thisList.Close()
                        Case ".pnagrabber"
                            Dim thisPNA As New PNAGrabber.PNAGrabber
                            thisPNA.Show()
                            thisPNA.myOpenMenu(thisMenuFilepath)
                            thisPNA.MeasureEverything()
                            If CloseProcessorsAfterRunningToolStripMenuItem.Checked Then thisPNA.Close()
                        Case Else
                            MsgBox("Unrecognized extention for file " & thisMenuFilepath, MsgBoxStyle.Exclamation, "Post Processor List")
                    End Select
                Else
                    MsgBox("File " & thisMenuFilepath & " does not exist!", MsgBoxStyle.Exclamation, "Post Processor List")
                End If
            Next
            ToolStripProgressBar1.Value = flvPost.Items.Count + 1
            ToolStripStatusLabel1.Text = "Done."
        Else
            MsgBox("No postprocessors to run!", MsgBoxStyle.Exclamation, "PostList Error")
            ToolStripStatusLabel1.Text = "No postprocessors to run!"
        End If
    End Sub

    ''' <summary>
    ''' Clears the menu for callers that build a list in code, putting Comments into the description
    ''' box. Unlike New, it uses the "MenuItem" tag and leaves ArchiveDoc as is.
    ''' </summary>
    Public Sub StartNewMenu(Optional ByVal Comments As String = "")
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItem")
        Me.Text = "Post-Processor List"
        MenuFile = ""
        DescriptionTextBox.Text = Comments
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves to the given path with no dialog, no temp-folder check and no archive document. Only
    ''' the title and CurrentSaveDirectory are updated afterwards.
    ''' </summary>
    Public Sub SaveMenuHere(ByVal FileName As String)
        MenuFile = FileName
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
        Me.Text = "Post-Processor List"
        If Not MenuFile = "" Then
            Me.Text &= " - " & System.IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Adds one file to the list from code, then refreshes the list images as a drop would.
    ''' </summary>
    Public Sub StuffMainFile(ByVal MainFileName As String)
        flvPost.AddToList(MainFileName, -1, False)
        AddNewImages()
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
