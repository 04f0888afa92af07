' Drives an editor window for a single model menu. The user picks a model by group, origin and
' type, then fills in its mechanism files and frequency range. The menu is saved as a plain menu
' file or as an archive that carries its data. Every choice is turned into an XML snapshot through
' MenuModule.SaveMenu, and that snapshot feeds model construction, S-parameter plots and the full
' framework run. CheckFrequencies validates the form after each change and enables the run
' commands only when everything is valid. SuspendChangeHandler gates all change handlers while the
' form is being filled.
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Xml.Serialization
Imports CustomFormControls
Imports CustomFormControls.ModelModule
Imports UncertaintyFrameworkDriver
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports ParameterViewer
Imports Complex_Number_Class.modMatrix
Public Class Model
    ''' <summary>
    ''' Starts True so that the combo-box and text events raised while Load fills the form are
    ''' ignored; Load clears it as its last step.
    ''' </summary>
    Dim SuspendChangeHandler As Boolean = True 'Suspend handling of change events - used to suspend action while form is updated
    ''' <summary>
    ''' Set from any file opened, saved or added to the list, and reused as the start folder for the
    ''' file and folder dialogs.
    ''' </summary>
    Dim CurrentSaveDirectory As String = "" 'Directory of last accessed menu or model file
    ''' <summary>
    ''' Empty until a menu is first opened or saved. While it is empty, CheckFrequencies keeps Plot,
    ''' Save and Calibrate disabled.
    ''' </summary>
    Dim MenuFile As String = "" 'Full path an model file for this form
    Dim OriginalMenuFile As String = ""
    Dim flvHorizFiles As CustomFormControls.FLV_FixedDetailsList 'Holds list of fixed in input/output files
    Dim mivChecked As CustomFormControls.MenuItemView 'This menu holds the check menu item
    Dim Mechanisms() As CustomFormControls.MechanismSuppport
    Dim myModel1 As Object
    ''' <summary>
    ''' Drives every archive test in the class: anything containing "_archive" turns off parameter
    ''' refreshing. It is replaced by the chosen model's extension in UpdateNameList and by the
    ''' opened file's extension in myOpenMenu.
    ''' </summary>
    Dim myExtension As String = ".model" 'What this type of menu saves as normally
    Dim DLLPath As String = Nothing
    ''' <summary>
    ''' Passed to every SaveMenu call except the one in UpdateNameList. It is replaced on open, set
    ''' to a clone after an archive save, and cleared by New.
    ''' </summary>
    Dim ArchiveDoc As XmlDocument = Nothing 'Holds a file structure similar to an archive file if present
    Dim myAskIfNotComplete As Boolean = True
    ''' <summary>
    ''' Held at class level so the same pair of arrays is passed to CreateXMLFragment on every
    ''' callback from the mechanisms list.
    ''' </summary>
    Dim myTempFileName(0) As String
    Dim myTempFileElement(0) As XmlNode
    ''' <summary>
    ''' Builds the mechanisms list, fills the group list, selects the first model and then opens any
    ''' file named on the command line. Because SuspendChangeHandler is still True here, setting the
    ''' three SelectedIndex values raises no handler. UpdateNameList is therefore called directly,
    ''' and CheckFrequencies returns at once.
    ''' </summary>
    Private Sub ExplorerStyleViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)
        'Load file lists
        DLLPath = Application.StartupPath & "\UserDLL.dll"
        ' The list calls this delegate whenever a file or archive element is added to it.
        Dim CallbackDelegate1 As MakeDelegate = AddressOf CallWhenNewFileAdded
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        ' The list accepts only these four extensions.
        flvHorizFiles = New FLV_FixedDetailsList(New String() {".parameter", ".sumofparameters", ".variables", ".meas"}, False) 'Flexible column lists
        flvHorizFiles.Width = Panel4.Width
        flvHorizFiles.CallbackDelegate = CallbackDelegate1
        flvHorizFiles.ToolTipText = "Drag and drop mechanisms into this menu"
        flvHorizFiles.Text = "List of the mechanisms used in the model"
        flvHorizFiles.UpdateToolTipText = True
        flvHorizFiles.Name = "ModelMechanisms"
        flvHorizFiles.Tag = "MenuItemNew"
        Panel4.Controls.Add(flvHorizFiles)
        ModelGroup.Items.Clear()
        ModelOrigin.Items.Clear()
        ModelType.Items.Clear()
        ModelGroup.Items.Add("Generic") ' 0
        ModelGroup.Items.Add("Coaxial transmission lines") ' 1
        ModelGroup.Items.Add("Rectangular waveguide") ' 2
        ModelGroup.Items.Add("Microstrip") ' 3
        ModelGroup.Items.Add("Coplanar waveguide") ' 4
        ModelGroup.Items.Add("Cables") ' 5
        ModelGroup.Items.Add("Coupling") ' 6
        ModelGroup.Items.Add("Antennas") ' 7
        ModelGroup.Items.Add("Noise") ' 8
        ModelGroup.Items.Add("Operators") ' 9
        ModelGroup.Items.Add("User models") ' 10
        ' Passing True fills the origin list as well as the type list. The origin list was just
        ' cleared, so its index is -1, which ModelGroupSetup treats like 0.
        ModelGroupSetup(True)
        ModelGroup.SelectedIndex = 0
        ModelOrigin.SelectedIndex = 0
        ModelType.SelectedIndex = 0
        UpdateNameList()
        CheckFrequencies()
        Dim mySaveFile As String = ""
        ' Arguments are joined back with single spaces, so a path with spaces that the shell split
        ' apart is rebuilt. For example, "C:\My" and "Files\a.model" become "C:\My Files\a.model".
        For Each CommandLineArgument As String In My.Application.CommandLineArgs
            If mySaveFile <> "" Then
                mySaveFile &= " "
            End If
            mySaveFile &= CommandLineArgument
        Next
        If My.Computer.FileSystem.FileExists(mySaveFile) Then
            ' myOpenMenu clears SuspendChangeHandler itself, so its own CheckFrequencies call does
            ' run when a file is given on the command line.
            myOpenMenu(mySaveFile)
        End If
        SuspendChangeHandler = False
    End Sub
    ''' <summary>
    ''' Called by the mechanisms list after a file is added. It moves the dialogs' start folder to
    ''' that file's folder and stores any archive element through CreateXMLFragment. It then
    ''' refreshes parameter values (plain menus only) and revalidates the form.
    ''' </summary>
    Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As XmlElement)
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                Me.CurrentSaveDirectory = System.IO.Path.GetDirectoryName(FileName)
                Me.FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If ArchiveElement IsNot Nothing Then
            CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        End If
        If (InStr(myExtension, "_archive") = 0) Then 'Update parameters in list
            flvHorizFiles.RefreshParameterList()
        End If
        CheckFrequencies()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns True when every listed file exists and the model has a name. Otherwise the user is
    ''' asked once; after they accept, myAskIfNotComplete is cleared and later incomplete saves pass
    ''' without asking.
    ''' </summary>
    Private Function AllOKToSave() As Boolean
        AllOKToSave = flvHorizFiles.AllFilesExist(Nothing, False)
        AllOKToSave = AllOKToSave And (ModelName.Text <> "")
        If (Not AllOKToSave) And myAskIfNotComplete Then
            AllOKToSave = (MsgBox("Data on form incomplete. Continue?", vbOKCancel + vbInformation, Me.Text) = vbOK)
            If AllOKToSave Then myAskIfNotComplete = False
        End If
    End Function

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub
    ''' <summary>
    ''' When there is no file on disk or SaveAs is True, it asks for a name; otherwise it reuses
    ''' MenuFile. It then writes either a setup-only menu or an archive, retitles the window and
    ''' revalidates the form.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        ' Drops the leading dot, so ".model" becomes "model" and the filter reads "*.model" and
        ' "*.model_archive".
        Dim MenuExtension As String = Mid(Me.myExtension, 2)
        Dim WhatToCall As String = "Model" 'Set the name for the type of model to save
        If (Not My.Computer.FileSystem.FileExists(Me.MenuFile)) Or SaveAs Then
            SaveFileDialog1.Title = "Save " & WhatToCall & " menu."
            SaveFileDialog1.Filter = "Menu File|*." & MenuExtension & "|Archive File|*." & MenuExtension & "_archive"
            ' The dialog starts on the same kind of file as the current one, plain or archive.
            If (InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0) Then
                SaveFileDialog1.DefaultExt = MenuExtension
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.DefaultExt = MenuExtension & "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If
            ' An overwrite prompt is shown whenever a file name is chosen in the dialog.
            SaveFileDialog1.OverwritePrompt = True
            If My.Computer.FileSystem.DirectoryExists(Me.CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = Me.CurrentSaveDirectory
                If Me.MenuFile <> "" Then
                    SaveFileDialog1.FileName = System.IO.Path.GetFileName(Me.MenuFile)
                End If
            End If
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' The test is a case-insensitive substring match against the system temp path. Any
            ' file under that folder triggers the warning.
            Dim TempString As String = System.IO.Path.GetTempPath.ToLower
            If InStr(SaveFileDialog1.FileName.ToLower, TempString) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & "The menu may have been created to allow you to browse an archive file." & vbCrLf & "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & "Do you wish to continue with the menu save?", vbOKCancel + vbQuestion, WhatToCall) = vbCancel Then Return
            End If
            ' MenuFile changes only after the dialog and the temp warning are both accepted, so
            ' cancelling leaves the old name in place.
            Me.MenuFile = SaveFileDialog1.FileName 'Only create name once a menu is first saved

        Else 'We already have a file name, so the only question is whether or not this goes to the temporary directory
            If (InStr(System.IO.Path.GetExtension(MenuFile).ToLower, "_archive") = 0) Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
            Dim TempString As String = System.IO.Path.GetTempPath.ToLower
            If InStr(Me.MenuFile.ToLower, TempString) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbCrLf & "The menu may have been created to allow you to browse an archive file." & vbCrLf & "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbCrLf & "Do you wish to continue with the menu save?", vbOKCancel + vbQuestion, WhatToCall) = vbCancel Then Return
            End If
        End If

        ' On a plain Save of an existing file the dialog is not shown. FilterIndex is then set
        ' from the menu file's extension.
        Select Case SaveFileDialog1.FilterIndex
            Case 1 'Save menu with setup only
                CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Me.MenuFile, "MenuItem", Nothing, Nothing, Me.ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 2, 3 'Archive is saved with data
                Dim myXMLDoc As New XmlDocument
                ' The archive is built in memory with MenuFile passed as its last argument,
                ' expanded, and written to MenuFile.
                CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Nothing, "MenuItem", myXMLDoc, Nothing, Me.ArchiveDoc, My.Application.Info.Version.ToString, Me.MenuFile)
                CustomFormControls.MenuModule.ExpandXMLMenu(myXMLDoc, True)
                myXMLDoc.Save(Me.MenuFile)
                ' Reopening the written archive reloads the form and ArchiveDoc from it and sets
                ' myExtension to the archive extension.
                myOpenMenu(Me.MenuFile)
        End Select

        Me.Text = WhatToCall
        If Me.MenuFile <> "" Then
            Me.Text = Me.Text & " - " & System.IO.Path.GetFileName(Me.MenuFile)
            Me.CurrentSaveDirectory = System.IO.Path.GetDirectoryName(Me.MenuFile)
            Me.FolderBrowserDialog1.SelectedPath = Me.CurrentSaveDirectory
        End If
        CheckFrequencies()
    End Sub
    ''' <summary>
    ''' Writes an archive to a file the user picks, without changing MenuFile or the window title.
    ''' The written document is then cloned into ArchiveDoc so that later saves build on it.
    ''' </summary>
    Private Sub ArchiveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not AllOKToSave() Then Exit Sub
        SaveFileDialog1.Title = "Save Archive"
        SaveFileDialog1.Filter = "Archive Files|*" & myExtension & "_archive|All files|*.*"
        ' No overwrite prompt is shown for this dialog.
        SaveFileDialog1.OverwritePrompt = False
        If My.Computer.FileSystem.DirectoryExists(Me.CurrentSaveDirectory) Then
            SaveFileDialog1.InitialDirectory = Me.CurrentSaveDirectory
        End If
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim myXMLDoc As New XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Nothing, "MenuItem", myXMLDoc, Nothing, Me.ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        CustomFormControls.MenuModule.ExpandXMLMenu(myXMLDoc, False)
        myXMLDoc.Save(SaveFileDialog1.FileName)
        Me.ArchiveDoc = CType(myXMLDoc.Clone, XmlDocument)
    End Sub
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open menu."
        ' Operator menus and archives can be opened here as well as model ones.
        OpenFileDialog1.Filter = "Model Menu Files|*.model|Operator Menu Files|*.operator|Model Archive|*.model_archive|Operator Archive|*.operator_archive"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(Me.CurrentSaveDirectory) Then
            OpenFileDialog1.InitialDirectory = Me.CurrentSaveDirectory
        End If
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        myOpenMenu(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Loads the menu into the form, keeping change handlers suspended during the load. It then
    ''' takes the window title, save folder and myExtension from the file. If the file does not
    ''' exist, nothing is loaded, but the list images and validation still run. SuspendChangeHandler
    ''' is left False afterwards, whatever it was before the call.
    ''' </summary>
    Private Sub myOpenMenu(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(FileName) Then
            Me.MenuFile = FileName
            Me.OriginalMenuFile = Me.MenuFile
            Me.SuspendChangeHandler = True
            Me.ArchiveDoc = CustomFormControls.MenuModule.OpenMenuReturnArchive(Me, Me.MenuStrip1, Me.MenuFile, True, "MenuItem", False, Nothing)
            Me.SuspendChangeHandler = False
            Me.Text = "Model"
            If Me.MenuFile <> "" Then
                Me.Text = Me.Text & " - " & System.IO.Path.GetFileName(Me.MenuFile)
                Me.CurrentSaveDirectory = System.IO.Path.GetDirectoryName(Me.MenuFile)
                Me.FolderBrowserDialog1.SelectedPath = Me.CurrentSaveDirectory
                ' A file ending in "_archive" switches off parameter refreshing here, in
                ' RefreshListedValues and in CallWhenNewFileAdded.
                Me.myExtension = System.IO.Path.GetExtension(MenuFile)
                If (InStr(myExtension, "_archive") = 0) Then 'Update parameters in list
                    flvHorizFiles.RefreshParameterList()
                End If
            End If
        End If
        CheckFrequencies()
        flvHorizFiles.AddImages()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resets the menu to its defaults and forgets the file name and archive. The next Save
    ''' therefore asks for a name, and CheckFrequencies reports that no menu file is saved.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        CustomFormControls.MenuModule.NewMenu(Me, Me.MenuStrip1, True, "MenuItemNew")
        Me.Text = "Model"
        Me.MenuFile = ""
        flvHorizFiles.AddImages()
        Me.ArchiveDoc = Nothing
        CheckFrequencies()
        Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim theFileName As String = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, theFileName, HelpNavigator.TopicId, "13")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    ''' <summary>
    ''' A new group clears the origin, type, name and description, then rebuilds the origin and type
    ''' lists. Setting ModelOrigin's index raises its own handler, which rebuilds the types and
    ''' selects the first one. That selection reaches UpdateNameList, so the form shows the first
    ''' model of the group.
    ''' </summary>
    Private Sub ModelGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelGroup.SelectedIndexChanged
        If SuspendChangeHandler Then Return
        ModelType.Items.Clear()
        ModelOrigin.Items.Clear()
        ModelName.Text = ""
        ModelDescription.Text = ""
        ModelGroupSetup(True)
        ModelOrigin.SelectedIndex = 0
        ModelType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A new origin keeps the origin list (UpdateOrigin False) and rebuilds only the types, then
    ''' selects the first one to load that model.
    ''' </summary>
    Private Sub ModelOrigin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelOrigin.SelectedIndexChanged
        If SuspendChangeHandler Then Return
        ModelType.Items.Clear()
        ModelName.Text = ""
        ModelDescription.Text = ""
        ModelGroupSetup(False)
        ModelType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Fills ModelType with the fixed list for the selected group and, when UpdateOrigin is True,
    ''' adds that group's single origin. The inner cases match only origin index -1 or 0, so any
    ''' other origin index leaves the type list empty for groups 0 to 9. The position of each entry
    ''' in the type list is the type index the form keeps.
    ''' </summary>
    Private Sub ModelGroupSetup(ByVal UpdateOrigin As Boolean)
        ModelType.Enabled = True
        Select Case ModelGroup.SelectedIndex
            ' Index -1 covers a group list with nothing selected yet, and the result is the same
            ' as Generic.
            Case -1, 0 ' 0 Generic
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Short") ' 0
                        ModelType.Items.Add("Open") ' 1
                        ModelType.Items.Add("Load") ' 2
                        ModelType.Items.Add("Thru") ' 3
                        ModelType.Items.Add("Identity") ' 4
                        ModelType.Items.Add("Lossless TEM airline") ' 5
                        ModelType.Items.Add("Shunt capacitance and conductance") ' 6
                        ModelType.Items.Add("Series resistance and inductance") ' 7
                        ModelType.Items.Add("Impedance transformer") ' 8
                        ModelType.Items.Add("Generic transmission line from measured propagation constant") ' 9
                        ModelType.Items.Add("Generic HP model for a load, open, or short")
                        ModelType.Items.Add("Series capacitor")
                        ModelType.Items.Add("Shunt inductor")
                        ModelType.Items.Add("Shunt L-C resonant circuit")
                        ModelType.Items.Add("Series L-C tank circuit")
                        ModelType.Items.Add("Attenuator")
                End Select
            Case 1 ' Coaxial transmission lines
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO/Midano University of Technology")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Coaxial transmission line")
                        ModelType.Items.Add("Center-conductor fingers")
                        ModelType.Items.Add("Pin-depth gap")
                        ModelType.Items.Add("Coaxial transmission line with correlated pin-depth gaps")
                        ModelType.Items.Add("Coaxial short")
                        ModelType.Items.Add("Capacitance of a step in coaxial transmission line")
                        ModelType.Items.Add("Offset short with gap formed by short coaxial transmission line")
                        ModelType.Items.Add("Coaxial transmission line with correlated pin-depth gaps (alternate formulation)")
                        ModelType.Items.Add("Infinite coaxial transmission line (also use as model for sliding load)")
                End Select
            Case 2 ' Rectangular waveguide
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Height change")  '0
                        ModelType.Items.Add("Width change") '1
                        ModelType.Items.Add("E-plane displacement") '2
                        ModelType.Items.Add("H-plane displacement") '3
                        ModelType.Items.Add("Correlated E-plane/H-plane displacement") '4
                        ModelType.Items.Add("Angular displacement")
                        ModelType.Items.Add("Section of line")
                        ModelType.Items.Add("Match")
                        ModelType.Items.Add("Burr on a match")
                        ModelType.Items.Add("Radiating open")
                        ModelType.Items.Add("Burr on a radiating open")
                        ModelType.Items.Add("Pins and flange on a radiating open")
                        ModelType.Items.Add("Interface with rounded corners")
                        ModelType.Items.Add("Section of line with rounded corners")
                        ModelType.Items.Add("Two-pin flange with correlated E-plane/H-plane displacement")
                        ModelType.Items.Add("Ring-centered flange with correlated E-plane/H-plane displacement")
                        ModelType.Items.Add("RWG impedance-transformation operator")
                End Select
            Case 3 ' Microstrip
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Planar transmission line from measured propagation constant")
                        ModelType.Items.Add("Microstrip probe-tip placement")
                        ModelType.Items.Add("Closed-form microstrip transmission line model")
                        ModelType.Items.Add("Microstrip open")
                        ModelType.Items.Add("Microstrip via-hole short")
                End Select
            Case 4 ' CPW
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO/GALRAFEN")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Planar transmission line from measured propagation constant")
                        ModelType.Items.Add("Closed-form CPW Transmission Line")
                        ModelType.Items.Add("Elaborate closed-form CPW Transmission Line - no radiation")
                        ModelType.Items.Add("Elaborate closed-form CPW Transmission Line - fast radiation model")
                        ModelType.Items.Add("Elaborate closed-form CPW Transmission Line - elaborate radiation model")
                        ModelType.Items.Add("Probe-tip alignment error")
                        ModelType.Items.Add("CPW short")
                        ModelType.Items.Add("CPW open")
                End Select
            Case 5 ' Cables
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("None yet available. Write one and send it in!")
                End Select
                ' The type box is disabled in the Cables and Noise groups, each of which has a
                ' single entry.
                ModelType.Enabled = False
            Case 6 ' Coupling
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Y-parameter coupling model")
                End Select
            Case 7 ' Antenna
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Free-space antenna separation")
                End Select
                ModelType.Enabled = True
            Case 8 ' Noise
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("White VNA sampler noise.")
                End Select
                ModelType.Enabled = False
            Case 9 ' Operators
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Invert scattering parameters")
                        ModelType.Items.Add("Reverse ports of the scattering parameters")
                        ModelType.Items.Add("Calibrate S-parameters with PELSALIO two-tier crosstalk model")
                        ModelType.Items.Add("UnCalibrate S-parameters with PELSALIO two-tier crosstalk model")
                        ModelType.Items.Add("Calibrate S-parameters with conventional crosstalk model")
                        ModelType.Items.Add("UnCalibrate S-parameters with conventional crosstalk model")
                End Select
            Case 10 ' Users models
                ' User models have no origin check. Their type names come at run time from the
                ' ModelList of the UserDLL.UserDLLList object in the DLL found at DLLPath, which
                ' Load sets to UserDLL.dll in the startup folder.
                If UpdateOrigin Then ModelOrigin.Items.Add("User")
                Dim mySavableChoices() As String = GetObjectInDLL("UserDLL.UserDLLList", DLLPath).ModelList
                ' If the DLL's list is empty, the type list stays empty.
                For int1 = 0 To mySavableChoices.Count - 1
                    ModelType.Items.Add(mySavableChoices(int1))
                Next int1
        End Select
    End Sub

    Private Sub ModelType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelType.SelectedIndexChanged
        If SuspendChangeHandler Then Return
        UpdateNameList()
    End Sub
    ''' <summary>
    ''' Rebuilds the form for the selected model type. The menu is reset to defaults, the form is
    ''' snapshotted to XML without any archive, and a model object is built from that snapshot. The
    ''' model's name list, description, title and extension are then copied back into the form.
    ''' myModel1 is late-bound, so these member calls are resolved only at run time.
    ''' </summary>
    Private Sub UpdateNameList()
        ' The reset comes before the snapshot, so the model is built from default menu values and
        ' not from those of the previous model.
        CustomFormControls.MenuModule.NewMenu(Me, Me.MenuStrip1, True, "MenuItemNew")
        ModelName.Text = ""
        ModelDescription.Text = ""
        Dim myXMLDoc As XmlDocument
        myXMLDoc = New XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Nothing, "MenuItem", myXMLDoc, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
        myModel1 = CustomFormControls.ModelModule.myModel(myXMLDoc, DLLPath)
        Dim myNameList() As String = myModel1.getNameList
        ' The list receives the names of the mechanisms this model expects.
        flvHorizFiles.NameList = myNameList
        ' Joined as the Lines setter does: Mono's setter fails on the Nothing entries the
        ' descriptions use for blank lines.
        ModelDescription.Text = String.Join(Environment.NewLine, CType(myModel1.getDescription, String()))
        ModelName.Text = myModel1.getTitle
        Me.myExtension = myModel1.getExtension
        ' The differential option is offered only for models that save as ".model" and is always
        ' unchecked after a type change.
        If Me.myExtension = ".model" Then
            DifferentialModel.Enabled = True
            DifferentialModel.Checked = False
        Else
            DifferentialModel.Enabled = False
            DifferentialModel.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Makes sure a results directory exists, which may trigger a save when no menu file exists
    ''' yet. It then computes the model's S-parameters and plots phase and dB without writing any
    ''' file.
    ''' </summary>
    Private Sub MagnitudeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotToolStripMenuItem.Click
        If Not UpdateResultsDirectory(True) Then
            Me.ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If
        Dim myMatrix As RealMatrix = GetPlotSParams()
        myMatrix.PlotPhase("", Nothing)
        myMatrix.PlotdB("", Nothing)
    End Sub

    ''' <summary>
    ''' Same as the plot command, but writes PhasePlot.png, MagnitudePlot.png and ModelSParams.s2p
    ''' into a folder the user picks.
    ''' </summary>
    Private Sub SaveToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem3.Click
        If Not UpdateResultsDirectory(True) Then
            Me.ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Save plots and scattering parameters"
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        If Not My.Computer.FileSystem.DirectoryExists(FolderBrowserDialog1.SelectedPath) Then Return
        Dim myMatrix As RealMatrix = GetPlotSParams()
        myMatrix.PlotPhase("", FolderBrowserDialog1.SelectedPath & "\PhasePlot.png")
        myMatrix.PlotdB("", FolderBrowserDialog1.SelectedPath & "\MagnitudePlot.png")
        myMatrix.Write(FolderBrowserDialog1.SelectedPath & "\ModelSParams.s2p", Nothing)
    End Sub
    ''' <summary>
    ''' Builds a one-column frequency vector from the start, stop and step boxes and wraps it, with
    ''' the real and imaginary effective permittivity, in a MechanismList. It then evaluates a
    ''' ModelSupport built from an expanded snapshot of the form that includes ArchiveDoc. Any error
    ''' report is shown, but the matrix is still returned.
    ''' </summary>
    Private Function GetPlotSParams() As RealMatrix
        ' The list is computed once here only for its row count, then again to fill the vector.
        Dim myFrequencyList As RealMatrix = New RealMatrix(FrequencyList(ValInternational(StartFrequency.Text), ValInternational(StopFrequency.Text), ValInternational(StepFrequency.Text)).NRows, 1, "")
        myFrequencyList.Fill(FrequencyList(ValInternational(StartFrequency.Text), ValInternational(StopFrequency.Text), ValInternational(StepFrequency.Text)))
        Dim myMechanismList As MechanismList = New MechanismList(myFrequencyList, ValInternational(EpsEffR.Text), ValInternational(EpsEffI.Text), False, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)
        Dim myXMLDoc As New XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Nothing, "MenuItem", myXMLDoc, Nothing, Me.ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        CustomFormControls.MenuModule.ExpandXMLMenu(myXMLDoc, False)
        Dim myModel As CustomFormControls.ModelSupport = New CustomFormControls.ModelSupport(myXMLDoc, DLLPath, -1)
        ' Nine columns hold frequency plus the real and imaginary parts of the four two-port
        ' S-parameters. This prepared matrix is replaced by the one getSParams returns.
        Dim myMatrix As New RealMatrix(myMechanismList.FrequencyList.NRows, 9, ".s2p")
        myMatrix.Vector(1) = myMechanismList.FrequencyList
        myMatrix.InitializeAsSParams()
        myMatrix = myModel.getSParams(myMechanismList)
        If myMechanismList.ErrorReport <> "" Then
            MsgBox(myMechanismList.ErrorReport, MsgBoxStyle.Exclamation, "Uncertainty Calculator Error Report")
        End If
        Return myMatrix
    End Function

    ''' <summary>
    ''' One handler for seven text boxes: any edit to frequencies, permittivity, Monte Carlo count
    ''' or results directory revalidates the form.
    ''' </summary>
    Private Sub StartFrequency_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EpsEffI.TextChanged, EpsEffR.TextChanged, StartFrequency.TextChanged, StopFrequency.TextChanged, StepFrequency.TextChanged, NumberMonteCarloSimulations.TextChanged, ResultsDirectory.TextChanged
        CheckFrequencies()
    End Sub
    ''' <summary>
    ''' Runs the checks in order, and the first failure sets the status text and skips the rest.
    ''' Plot, Save and Calibrate are enabled only when everything passes, including a saved menu
    ''' file that exists and all listed input files. Nothing is done while change handling is
    ''' suspended.
    ''' </summary>
    Private Sub CheckFrequencies()
        If SuspendChangeHandler Then Exit Sub
        Dim myOK As Boolean = True
        Me.ToolStripStatusLabel1.Text = ""
        If Not IsNumericInternational(StartFrequency.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Start frequency is not numeric"
        If myOK Then If ValInternational(StartFrequency.Text) <= 0 Then myOK = False : Me.ToolStripStatusLabel1.Text = "Start frequency < 0"
        If myOK Then If Not IsNumericInternational(StopFrequency.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Stop frequency is not numeric"
        ' Stop must be strictly above start: start 1 with stop 1 fails.
        If myOK Then If ValInternational(StopFrequency.Text) <= ValInternational(StartFrequency.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Stop frequency <= 0"
        If myOK Then If Not IsNumericInternational(StepFrequency.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Step frequency is not numeric"
        If myOK Then If ValInternational(StepFrequency.Text) <= 0 Then myOK = False : Me.ToolStripStatusLabel1.Text = "Step frequency <= 0"
        If myOK Then If Not IsNumericInternational(EpsEffR.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Eps not numeric"
        If myOK Then If Not IsNumericInternational(EpsEffI.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Eps not numeric"
        ' The imaginary part of the permittivity must be zero or negative, so -0.01 passes and
        ' 0.01 fails.
        If myOK Then If ValInternational(EpsEffI.Text) > 0 Then myOK = False : Me.ToolStripStatusLabel1.Text = "Im(Eps) > 0"
        If myOK Then If Not IsNumericInternational(NumberMonteCarloSimulations.Text) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations not numeric"
        ' A count of 0 passes this check; only negative counts fail.
        If myOK Then If ValInternational(NumberMonteCarloSimulations.Text) < 0 Then myOK = False : Me.ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations <= 0"
        If myOK Then If Me.MenuFile = "" Then myOK = False : Me.ToolStripStatusLabel1.Text = "No Menu file saved"
        If myOK Then If Not My.Computer.FileSystem.FileExists(Me.MenuFile) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Menu file does not exist"
        If myOK Then If Not flvHorizFiles.AllFilesExist(Nothing, False) Then myOK = False : Me.ToolStripStatusLabel1.Text = "Input file missing"
        Me.PlotToolStripMenuItem.Enabled = myOK
        Me.SaveToolStripMenuItem3.Enabled = myOK
        Me.CalibrateToolStripMenuItem.Enabled = myOK
        If myOK Then
            ' When the override is checked, the status shows the chosen folder. Otherwise it shows
            ' the default folder, which is derived from the menu file by UpdateResultsDirectory.
            If Me.SelectResultsDirectoryToolStripMenuItem.Checked Then
                Me.ToolStripStatusLabel1.Text = "Ready to run in override directory " & ResultsDirectory.Text
            Else
                If Me.ResultsDirectory.Text = "" Then
                    Me.ToolStripStatusLabel1.Text = "Ready to run in default directory."
                Else
                    Me.ToolStripStatusLabel1.Text = "Ready to run in default directory " & ResultsDirectory.Text
                End If
            End If
        End If
        If myOK Then
            Me.ToolStripStatusLabel1.ForeColor = Color.Black
        Else
            Me.ToolStripStatusLabel1.ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Opens a parameter viewer and loads every row of the mechanisms list into it. The viewer is
    ''' shown before the files are added.
    ''' </summary>
    Private Sub LoadModelParametersIntoParameterViewerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAllModelParametersToolStripMenuItem.Click
        'Read XML menu and if one file time, load it into the parameter viewer
        Dim MyItemCount As Integer = Me.flvHorizFiles.Items.Count
        If MyItemCount <= 0 Then Exit Sub
        Dim PV As New ParameterViewer.ParameterViewer
        PV.Show()
        For int1 As Integer = 0 To MyItemCount - 1
            ' A row with no Tag is taken as a file path and skipped when that file does not exist.
            ' A row whose Tag holds an archive XmlElement is first written to a file, and that
            ' file is loaded instead.
            If Me.flvHorizFiles.Items(int1).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(Me.flvHorizFiles.Items(int1).SubItems(1).Text) Then
                    PV.AddFileToParameterViewer(Me.flvHorizFiles.Items(int1).SubItems(1).Text)
                End If
            Else
                Dim MySrcFile As String = CustomFormControls.CallSubordinates.MakeFileFromXMLFragement(CType(Me.flvHorizFiles.Items(int1).SubItems(1).Tag, XmlElement), "")
                PV.AddFileToParameterViewer(MySrcFile)
            End If
        Next int1
    End Sub
    ''' <summary>
    ''' Trims the results directory text and, unless the user has chosen an override, derives the
    ''' text from the menu file. If there is no menu file yet, a save is started first; if that is
    ''' cancelled, the typed text is kept. It creates the folder only when asked. It returns True
    ''' when a path is set, whether or not the folder exists.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        Dim ResultsDirString As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim
        If Not Me.SelectResultsDirectoryToolStripMenuItem.Checked Then 'So update the string if necessary
            If Me.MenuFile = "" Then Me.SaveNow(False)
            If Me.MenuFile <> "" Then
                ' Only the file name has its dots replaced. For example, "C:\work\line.model"
                ' gives "C:\work\line_model_Results".
                ResultsDirString = System.IO.Path.GetDirectoryName(Me.MenuFile) & "\" & System.IO.Path.GetFileName(Me.MenuFile).Replace(".", "_") & "_Results"
            End If
            If ResultsDirString = "" Then ResultsDirString = ResultsDirectory.Text.Trim
            ResultsDirectory.Text = ResultsDirString
        End If
        If CreateDirectory AndAlso (ResultsDirectory.Text <> "") AndAlso (Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text)) Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
        End If
        Return (ResultsDirectory.Text <> "")
    End Function

    ''' <summary>
    ''' Checking the override asks for a folder and puts it in the results box. Unchecking falls
    ''' back to the derived default folder without creating it. Cancelling the dialog returns before
    ''' the results text or the status is refreshed.
    ''' </summary>
    Private Sub SelectResultsDirectoryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectResultsDirectoryToolStripMenuItem.CheckedChanged
        If SuspendChangeHandler Then Exit Sub
        If SelectResultsDirectoryToolStripMenuItem.Checked Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
        End If
        UpdateResultsDirectory(False)
        CheckFrequencies()
    End Sub

    ''' <summary>
    ''' Runs the framework on the current menu. The form is snapshotted with ArchiveDoc but not
    ''' expanded, and the snapshot is passed to FrameworkDriver under the menu file's name without
    ''' extension. Progress comes back through UpdateToolStrip.
    ''' </summary>
    Private Sub CalibrateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateToolStripMenuItem.Click
        If Not UpdateResultsDirectory(True) Then
            Me.ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If
        Me.ToolStripStatusLabel1.Text = "Initializing XML database."
        ToolStripProgressBar1.Value = 0
        Application.DoEvents()
        Dim myDoc As New XmlDocument
        CustomFormControls.MenuModule.SaveMenu(Me, Me.MenuStrip1, Nothing, "MenuItem", myDoc, Nothing, Me.ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
        Dim myDF As New FrameworkDriver(New ToolStripDelegate(AddressOf UpdateToolStrip), Me.DLLPath, False, Me.MenuFile)
        myDF.CalculatePostProcessorResult(myDoc, System.IO.Path.GetFileNameWithoutExtension(Me.MenuFile), "", 0, 0, -1)
    End Sub
    ''' <summary>
    ''' The maximum is set before the value, so a value above the old maximum is accepted. DoEvents
    ''' lets the window repaint between progress reports during the run.
    ''' </summary>
    Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        Application.DoEvents()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Rereads parameter values for plain menus; archives are refused with a message.
    ''' </summary>
    Private Sub RefreshListedValuesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshListedValuesToolStripMenuItem.Click
        If (InStr(myExtension, "_archive") = 0) Then 'Update parameters in list
            flvHorizFiles.RefreshParameterList()
        Else
            MsgBox("Cannot refresh values for archive files.", MsgBoxStyle.Information, "Model")
        End If
    End Sub

End Class
