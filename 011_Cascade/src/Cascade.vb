' Hosts a window for editing a cascade menu. The menu strip and a side list of dropped model,
' measurement and cascade files are saved to and loaded from XML menu or archive files through
' CustomFormControls.MenuModule. The file list reports added files back through
' CallWhenNewFileAdded, which keeps the save directory in step and passes archive elements on. Any
' edit of the frequency, permittivity, simulation count or results directory text reruns
' CheckFrequencies, which enables the plot, save and calibrate commands only when the inputs and
' the saved menu file are valid. Plotting serializes and expands the current menu and evaluates it
' over the requested frequency grid, while calibration hands the serialized menu to a framework
' driver that reports progress through UpdateToolStrip.
Imports Complex_Number_Class

Public Class Cascade
    ''' <summary>
    ''' Starts True so that SizeChanged and text-change events raised while the form is being built
    ''' are ignored. The load handler clears it once the controls exist, and myOpenMenu sets it
    ''' again while a menu is loading.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True
    ''' <summary>
    ''' Folder of the last opened, saved or added file. It seeds the open and save dialogs and the
    ''' folder browser, and the dialogs ignore it when the folder doesn't exist.
    ''' </summary>
    Private CurrentSaveDirectory As String = ""
    ''' <summary>
    ''' Path of the current menu file. It is empty for a new, unsaved menu, which makes
    ''' CheckFrequencies disable running and makes UpdateResultsDirectory ask for a save first.
    ''' </summary>
    Private MenuFile As String = ""
    Private OriginalMenuFile As String = ""
    ''' <summary>
    ''' File list showing the cascade's element files. It is created in the load handler and resized
    ''' to Panel4's width whenever the form is resized.
    ''' </summary>
    Private flvHorizFiles As CustomFormControls.FLV_VariableIconList
    Private mivChecked As CustomFormControls.MenuItemView          'The most recently checked item
    Private mySubElements() As Object
    Private DLLPath As String = Nothing
    ''' <summary>
    ''' Archive document returned when the menu was opened or last archived. It is passed into every
    ''' SaveMenu call, and New clears it.
    ''' </summary>
    Private ArchiveDoc As Xml.XmlDocument = Nothing
    ''' <summary>
    ''' Once the user agrees to save incomplete data, this becomes False and AllOKToSave stops
    ''' asking for the rest of the form's life.
    ''' </summary>
    Private myAskIfNotComplete As Boolean = True
    ''' <summary>
    ''' Single-slot arrays handed to CreateXMLFragment when an added file brings an archive element
    ''' with it.
    ''' </summary>
    Private myTempFileName(0) As String
    Private myTempFileElement(0) As Xml.XmlNode
    ''' <summary>
    ''' Order matters here. The file list must exist before a command-line menu is opened, because
    ''' myOpenMenu refreshes it. SuspendChangeHandler is cleared only after that, so the resize
    ''' handler never touches a list that isn't there yet.
    ''' </summary>
    Private Sub ExplorerStyleViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        'Set up the association between the menu and the plot function
        DLLPath = Application.StartupPath + "\UserDLL.dll"
        ' The file list calls back through this delegate whenever a file is added, so the form can
        ' track directories and archive content.
        Dim CallBackDelegate As New CustomFormControls.MakeDelegate(AddressOf CallWhenNewFileAdded)
        HelpProvider1.HelpNamespace = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"
        ' Extensions the list accepts, covering the plain, archive and uncalibrated variants of
        ' each element type.
        flvHorizFiles = New CustomFormControls.FLV_VariableIconList(New String() {".model", ".user", ".meas", ".cascade", ".operator", ".cascade_uncal", ".s2p", ".raw", ".nrm", _
            ".model_archive", ".meas_archive", ".cascade_archive", ".operator_archive", ".cascade_uncal_archive"})
        flvHorizFiles.Dock = DockStyle.Left
        flvHorizFiles.Width = Panel4.Width
        flvHorizFiles.HScrollWidth = Panel4.Width
        flvHorizFiles.CallbackDelegate = CallBackDelegate
        flvHorizFiles.ToolTipText = "Drag and drop models, user models, measurements, or other cascades into this menu"
        flvHorizFiles.Text = "File View of the elements of the cascade"
        flvHorizFiles.Name = "CascadeElements"
        flvHorizFiles.Tag = "MenuItemNew"
        Panel4.Controls.Add(flvHorizFiles)
        Dim NewName As String = ""
        ' Arguments are rejoined with single spaces so that an unquoted path split at its spaces
        ' is rebuilt; for example, the arguments a and b.cascade become "a b.cascade". Nothing is
        ' opened when the joined text isn't an existing file.
        For Each fileName In My.Application.CommandLineArgs
            If NewName <> "" Then NewName = NewName + " "
            NewName = NewName + fileName
        Next
        If My.Computer.FileSystem.FileExists(NewName) Then myOpenMenu(NewName)
        SuspendChangeHandler = False
        'Force the MainForm_SizeChanged event to set sizes and positions of the GroupBoxes
        MainForm_SizeChanged1()
        ' Lets pending layout and paint messages run before the form appears.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Skipped while SuspendChangeHandler is True, which covers the time before flvHorizFiles is
    ''' created in the load handler.
    ''' </summary>
    Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If SuspendChangeHandler = False Then MainForm_SizeChanged1()
    End Sub
    ''' <summary>
    ''' Matches GroupBox1 to GroupBox2 and stretches Panel4 and the file list to CascadeName's
    ''' width, so the list always spans the same width as the name box.
    ''' </summary>
    Private Sub MainForm_SizeChanged1()
        GroupBox1.Width = GroupBox2.Width
        Panel4.Width = CascadeName.Width
        flvHorizFiles.Width = Panel4.Width
    End Sub

    ''' <summary>
    ''' Callback from the file list when a file is added. An existing file moves
    ''' CurrentSaveDirectory and the folder browser to its folder, while an empty or missing path
    ''' leaves both unchanged.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As Xml.XmlElement)
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) = True Then
                CurrentSaveDirectory = IO.Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        ' Only files taken from an archive carry an element, and it is passed with the temp-file
        ' arrays to CreateXMLFragment.
        If ArchiveElement IsNot Nothing Then
            CustomFormControls.CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns True when every listed file exists and the cascade has a name, or when the user
    ''' agrees to continue anyway. The status label turns red on refusal and black otherwise. After
    ''' one agreement, incomplete data is accepted without asking.
    ''' </summary>
    Private Function AllOKToSave() As Boolean
        Dim OK As Boolean = flvHorizFiles.AllFilesExist()
        OK = OK And CascadeName.Text <> ""
        If OK = False And myAskIfNotComplete = True Then
            OK = MsgBox("Data on form incomplete. Continue?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, Text) = MsgBoxResult.Ok
            If OK = True Then myAskIfNotComplete = False
        End If
        If OK Then
            ToolStripStatusLabel1.ForeColor = Color.Black
        Else
            ToolStripStatusLabel1.ForeColor = Color.Red
        End If
        Return OK
    End Function
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub

    ''' <summary>
    ''' Writes the menu to MenuFile, first asking for a path when the file doesn't exist yet or
    ''' SaveAs is True. Cancelling either the dialog or the temporary-directory warning leaves
    ''' MenuFile and the title unchanged. On success, the title, CurrentSaveDirectory and the
    ''' enabled commands are refreshed.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim OurExtension As String = "cascade"
        Dim FriendlyName As String = "Cascade"
        If My.Computer.FileSystem.FileExists(MenuFile) = False Or SaveAs = True Then
            SaveFileDialog1.Title = "Save " + FriendlyName + " menu."
            SaveFileDialog1.Filter = "Menu File|*." + OurExtension + "|Cascade Uncalibrated Measurement|*.cascade_uncal|Archive File|*." + OurExtension + "_archive"
            ' The dialog opens on the filter that matches the current extension. Neither .cascade
            ' nor .cascade_uncal contains _archive, so both start on index 1;
            ' .cascade_uncal_archive starts on 2; .cascade_archive starts on 3. An empty MenuFile
            ' gives an empty extension, and therefore index 1.
            If InStr(IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = OurExtension
                SaveFileDialog1.FilterIndex = 1
            ElseIf InStr(IO.Path.GetExtension(MenuFile).ToLower, "_uncal") > 0 Then    'It's an archive file
                SaveFileDialog1.DefaultExt = OurExtension + "_uncal"
                SaveFileDialog1.FilterIndex = 2
            Else
                SaveFileDialog1.DefaultExt = OurExtension + "_archive"    'C:\Temp\nonexistantfilename.mle_archive
                SaveFileDialog1.FilterIndex = 3      'The filter index is 1-based so _archive is 3rd
            End If

            ' The overwrite confirmation appears only for Save As, so a plain Save of a new file
            ' writes without asking.
            SaveFileDialog1.OverwritePrompt = SaveAs
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                ' The previous file name is suggested only when the saved folder still exists.
                If MenuFile <> "" Then SaveFileDialog1.FileName = IO.Path.GetFileName(MenuFile)
            End If
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' Both the temp path and the chosen name are lower-cased, so the containment test
            ' ignores case.
            Dim TempDirectory As String = IO.Path.GetTempPath.ToLower
            If InStr(SaveFileDialog1.FileName.ToLower, TempDirectory) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." + Chr(13) + Chr(10) + "The menu may have been created to allow you to browse an archive file." + _
                          Chr(13) + Chr(10) + "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." + _
                          Chr(13) + Chr(10) + "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, FriendlyName) = MsgBoxResult.Cancel Then Exit Sub
            End If
            MenuFile = SaveFileDialog1.FileName
        Else
            ' With no dialog shown, FilterIndex is set here so the Select Case below follows the
            ' existing file's kind, and any _archive extension takes the archive branch.
            If InStr(IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then SaveFileDialog1.FilterIndex = 1 Else SaveFileDialog1.FilterIndex = 3
            Dim TempDirectory As String = IO.Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, TempDirectory) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." + Chr(13) + Chr(10) + "The menu may have been created to allow you to browse an archive file." + _
                          Chr(13) + Chr(10) + "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." + _
                          Chr(13) + Chr(10) + "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, FriendlyName) = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If
        ' When the dialog was skipped, FilterIndex is set from the extension of MenuFile.
        ' Indices 1 and 2 write the menu file directly. Index 3 builds and expands an archive
        ' document, then reopens it so that ArchiveDoc and the title come from the saved archive.
        Select Case SaveFileDialog1.FilterIndex
            Case 1, 2
                ' The menu is written straight to MenuFile, with the held ArchiveDoc and the
                ' application version passed along.
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 3, 4
                Dim SaveArchiveDoc As New Xml.XmlDocument
                ' Here SaveMenu fills SaveArchiveDoc instead of writing a file, with MenuFile
                ' given as its last argument. The document is then expanded before it is written.
                CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", SaveArchiveDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                CustomFormControls.MenuModule.ExpandXMLMenu(SaveArchiveDoc, True)
                SaveArchiveDoc.Save(MenuFile)
                myOpenMenu(MenuFile)
        End Select
        ' The title becomes "Cascade - name" after a save, or plain "Cascade" if no file name is
        ' held.
        Text = FriendlyName
        If MenuFile <> "" Then
            Text = Text + " - " + IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If
        ' Inputs are rechecked because a save can turn an unsaved menu into an existing MenuFile
        ' and so enable running.
        CheckFrequencies()
    End Sub

    ''' <summary>
    ''' Cancel leaves the current menu untouched, and any other result opens the chosen file.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open Cascade menu."
        OpenFileDialog1.Filter = "Cascade Menu Files|*.cascade|Cascade Archive|*.cascade_archive|Cascade Uncalibrated Measurement|*.cascade_uncal"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then myOpenMenu(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Loads a menu file into MenuStrip1 and keeps the archive document it returns. A path that
    ''' doesn't exist changes neither the menu nor MenuFile, but the file list is still refreshed
    ''' and the inputs rechecked.
    ''' </summary>
    Public Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            OriginalMenuFile = MenuFile
            ' Change events raised while the menu's values fill the form are ignored, so
            ' CheckFrequencies runs just once, after everything is in place.
            SuspendChangeHandler = True
            ArchiveDoc = CustomFormControls.MenuModule.OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False
            Text = "Cascade"
            If MenuFile <> "" Then
                Text = Text + " - " + IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        ' The file list is refreshed after the menu changes so that its icons and width follow the
        ' loaded elements.
        flvHorizFiles.AddImages()
        flvHorizFiles.AdjustWidth()
        CheckFrequencies()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Replaces the menu with a new one and forgets the file and archive, so CheckFrequencies then
    ''' reports that no menu file is saved.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItem")
        flvHorizFiles.AdjustWidth()
        Text = "Cascade"
        MenuFile = ""
        OriginalMenuFile = ""
        flvHorizFiles.AddImages()
        ArchiveDoc = Nothing
        CheckFrequencies()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves an expanded archive of the current menu to a chosen path without changing MenuFile,
    ''' then keeps a clone of the written document as the new ArchiveDoc. It stops early when
    ''' AllOKToSave refuses.
    ''' </summary>
    Private Sub ArchiveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If AllOKToSave() = False Then Exit Sub
        SaveFileDialog1.Title = "Save Archive"
        SaveFileDialog1.Filter = "Archive Files|*.cascade_archive|All files|*.*"
        SaveFileDialog1.OverwritePrompt = False
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim SaveArchiveDoc As New Xml.XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", SaveArchiveDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        CustomFormControls.MenuModule.ExpandXMLMenu(SaveArchiveDoc, False)
        SaveArchiveDoc.Save(SaveFileDialog1.FileName)
        ArchiveDoc = SaveArchiveDoc.Clone
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens the help file in the program folder at a fixed topic id.
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim helpFile As String = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, helpFile, HelpNavigator.TopicId, "15")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub
    ''' <summary>
    ''' Handles both save commands. It makes sure a results directory exists, asks for an output
    ''' folder, then computes the S-parameters once and writes phase and dB plots, an .s2p file and
    ''' three definition files into that folder. A cancelled or nonexistent folder writes nothing.
    ''' </summary>
    Public Sub SaveSPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSPToolStripMenuItem.Click, SaveAsDefinitionsToolStripMenuItem.Click
        ' UpdateResultsDirectory may itself prompt to save an unsaved menu, and an empty result
        ' stops here before any folder dialog appears.
        If UpdateResultsDirectory(True) = False Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If UpdateResultsDirectory(True) = False Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Save plots, summarry scattering parameters, and definitions"
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Not My.Computer.FileSystem.DirectoryExists(FolderBrowserDialog1.SelectedPath) Then Exit Sub

        Dim CurrentSParams As Complex_Number_Class.RealMatrix
        CurrentSParams = GetPlotSParams()
        CurrentSParams.PlotPhase("", FolderBrowserDialog1.SelectedPath + "\PhasePlot.png")
        CurrentSParams.PlotdB("", FolderBrowserDialog1.SelectedPath + "\MagnitudePlot.png")
        CurrentSParams.Write(FolderBrowserDialog1.SelectedPath + "\ModelSParams.s2p", Nothing)
        CurrentSParams.SavePNADefinition(FolderBrowserDialog1.SelectedPath + "\ModelSParams_Definition_PNA.dat")
        CurrentSParams.SaveRSDefinition(FolderBrowserDialog1.SelectedPath + "\ModelSParams_Definition_RS.s1p")
        CurrentSParams.SaveWinCalDefinition(FolderBrowserDialog1.SelectedPath + "\ModelSParams_Definition_WinCal.s4p")
    End Sub

    ''' <summary>
    ''' Applies the same results-directory check as the save command, then passes Nothing instead of
    ''' output paths to the two plot calls, unlike the save command.
    ''' </summary>
    Private Sub PlotToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotToolStripMenuItem.Click
        If UpdateResultsDirectory(True) = False Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        Dim CurrentSParams As Complex_Number_Class.RealMatrix
        CurrentSParams = GetPlotSParams()
        CurrentSParams.PlotPhase("", Nothing)
        CurrentSParams.PlotdB("", Nothing)
    End Sub
    ''' <summary>
    ''' Builds the frequency grid from the three text boxes and wraps it with the effective
    ''' permittivity in a MechanismList. It then serializes and expands the current menu and asks
    ''' CascadeSupport for the cascade's S-parameters on that grid. Any error report gathered in the
    ''' MechanismList is shown, shortened, before the matrix is returned.
    ''' </summary>
    Private Function GetPlotSParams() As Complex_Number_Class.RealMatrix
        'Create a frequency matrix
        Dim ResultSize As Integer = CustomFormControls.MenuModule.FrequencyList(ValInternational(StartFrequency.Text), ValInternational(StopFrequency.Text), ValInternational(StepFrequency.Text)).NRows
        Dim SpecifiedFrequency As New Complex_Number_Class.RealMatrix(ResultSize, 1, "")
        SpecifiedFrequency.Fill(CustomFormControls.MenuModule.FrequencyList(ValInternational(StartFrequency.Text), ValInternational(StopFrequency.Text), ValInternational(StepFrequency.Text)))
        ' The real and imaginary permittivity come from EpsEffR and EpsEffI, and the remaining
        ' constructor arguments are fixed.
        Dim MenuAsMechanisms As New Complex_Number_Class.MechanismList(SpecifiedFrequency, ValInternational(EpsEffR.Text), ValInternational(EpsEffI.Text), False, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)

        Dim MenuAsXMLDoc As New Xml.XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuAsXMLDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        CustomFormControls.MenuModule.ExpandXMLMenu(MenuAsXMLDoc, False)
        Dim CascadeEstimator As New CustomFormControls.CascadeSupport(MenuAsXMLDoc, DLLPath, -1)
        Dim CurrentSParams As New Complex_Number_Class.RealMatrix(MenuAsMechanisms.FrequencyList.NRows, 9, ".s2p")
        CurrentSParams.Vector(1) = MenuAsMechanisms.FrequencyList
        CurrentSParams.InitializeAsSParams()
        CurrentSParams = CascadeEstimator.getSParams(MenuAsMechanisms)
        ' Errors don't stop the method, so the matrix is still returned after the message.
        If MenuAsMechanisms.ErrorReport <> "" Then
            Dim LongMessage As String = MenuAsMechanisms.ErrorReport
            ' Reports longer than 100 characters are cut to their first 80 characters, followed by
            ' a new line and " ...". A 150-character report therefore shows 80 characters, and a
            ' 90-character one is shown whole.
            If LongMessage.Count > 100 Then LongMessage = Strings.Left(LongMessage, 80) + Chr(13) + Chr(10) + " ..."
            MsgBox(LongMessage, MsgBoxStyle.Exclamation, "Uncertainty Calculator Error Report")
        End If
        Return CurrentSParams
    End Function
    ''' <summary>
    ''' One handler serves all seven input boxes, so any edit re-validates the form and updates the
    ''' commands.
    ''' </summary>
    Private Sub StartFrequency_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StartFrequency.TextChanged, StepFrequency.TextChanged, StopFrequency.TextChanged, EpsEffR.TextChanged, EpsEffI.TextChanged, NumberMonteCarloSimulations.TextChanged, ResultsDirectory.TextChanged
        CheckFrequencies()
    End Sub
    ''' <summary>
    ''' Validates the inputs in a fixed order. Each test after the first runs only while CanPlot is
    ''' still True, so the status label shows just the first problem found; for example, start 2 and
    ''' stop 1 fails the stop test, and the step and permittivity are never examined. When
    ''' everything passes, the label names the results directory that will be used. The outcome
    ''' enables or disables the plot, both save commands and calibrate together.
    ''' </summary>
    Private Sub CheckFrequencies()
        ' During loading this returns at once, leaving the label and the commands as they were.
        If SuspendChangeHandler = True Then Exit Sub
        Dim CanPlot As Boolean = True
        ToolStripStatusLabel1.Text = ""
        If Not IsNumericInternational(StartFrequency.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Start frequency is not numeric"
        End If
        If CanPlot AndAlso ValInternational(StartFrequency.Text) <= 0 Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Start frequency < 0"
        End If
        If CanPlot AndAlso Not IsNumericInternational(StopFrequency.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Stop frequency is not numeric"
        End If
        If CanPlot AndAlso ValInternational(StopFrequency.Text) <= ValInternational(StartFrequency.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Stop frequency <= 0"
        End If
        If CanPlot AndAlso Not IsNumericInternational(StepFrequency.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Step frequency is not numeric"
        End If
        If CanPlot AndAlso ValInternational(StepFrequency.Text) <= 0 Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Step frequency <= 0"
        End If
        If CanPlot AndAlso Not IsNumericInternational(EpsEffR.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Eps not numeric"
        End If
        If CanPlot AndAlso Not IsNumericInternational(EpsEffI.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Eps not numeric"
        End If
        ' Only a zero or negative imaginary permittivity is accepted.
        If CanPlot AndAlso ValInternational(EpsEffI.Text) > 0 Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Im(Eps) > 0"
        End If
        If CanPlot AndAlso Not IsNumericInternational(NumberMonteCarloSimulations.Text) Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations not numeric"
        End If
        If CanPlot AndAlso ValInternational(NumberMonteCarloSimulations.Text) <= 0 Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations <= 0"
        End If
        ' The menu must be saved to an existing file before running, since the default results
        ' directory and the calibration run are both based on MenuFile.
        If CanPlot AndAlso MenuFile = "" Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "No Menu file saved"
        End If
        If CanPlot AndAlso My.Computer.FileSystem.FileExists(MenuFile) = False Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Menu file does not exist"
        End If
        If CanPlot AndAlso flvHorizFiles.AllFilesExist() = False Then
            CanPlot = False
            ToolStripStatusLabel1.Text = "Input file missing"
        End If
        ' Override mode is signalled by the checked menu item, not by whether ResultsDirectory has
        ' text.
        If CanPlot Then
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
        PlotToolStripMenuItem.Enabled = CanPlot
        SaveSPToolStripMenuItem.Enabled = CanPlot
        SaveAsDefinitionsToolStripMenuItem.Enabled = CanPlot
        CalibrateToolStripMenuItem.Enabled = CanPlot
    End Sub
    ''' <summary>
    ''' Returns True when ResultsDirectory ends up non-empty. Unless an override folder is selected,
    ''' the box is overwritten with a folder beside the menu file named after it, so
    ''' C:\Data\run.cascade gives C:\Data\run_cascade_Results. When CreateDirectory is True, a
    ''' missing folder is created.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        Dim SuggestedResultsDirectory As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim    'In case the user accidentally typed a leading space before the path
        If SelectResultsDirectoryToolStripMenuItem.Checked = False Then
            ' An unsaved menu brings up the save dialog first. If that is cancelled, MenuFile
            ' stays empty and the trimmed text already in the box is kept.
            If MenuFile = "" Then SaveNow(False)
            If MenuFile <> "" Then
                ' Every dot in the file name becomes an underscore, so a.b.cascade gives
                ' a_b_cascade_Results.
                SuggestedResultsDirectory = IO.Path.GetDirectoryName(MenuFile) + "\" + IO.Path.GetFileName(MenuFile).Replace(".", "_") + "_Results"
            End If
            If SuggestedResultsDirectory = "" Then
                SuggestedResultsDirectory = ResultsDirectory.Text.Trim
            End If
            ResultsDirectory.Text = SuggestedResultsDirectory
        End If
        If CreateDirectory AndAlso ResultsDirectory.Text <> "" AndAlso My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) = False Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
        End If
        Return ResultsDirectory.Text <> ""
    End Function

    ''' <summary>
    ''' Runs on CheckedChanged, so both checking and unchecking reach it. Checking asks for a
    ''' folder, and cancelling leaves the item checked with the old text. Unchecking goes straight
    ''' to UpdateResultsDirectory, which puts back the default folder beside the menu file.
    ''' </summary>
    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
        If SuspendChangeHandler = True Then Exit Sub
        If SelectResultsDirectoryToolStripMenuItem.Checked = True Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
        End If
        ' Passing False means the folder isn't created here, only when a plot or save command
        ' runs.
        UpdateResultsDirectory(False)
        CheckFrequencies()
    End Sub
    ''' <summary>
    ''' Needs the results directory to exist already; plotting and saving create it, but this
    ''' command doesn't. It serializes the menu without expanding it and hands it to a
    ''' FrameworkDriver, along with the menu file name without its extension.
    ''' </summary>
    Public Sub CalibrateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateToolStripMenuItem.Click
        If My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) = False Then
            MsgBox("Results directory " + ResultsDirectory.Text + " does not exist", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = "Initializing XML database."
        ToolStripProgressBar1.Value = 0
        Application.DoEvents()
        Dim MenuAsXMLDoc As New Xml.XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", MenuAsXMLDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        Dim UpdateToolStripDelegate As New CustomFormControls.ToolStripDelegate(AddressOf UpdateToolStrip)
        ' The delegate lets the driver update the status label and progress bar while it works.
        Dim FrameworkDriver As New UncertaintyFrameworkDriver.FrameworkDriver(UpdateToolStripDelegate, DLLPath, False, MenuFile)
        FrameworkDriver.CalculatePostProcessorResult(MenuAsXMLDoc, IO.Path.GetFileNameWithoutExtension(MenuFile), "", 0, 0, -1)
    End Sub
    ''' <summary>
    ''' Progress callback for the framework driver. Maximum is set before Value because a
    ''' ProgressBar rejects a Value above its current Maximum; going from maximum 10 to value 50 of
    ''' 100 would fail in the other order. DoEvents repaints the status strip during the long
    ''' calculation, and the form then takes focus back.
    ''' </summary>
    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        Application.DoEvents()
        Me.Focus()
    End Sub
End Class
