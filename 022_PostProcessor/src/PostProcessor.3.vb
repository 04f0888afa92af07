' Loads, opens, saves and resets a post-processor menu whose settings live in the items of
' MenuStrip1. On load it builds two drag-and-drop file lists, fills the model group choices and
' reads the command line, so it can open a menu and, if asked, run the calculation and close.
' Opening a menu reloads the menu strip, copies it into a temporary XML document and builds
' MyModel1 from it and the user DLL; that model decides which pull-downs and text input are shown
' and which extensions the lists accept. Saving writes either a plain menu file or an archive,
' chosen by the save dialog's filter index. SuspendChangeHandler is held true while a menu loads,
' so the combo box handlers do not clear fields during the load.
Imports System.Xml
Imports System.Collections
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

Imports CustomFormControls
Partial Public Class PostProcessor
    Inherits System.Windows.Forms.Form

    Private Sub ExplorerStyleViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        HelpProvider1.HelpNamespace = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"

        ' myOpenMenu passes this path to the model builder, so it must be set before any menu is
        ' opened further down in this handler.
        DLLPath = Application.StartupPath + "\UserDLL.dll"

        MatLabInstructions = "To set up a MatLab post processor, select a type and then proceed down this list of pull-down items." + vbCrLf + _
                 "Be sure that you have MatLab version " + ToolStripTextBox2.Text + " installed." + vbCrLf + _
                 "You can have as multiple MatLab versions installed at once." + vbCrLf + _
                 "The last pull-down item will take you to the help file for this proceedure."

        ' Both file lists share this one callback, so adding a file to either list updates the
        ' save directory and rechecks frequencies the same way.
        Dim myTempAddFileRoutine As New CustomFormControls.MakeDelegate(AddressOf CallWhenNewFileAdded)

        ' Slots 0 to 10 hold fixed extensions and the loop fills the remaining 32, so all 43 slots
        ' (0 to 42) are used.
        Dim myExtensions(42) As String
        Dim ParameterIndex As Integer
        myExtensions(0) = ".parameter"
        myExtensions(1) = ".meas"
        myExtensions(2) = ".model"
        myExtensions(3) = ".cascade"
        myExtensions(4) = ".sumofparameters"
        myExtensions(5) = ".waveform"
        myExtensions(6) = ".csv"
        myExtensions(7) = ".complex"
        myExtensions(8) = ".raw"
        myExtensions(9) = ".nrm"
        myExtensions(10) = ".variables"

        ' Each index fills two adjacent slots: index 1 gives slot 11 ".s1p" and slot 12 ".w1p",
        ' and index 16 gives slot 41 ".s16p" and slot 42 ".w16p".
        For ParameterIndex = 1 To 16
            myExtensions(10 + 2 * ParameterIndex - 1) = ".s" + ParameterIndex.ToString + "p"
            myExtensions(11 + 2 * ParameterIndex - 1) = ".w" + ParameterIndex.ToString + "p"
        Next

        flvHorizFiles = New CustomFormControls.FLV_FixedDetailsList(myExtensions, False)
        flvHorizFiles.Width = Panel4.Width
        flvHorizFiles.CallbackDelegate = myTempAddFileRoutine
        flvHorizFiles.ToolTipText = "Drag and drop input parameters into this menu"
        flvHorizFiles.Text = "List of the input parameters used in the Post Processor"
        flvHorizFiles.UpdateToolTipText = True
        flvHorizFiles.Name = "PostProcessorMechanisms"
        flvHorizFiles.Tag = "MenuItemNew"
        Panel4.Controls.Add(flvHorizFiles)


        ' SetUpList is called before the list is added to its panel.
        flvMultipleMeasurements = New CustomFormControls.FLV_VariableDetailsList(myExtensions, Nothing, Nothing, True)
        flvMultipleMeasurements.Width = MultipleMeasurements.Width
        flvMultipleMeasurements.CallbackDelegate = myTempAddFileRoutine
        flvMultipleMeasurements.ToolTipText = "Drag and drop multiple inputs into this expandable list"
        flvMultipleMeasurements.Text = "Expandable list of the multiple inputs to be processed by the Post Processor"
        flvMultipleMeasurements.UpdateToolTipText = False
        flvMultipleMeasurements.Name = "MultipleMeasurementsList"
        flvMultipleMeasurements.Tag = "MenuItemNew"
        flvMultipleMeasurements.SetUpList()
        MultipleMeasurements.Controls.Add(flvMultipleMeasurements)

        ' The lists are cleared so that only the items added here are offered; ModelGroupSetup
        ' must leave at least one item in ModelOrigin and ModelType, because setting SelectedIndex
        ' to 0 on an empty combo box throws.
        ModelGroup.Items.Clear()
        ModelOrigin.Items.Clear()
        ModelType.Items.Clear()

        ModelGroup.Items.Add("VNA measurements")
        ModelGroup.Items.Add("Adapter removal")
        ModelGroup.Items.Add("Material characterization")
        ModelGroup.Items.Add("Power measurements")
        ModelGroup.Items.Add("Noise measurements")
        ModelGroup.Items.Add("Scope measurements")
        ModelGroup.Items.Add("Antenna measurements")
        ModelGroup.Items.Add("Generic")
        ModelGroup.Items.Add("User post processor")

        ModelGroupSetup(True)

        ModelGroup.SelectedIndex = 0
        ModelOrigin.SelectedIndex = 0
        ModelType.SelectedIndex = 0

        UpdateNameList(False)
        CheckFrequencies()

        Dim MyArgs As String
        MyArgs = ""

        Dim arguments As String
        ' Any of "-r", "--run" or "/r" requests a run. All other arguments are joined with single
        ' spaces, so a path the shell split apart is rebuilt: "C:\My", "Menu.post", "-r" gives
        ' "C:\My Menu.post" and a run.
        For Each arguments In My.Application.CommandLineArgs 'Retrieve command line arguments
            If arguments = "-r" Or arguments = "--run" Or arguments = "/r" Then
                runAndClose = True
            Else
                MyArgs = MyArgs & arguments & " "
            End If
        Next
        MyArgs = MyArgs.Trim
        ' A path that does not exist is ignored, leaving the form with its default menu.
        If My.Computer.FileSystem.FileExists(MyArgs) Then
            myOpenMenu(MyArgs)
        End If
        ViewErrorListToolStripMenuItem.Enabled = False
        ' Change handling is turned on only after the selections above, so user edits now clear
        ' dependent fields.
        SuspendChangeHandler = False
        ReSizePanels()
        ' The calculation runs only after any menu has been opened and the panels resized, and the
        ' form closes without waiting for user input.
        If runAndClose Then
            RunCalculation()
            Close()
        End If

    End Sub
    ''' <summary>
    ''' Callback from the file lists. It remembers the folder of an existing file for later dialogs
    ''' and, when an archive element comes with it, writes that fragment to the temporary file.
    ''' </summary>
    Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As System.Xml.XmlElement)
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If ArchiveElement IsNot Nothing Then
            CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If
        CheckFrequencies()
        ' Lets the form repaint after the list changed.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' True only when every file in the fixed list exists, every file in the multiple list exists
    ''' if that list is shown, and the model name is not empty. When incomplete and
    ''' myAskIfNotComplete is set, the user may confirm. Once they press OK, later incomplete saves
    ''' pass without asking.
    ''' </summary>
    Private Function AllOKToSave() As Boolean
        AllOKToSave = flvHorizFiles.AllFilesExist(Nothing, False)
        If MultipleMeasurements.Visible Then
            AllOKToSave = AllOKToSave And flvMultipleMeasurements.AllFilesExist(Nothing, False)
        End If

        AllOKToSave = AllOKToSave And ModelName.Text <> ""
        If Not AllOKToSave And myAskIfNotComplete = True Then
            AllOKToSave = MsgBox("Data on form incomplete. Continue?", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, Me.Text) = MsgBoxResult.Ok
            If AllOKToSave Then
                myAskIfNotComplete = False
            End If
        End If
    End Function
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub
    ''' <summary>
    ''' A dialog appears when the menu file does not exist yet or SaveAs is requested; otherwise the
    ''' existing path is reused.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim MyDefaultExt As String = "post"
        Dim MyName As String = "Post Processor"
        ' this section saves the MenuFile
        If Not My.Computer.FileSystem.FileExists(MenuFile) Or SaveAs Then
            SaveFileDialog1.Title = ("Save " + MyName + " menu.")
            SaveFileDialog1.Filter = "Menu File|*." + MyDefaultExt + "|Archive File|*." + MyDefaultExt + "_archive"
            ' InStr returns 0 when "_archive" is absent, so ".post" selects the menu filter and
            ' ".post_archive" selects the archive filter.
            If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = MyDefaultExt
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.DefaultExt = MyDefaultExt + "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If

            ' The chosen file may already exist even on plain Save, so overwriting is always
            ' confirmed.
            SaveFileDialog1.OverwritePrompt = True
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) = True Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If MenuFile <> "" Then
                    SaveFileDialog1.FileName = Path.GetFileName(MenuFile)
                End If
            End If
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' Compares lower-cased paths, so the temporary-folder test ignores case. Cancel aborts
            ' the save before MenuFile is changed.
            Dim TempDir As String
            TempDir = Path.GetTempPath.ToLower
            If InStr(SaveFileDialog1.FileName.ToLower, TempDir) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." + vbCrLf + _
                          "The menu may have been created to allow you to browse an archive file." + vbCrLf + _
                          "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." + vbCrLf + _
                          "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MyName) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
            MenuFile = SaveFileDialog1.FileName
        Else
            Dim TempDir As String
            TempDir = Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, TempDir) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." + vbCrLf + _
                          "The menu may have been created to allow you to browse an archive file." + vbCrLf + _
                          "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." + vbCrLf + _
                          "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MyName) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
            ' On a plain save the filter index follows the existing file's extension, which
            ' decides the format below.
            If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
        End If
        ' When no dialog was shown, FilterIndex is set from the menu file extension, so the
        ' format follows the existing file.
        Select Case SaveFileDialog1.FilterIndex
            Case 1
                ' A plain menu is written straight to MenuFile, with the current ArchiveDoc passed
                ' along.
                MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            ' An archive is built in memory, expanded and saved, then reopened so the form
            ' reflects the file just written.
            Case 2, 3
                Dim MenuDoc As XmlDocument
                MenuDoc = New XmlDocument
                MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                MenuModule.ExpandXMLMenu(MenuDoc, True)
                MenuDoc.Save(MenuFile)
                myOpenMenu(MenuFile)
        End Select

        ' The title is rebuilt from the base name, then the saved file name is appended.
        Me.Text = MyName

        If MenuFile <> "" Then
            Me.Text = Me.Text + " - " + Path.GetFileName(MenuFile)
            CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory

        End If
        CheckFrequencies()
    End Sub


    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open Post Processor Menu"
        OpenFileDialog1.Filter = "Post Processor Menu|*.post|Archive|*.post_archive"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) = True Then
            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            myOpenMenu(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' If the file does not exist, the menu is left as it is, but the model and visibility steps
    ''' below still run on the current menu.
    ''' </summary>
    Public Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            ' Held true while the menu loads, because loading sets the combo boxes and their
            ' handlers would otherwise clear the model name and description.
            SuspendChangeHandler = True
            Me.ArchiveDoc = MenuModule.OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Me.Text = "Post Processor"
            If MenuFile <> "" Then
                Me.Text = Me.Text + " - " + Path.GetFileName(MenuFile)
                CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory

            End If
        End If
        CheckFrequencies()

        Dim MyTempDoc As New XmlDocument
        ' The current menu, whether just loaded or kept, is copied into a temporary document that
        ' the model is built from together with the user DLL.
        MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MyTempDoc, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
        MyModel1 = CustomFormControls.PostProcessorModule.myPostProcessorModel(MyTempDoc, DLLPath)

        Dim PullDownList() As String

        ' A pull-down is shown only when the model returns a list for it; Nothing hides it.
        PullDownList = MyModel1.getPullDownList1()
        ComboBox1.Visible = PullDownList IsNot Nothing


        PullDownList = MyModel1.getPullDownList2()
        ComboBox2.Visible = PullDownList IsNot Nothing

        PullDownList = MyModel1.getPullDownList3()
        ComboBox3.Visible = PullDownList IsNot Nothing

        Dim TextBoxDescription As String
        TextBoxDescription = MyModel1.getTextBoxDescription

        ' An empty description hides both the text input and its label.
        UserTextInput.Visible = TextBoxDescription <> ""
        UserTextInputLabel.Visible = TextBoxDescription <> ""
        ' Both lists take their accepted extensions from the model, replacing the set built at
        ' load.
        flvHorizFiles.SetFileExtentions = MyModel1.SetFileExtensions
        flvMultipleMeasurements.SetFileExtentions = MyModel1.SetFileExtensions

        CheckFrequencies()
        flvHorizFiles.AddImages()
        flvMultipleMeasurements.AddImages()
        ReSizePanels()


        Application.DoEvents()

    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' Resets the menu to its new state and clears the archive and file name, so the next save
        ' shows the dialog. CurrentSaveDirectory is kept for later dialogs.
        MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItemNew")
        ArchiveDoc = Nothing
        Me.Text = "Post Processor"
        MenuFile = ""
        ViewErrorListToolStripMenuItem.Enabled = False
        UserTextInput.Text = ""
        UserTextInputLabel.Text = ""

        flvHorizFiles.AddImages()
        Application.DoEvents()

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim url As String
        url = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"
        ' Opens the help file beside the executable at a fixed topic.
        Help.ShowHelp(Me, url, System.Windows.Forms.HelpNavigator.TopicId, "11")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        My.Forms.AboutBox1.Show()
    End Sub

    ''' <summary>
    ''' Skipped while a menu loads. A new group empties both dependent combo boxes and the name and
    ''' description, rebuilds them with ModelGroupSetup(True) and selects their first entries.
    ''' </summary>
    Private Sub ModelGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelGroup.SelectedIndexChanged
        If SuspendChangeHandler Then
            Exit Sub
        End If
        ModelType.Items.Clear()
        ModelOrigin.Items.Clear()
        ModelName.Text = ""
        ModelDescription.Text = ""
        ModelGroupSetup(True)
        ModelOrigin.SelectedIndex = 0
        ModelType.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Skipped while a menu loads. A new origin rebuilds only the type list, via
    ''' ModelGroupSetup(False), and selects its first entry; the group stays as it is.
    ''' </summary>
    Private Sub ModelOrigin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelOrigin.SelectedIndexChanged

        If SuspendChangeHandler Then
            Exit Sub
        End If
        ModelType.Items.Clear()
        ModelName.Text = ""
        ModelDescription.Text = ""
        ModelGroupSetup(False)
        ModelType.SelectedIndex = 0

    End Sub

End Class
