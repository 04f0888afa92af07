Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports CustomFormControls
Imports CustomFormControls.MenuModule
Imports CustomFormControls.VariableDescriptions
Imports CustomFormControls.CustomForms
Imports Complex_Number_Class
Imports System.Math
Imports alglib

Imports ZedGraph
Imports System.Resources
Imports System.Xml

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Update the select data choices for the various options like S11, S12,
    ''' Should be called after change of data type, and after opening of a file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateComboBox()
        ' With no main file listed (an empty menu) there is nothing to choose from.
        If flvMeasSParams.Items.Count = 0 Then Exit Sub
        Dim myExtension As String = Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text.ToLower)
        ' ".s2p_binary" and ".s2p" give the same choices.
        myExtension = myExtension.Replace("_binary", "")
        ' For multimatrix templates, the base extension of the contained real matrix replaces the
        ' file's own extension. An empty result keeps ".mdif", ".mdf" or ".xnp".
        If myExtension.ToLower = ".mdif" Or myExtension.ToLower = ".mdf" Or myExtension.ToLower = ".xnp" Then
            ReadMDIFTemplate(myExtension)
            Dim myNewExtension = BaseExtensionMDIFRealMatrix()
            If myNewExtension <> "" Then
                myExtension = myNewExtension
            End If
        End If
        ' Selection is cleared before the items are replaced and again afterwards, so no index
        ' from the old list is left pointing at a different parameter in the new one.
        SParamSelectComboBox.SelectedIndex = -1
        Select Case myExtension
            Case ".complex"
                If IsNothing(myMDIFtemplate) Then
                    NPortsTextBox.Text = "Complex"
                    SParamSelectComboBox.Items.Clear()
                    ' A column count of zero means a single unnamed complex column.
                    If myComplexNCols > 0 Then ' A non-mdif file containing complex numbers
                        For i = 1 To myComplexNCols
                            SParamSelectComboBox.Items.Add("Complex value " + i.ToString)
                        Next i
                    Else ' Assume a singe column complex data file for now
                        SParamSelectComboBox.Items.Add("Complex value")
                    End If
                Else
                    NPortsTextBox.Text = "Complex"
                    SParamSelectComboBox.Items.Clear()
                    Dim myBlockNumber = MDIF_BolckNumber()
                    Dim myName = myMDIFtemplate.BlockMatrix(myBlockNumber).getMatrixNames
                    If myComplexNCols > 0 Then ' A non-mdif file containing complex numbers
                        For i = 1 To myComplexNCols
                            ' Matrix names are read from index 1 up to myComplexNCols.
                            SParamSelectComboBox.Items.Add(myName(i))
                        Next i
                    Else ' Assume a singe column complex data file for now
                        SParamSelectComboBox.Items.Add("Complex value")
                    End If

                End If
            Case ".waveform"
                NPortsTextBox.Text = "Waveform"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("Waveform")
            Case ".power"
                NPortsTextBox.Text = "Power (mW)"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("Power (mW)")
            Case ".voltage"
                NPortsTextBox.Text = "Voltage"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("Voltage")
            Case ".current"
                NPortsTextBox.Text = "Current"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("Current")
            Case ".variables"
                NPortsTextBox.Text = "Variables"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("Variables")
            Case ".s1p"
                NPortsTextBox.Text = "1 port"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("S11")
            Case ".s2p", ".raw", ".nrm"
                NPortsTextBox.Text = "2 port"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("S11")
                SParamSelectComboBox.Items.Add("S21")
                SParamSelectComboBox.Items.Add("S12")
                SParamSelectComboBox.Items.Add("S22")
                ' For 2-port files the four S parameters must stay at indices 0 to 3 in this
                ' order, because SaveIQHere selects them by index.
                SParamSelectComboBox.Items.Add("U")
                SParamSelectComboBox.Items.Add("h21")
                SParamSelectComboBox.Items.Add("MSG")
                SParamSelectComboBox.Items.Add("Gmax")
            Case ".switch"
                NPortsTextBox.Text = "2 port"
                SParamSelectComboBox.Items.Clear()
                SParamSelectComboBox.Items.Add("S1")
                SParamSelectComboBox.Items.Add("S2")
            Case Else
                ' The shortest accepted name is ".s1p", four characters; anything shorter would
                ' leave no port count between ".s" and "p". For ".s4p", Mid gives "4", and 16
                ' entries are added in row order, S11, S12 up to S44.
                If Len(myExtension) > 3 Then
                    If Strings.Left(myExtension, 2) = ".s" And Strings.Right(myExtension, 1) = "p" And IsNumeric(Mid(myExtension, 3, Len(myExtension) - 3)) Then

                        NPortsTextBox.Text = Mid(myExtension, 3, Len(myExtension) - 3).ToString & " port"
                        Dim N As Integer = CInt(Val(Mid(myExtension, 3, Len(myExtension) - 3)))
                        SParamSelectComboBox.Items.Clear()
                        For i = 1 To N
                            For j = 1 To N
                                SParamSelectComboBox.Items.Add("S" + i.ToString + j.ToString)
                            Next
                        Next
                    End If

                    ' Wave files list an a and b entry per port for each drive, with the drive
                    ' count read from the file itself. For ".w2p" with NDrive 2 the list is a1_1,
                    ' b1_1, a2_1, b2_1, a1_2, b1_2, a2_2, b2_2.
                    If Strings.Left(myExtension, 2) = ".w" AndAlso Strings.Right(myExtension, 1) = "p" AndAlso IsNumeric(Mid(myExtension, 3, Len(myExtension) - 3)) Then
                        NPortsTextBox.Text = Mid(myExtension, 3, Len(myExtension) - 3).ToString & " port"
                        Dim N As Integer = CInt(Val(Mid(myExtension, 3, Len(myExtension) - 3)))
                        Dim myTempMatrix = New RealMatrix(1, 1, "")
                        ReadS(myTempMatrix, flvMeasSParams.Items(0).SubItems(1))
                        Dim NDrive = myTempMatrix.NDrive
                        SParamSelectComboBox.Items.Clear()
                        For k = 1 To NDrive
                            For i = 1 To N
                                SParamSelectComboBox.Items.Add("a" + i.ToString + "_" + k.ToString)
                                SParamSelectComboBox.Items.Add("b" + i.ToString + "_" + k.ToString)
                            Next
                        Next
                    End If
                End If

        End Select
        SParamSelectComboBox.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Respond to the save button.  Allow change of save file name
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub

    Private Sub SaveNow(ByVal SaveAs As Boolean)
        Dim FileExtension = "meas"
        Dim FileType = "Corrected Measurement"

        UpdateComboBox()
        If My.Computer.FileSystem.FileExists(MenuFile) = False Or SaveAs = True Then
            SaveFileDialog1.Title = "Save " & FileType & " menu."
            SaveFileDialog1.Filter = "Menu File|*." + FileExtension + "|Archive File|*." + FileExtension + "_archive"
            ' The filter index follows the current menu file's extension, so a file opened as an
            ' archive is offered as an archive again.
            If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.DefaultExt = FileExtension
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.DefaultExt = FileExtension + "_archive"
                SaveFileDialog1.FilterIndex = 2
            End If

            ' An overwrite prompt is shown whenever a file name is chosen in the dialog.
            SaveFileDialog1.OverwritePrompt = True
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If MenuFile <> "" Then
                    SaveFileDialog1.FileName = Path.GetFileName(MenuFile)
                End If
            End If

            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                Dim myDir = Path.GetTempPath.ToLower
                ' The match is a case-insensitive substring test against the temporary path. A
                ' menu opened from inside an archive lives there, and saving it in place would not
                ' update the archive.
                If InStr(SaveFileDialog1.FileName.ToLower, myDir) > 0 Then
                    If MsgBox("You are trying to save to the temporary directory." & vbNewLine & _
                    "The menu may have been created to allow you to browse an archive file." & vbNewLine & _
                    "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbNewLine & _
                    "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, FileType) = MsgBoxResult.Cancel Then Exit Sub
                End If
                MenuFile = SaveFileDialog1.FileName
            End If
        Else
            If InStr(Path.GetExtension(MenuFile).ToLower, "_archive") = 0 Then
                SaveFileDialog1.FilterIndex = 1
            Else
                SaveFileDialog1.FilterIndex = 2
            End If
            Dim myDir = Path.GetTempPath.ToLower
            If InStr(MenuFile.ToLower, myDir) > 0 Then
                If MsgBox("You are trying to save to the temporary directory." & vbNewLine & _
                "The menu may have been created to allow you to browse an archive file." & vbNewLine & _
                "If you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive." & vbNewLine & _
                "Do you wish to continue with the menu save?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, FileType) = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If
        ' When no dialog was shown, FilterIndex is set from the menu file's extension, so a
        ' plain Save keeps an archive as an archive.
        Select Case SaveFileDialog1.FilterIndex
            Case 1
                SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)
            Case 2, 3
                Dim TempDoc As New System.Xml.XmlDocument
                ' An archive is built in a separate document and saved. It is then reopened, so
                ' ArchiveDoc and the form reflect what was actually written to disk.
                SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", TempDoc, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, MenuFile)
                ExpandXMLMenu(TempDoc, True)
                TempDoc.Save(MenuFile)
                myOpenMenu(MenuFile)
        End Select

        ' The title always resets to the form type, and the file name is appended only when one is
        ' set.
        Me.Text = FileType
        If MenuFile <> "" Then
            Me.Text += " - " + Path.GetFileName(MenuFile)
            CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If

    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open Measurement menu."
        OpenFileDialog1.Filter = "Menu Files|*.meas|Archive|*.meas_archive"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then

            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            myOpenMenu(OpenFileDialog1.FileName)
        End If

    End Sub

    Public Sub myOpenMenu(ByVal FileName As String)

        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            ' The template is cleared so that UpdateComboBox reads it again for the newly loaded
            ' file.
            myMDIFtemplate = Nothing

            ' The flag is held only while the menu fills the form's controls, and is released even
            ' before the title is set.
            SuspendChangeHandler = True
            ArchiveDoc = OpenMenuReturnArchive(Me, MenuStrip1, MenuFile, True, "MenuItem", False, Nothing)
            SuspendChangeHandler = False

            Me.Text = "Corrected Measurement"

            If MenuFile <> "" Then
                Me.Text += " - " + Path.GetFileName(MenuFile)
                CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If

        ' These run even when the file does not exist, so the display is refreshed either way.
        AddNewImages()
        MainForm_SizeChanged1()
        AllOKToSave()
        Application.DoEvents()
    End Sub

    Private Sub AddNewImages()
        flvPerturbedSParams.AddImages()
        flvMonteCarloPerturbedSParams.AddImages()
        flvMeasSParams.AddImages()
        flvMeasurementConditions.AddImages()
        ' Plotting is attempted only when the lists are complete enough to save. The parameter
        ' choices are refreshed regardless.
        If AllOKToSave() Then
            UpdatePlot(True)

        End If
        UpdateComboBox()
        Application.DoEvents()
    End Sub

    Private Sub ArchiveToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If AllOKToSave() = True Then
            SaveFileDialog1.Title = "Save Archive"
            SaveFileDialog1.Filter = "Archive Files|*.meas_archive|All files|*.*"
            ' No overwrite prompt is shown for an archive save.
            SaveFileDialog1.OverwritePrompt = False
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
            End If

            If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", ArchiveDoc, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
                ExpandXMLMenu(ArchiveDoc, False)
                ArchiveDoc.Save(SaveFileDialog1.FileName)
            End If
        End If
    End Sub


    Private Sub ChangesEnabled(ByVal Enable As Boolean)
    End Sub
    Public Sub StartNewMenu(ByVal ProgramType As String, ByVal Version As String, ByVal FileName As String, Optional ByVal CreatedFromFileName As String = "")
        ' Plotting is held off while the lists are emptied and the form is reset.
        SupressPlotting = True
        NewMenu(Me, MenuStrip1, True, "MenuItem")
        ' NewMenu empties the lists; the unperturbed slot that StuffMainFile fills is set up again.
        flvMeasSParams.NameList = New String() {"Unperturbed"}
        ArchiveDoc = Nothing

        ChangesEnabled(True)
        Me.Text = "Corrected Measurement"
        MenuFile = ""
        ' Rows are removed from the end until none remain.
        Do While flvPerturbedSParams.Items.Count > 0
            flvPerturbedSParams.Items.RemoveAt(flvPerturbedSParams.Items.Count - 1)
        Loop

        Do While flvMonteCarloPerturbedSParams.Items.Count > 0
            flvMonteCarloPerturbedSParams.Items.RemoveAt(flvMonteCarloPerturbedSParams.Items.Count - 1)
        Loop

        ' The plot selectors stay disabled until data is loaded into the new menu.
        SelectCurvesComboBox.Enabled = False
        PlotTypeComboBox.Enabled = False
        SParamSelectComboBox.Enabled = False

        flvPerturbedSParams.AllowDrop = True
        flvMonteCarloPerturbedSParams.AllowDrop = True
        flvMeasSParams.AllowDrop = True
        flvPerturbedSParams.Enabled = True
        flvMonteCarloPerturbedSParams.Enabled = True
        flvMeasSParams.Enabled = True

        ' Creator details are recorded for the new menu: program, version, source file, time, this
        ' program's version and the current user name.
        CreatedByProgram.Text = ProgramType
        CreatedByVersion.Text = Version
        CreatedByFirstFileName.Text = FileName
        CreatedByUpdatedFileName.Text = FileName
        CreatedByDate.Text = DateTime.Now.ToString
        CreatedFromFirstFileName.Text = CreatedFromFileName
        CreatedFromUpdatedFileName.Text = CreatedFromFileName
        MyVersion.Text = My.Application.Info.Version.ToString
        CreatedByUserName.Text = Environment.UserName

        SupressPlotting = False
        Application.DoEvents()
    End Sub

    Public Sub SaveMenuHere(ByVal FileName As String)

        MenuFile = FileName
        ' The measurement name is set from the file name before the lists are refreshed, so the
        ' saved menu carries it.
        MeasurementName.Text = Path.GetFileNameWithoutExtension(MenuFile)

        ' Here we stuff all the display values into the FLV lists that
        ' contain the relevant fields.
        AddNewImages()
        ' Stuff the form values into the FLV lists

        AllOKToSave()

        SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, ArchiveDoc, My.Application.Info.Version.ToString, Nothing)

        Me.Text = "Corrected Measurement"
        If MenuFile <> "" Then
            Me.Text += " - " + Path.GetFileName(MenuFile)
            CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
            FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
        End If

        UpdateComboBox()

        AllOKToSave()
        Application.DoEvents()

    End Sub


    Public Sub SaveIQHere(ByVal FileNameNoExt As String)
        UpdateComboBox()

        AllOKToSave() ' need to tigger some things

        ' The extension comes from the first row's file name, so flvMeasSParams must already hold
        ' at least one row. A "_binary" suffix is stripped, so ".s2p_binary" is treated as ".s2p",
        ' matching UpdateComboBox.
        Dim myExtension As String = Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text.ToLower)
        myExtension = myExtension.Replace("_binary", "")
        If myExtension <> ".s2p" And myExtension <> ".raw" And myExtension <> ".nrm" Then
            Exit Sub
        End If

        SParamSelectComboBox.SelectedIndex = 0
        PlotTypeComboBox.SelectedIndex = 5
        SelectCurvesComboBox.SelectedIndex = 1
        ' This relies on the item order set in UpdateComboBox for 2-port files: indices 0 to 3 are
        ' S11, S21, S12, S22. That order is not row-major, so reordering those Add calls would
        ' mislabel every exported file.
        SaveDataToDisk(FileNameNoExt + "_S11_I.txt")
        PlotTypeComboBox.SelectedIndex = 6
        SaveDataToDisk(FileNameNoExt + "_S11_Q.txt")
        SParamSelectComboBox.SelectedIndex = 1
        PlotTypeComboBox.SelectedIndex = 5
        SelectCurvesComboBox.SelectedIndex = 1
        SaveDataToDisk(FileNameNoExt + "_S21_I.txt")
        PlotTypeComboBox.SelectedIndex = 6
        SaveDataToDisk(FileNameNoExt + "_S21_Q.txt")
        SParamSelectComboBox.SelectedIndex = 2
        PlotTypeComboBox.SelectedIndex = 5
        SelectCurvesComboBox.SelectedIndex = 1
        SaveDataToDisk(FileNameNoExt + "_S12_I.txt")
        PlotTypeComboBox.SelectedIndex = 6
        SaveDataToDisk(FileNameNoExt + "_S12_Q.txt")
        SParamSelectComboBox.SelectedIndex = 3
        PlotTypeComboBox.SelectedIndex = 5
        SelectCurvesComboBox.SelectedIndex = 1
        SaveDataToDisk(FileNameNoExt + "_S22_I.txt")
        PlotTypeComboBox.SelectedIndex = 6
        SaveDataToDisk(FileNameNoExt + "_S22_Q.txt")

        Dim myTempMatrix = New RealMatrix(1, 1, "")
        myTempMatrix.Read(FileNameNoExt + "_S11_I.txt", Nothing)
        Dim myReturnMatrix = New RealMatrix(myTempMatrix.NRows, 9, ".txt")
        myReturnMatrix.Vector(1) = myTempMatrix.Vector(1)
        myReturnMatrix.Vector(2) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)

        myTempMatrix.Read(FileNameNoExt + "_S11_Q.txt", Nothing)
        myReturnMatrix.Vector(3) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S21_I.txt", Nothing)
        myReturnMatrix.Vector(4) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S21_Q.txt", Nothing)
        myReturnMatrix.Vector(5) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S12_I.txt", Nothing)
        myReturnMatrix.Vector(6) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S12_Q.txt", Nothing)
        myReturnMatrix.Vector(7) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S22_I.txt", Nothing)
        myReturnMatrix.Vector(8) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        myTempMatrix.Read(FileNameNoExt + "_S22_Q.txt", Nothing)
        myReturnMatrix.Vector(9) = myTempMatrix.Vector(3) - myTempMatrix.Vector(2)
        ' No separator is added here. For FileNameNoExt "C:\data\run" this writes
        ' "C:\data\runsigmaIQ.txt", beside "C:\data\run_S11_I.txt".
        myReturnMatrix.Write(FileNameNoExt + "sigmaIQ.txt", Nothing)

    End Sub



    Public Sub StuffMainFile(ByVal MainFileName As String)
        ' Plotting is suppressed while the list is added to. The template is cleared so it is
        ' reread for the new main file.
        SupressPlotting = True
        flvMeasSParams.AddToList(MainFileName, 0)
        myMDIFtemplate = Nothing
        SupressPlotting = False
    End Sub

    Public Sub StuffCVFile(ByVal CVFileName As String, ByVal MechanismName As String, Optional ByVal Mechanismdof As Double = 0.0)
        ' Plotting is suppressed while the file is added.
        SupressPlotting = True
        flvPerturbedSParams.AddToList(CVFileName, MechanismName, Mechanismdof, -1, True)
        SupressPlotting = False
    End Sub


    Public Sub StuffMCFile(ByVal MCFileName As String)
        ' Plotting is suppressed while the file is added.
        SupressPlotting = True
        flvMonteCarloPerturbedSParams.AddToList(MCFileName, -1, True)
        SupressPlotting = False
    End Sub

    Public Sub StuffMCFiles(ByVal MCFileNames() As String)
        ' Plotting is suppressed once for the whole batch rather than per file.
        SupressPlotting = True
        flvMonteCarloPerturbedSParams.AddAllToList(MCFileNames)
        SupressPlotting = False
    End Sub

    Public Sub Run()
        Exit Sub
    End Sub

End Class
