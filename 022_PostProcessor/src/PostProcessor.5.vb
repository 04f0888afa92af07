Imports UncertaintyFrameworkDriver
Imports System.Xml

Partial Public Class PostProcessor
    Inherits System.Windows.Forms.Form

    ' This part of the Post Processor is reserved specifically to interface with MatLab.
    ' MatLab is done this way because there is no easy way to call an external calculator
    ' based on unknown inputs and outputs in the MatLab language.  (15? inputs and 7
    ' outputs of predetermined type unlike other programming languages).  It is not
    ' possible to pass in a string statement of unknown length. Therefore, the Post
    ' Processer writes a semi-template and the user fills in the information for all of
    ' data passing in and out.  The only formatting the user has to do is to make sure
    ' the inputs are in the correct units in (freq MHz, time us, etc) and the file names
    ' are correct for the output.  The post processor does this by writing out a series
    ' of MatLab code in the template that calls the Read_MUF_Binary input file and the
    ' appropriate Write_MUF_Binary output file for all of the inputs and outputs.  The
    ' user must place their calculations between the two sections and that is it.

    'Runs the calculation.
    Public Sub RunCalculation()
        ' Set the result data folders
        If Not UpdateResultsDirectory(True) Then
            ToolStripStatusLabel1.Text = "Error: Could not create result directory!"
            MsgBox("Could not create results directory!", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If

        Dim ModelsIndependent As Boolean = True
        Select Case ModelGroup.SelectedIndex
            Case 0 'Satistics
                ' These model type indices depend on results across files, so they cannot run on
                ' parallel threads. All other indices count as independent.
                If (ModelType.SelectedIndex = 14 Or ModelType.SelectedIndex = 15 Or ModelType.SelectedIndex = 16 Or ModelType.SelectedIndex = 17) Then ModelsIndependent = False
            Case 2 'Diagnotics
                If (ModelType.SelectedIndex = 2 Or ModelType.SelectedIndex = 3) Then ModelsIndependent = False
            Case 3 'De-embedding
                If (ModelType.SelectedIndex = 4 Or ModelType.SelectedIndex = 5 Or ModelType.SelectedIndex = 6) Then ModelsIndependent = False
            Case 4 'Calibration-Multiports
                If (ModelType.SelectedIndex = 0) Then ModelsIndependent = False
            Case 7 'File Operations
                If (ModelType.SelectedIndex = 4 Or ModelType.SelectedIndex = 13 Or ModelType.SelectedIndex = 14) Then ModelsIndependent = False
        End Select

        ' Cancel leaves everything unchanged. OK turns off the parallel option and runs serially.
        If RunCalculationsInParallel.Checked And Not ModelsIndependent Then
            If MsgBox("This processor cannot be run on parallel threads", MsgBoxStyle.OkCancel, "Post Processor") = MsgBoxResult.Cancel Then Exit Sub
            RunCalculationsInParallel.Checked = False
        End If

        ToolStripStatusLabel1.Text = "Initializing XML database."
        ToolStripProgressBar1.Value = 0
        ' DoEvents lets the status label and progress bar repaint before the long run starts.
        Application.DoEvents()

        ' Save menu
        Dim MenuDoc As New XmlDocument
        ' Nothing is passed because no file is being loaded here.
        Dim MenuFileLoaded As String = Nothing 'We aren't loading here, we can leave this as nothing
        ' The driver receives MenuDoc in memory instead of a file path to reload.
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFileLoaded, "MenuItem", MenuDoc, , ArchiveDoc, My.Application.Info.Version.ToString)

        ' Instanciate framework driver.
        Dim UpdateTcl As New CustomFormControls.ToolStripDelegate(AddressOf UpdateToolStrip)
        ' MenuFile is empty when the menu has not been saved yet.
        Dim FrmwrkDriver As New FrameworkDriver(UpdateTcl, DLLPath, False, MenuFile)
        ' Run the simulation
        FrmwrkDriver.CalculatePostProcessorResult(MenuDoc, IO.Path.GetFileNameWithoutExtension(MenuFile))
        ' The errors the run reported go to the error list, which is offered only when there are some.
        ErrorReportTextBox.Text = FrmwrkDriver.ErrorReport
        ViewErrorListToolStripMenuItem.Enabled = (ErrorReportTextBox.Text <> "")
    End Sub

    Private Sub AddUncertaintiesToCalibratedData(Optional ByVal XMLFileName As String = "C:\Data\UncertDemo\mTRL_LB_vnauncert_archive_Results\AddUncertaintyDemo.post_archive", Optional ByVal ResultsDirectory As String = "C:\Data\UncertDemo\mTRL_LB_vnauncert_archive_Results\AnritsuDemo", Optional ByVal CorrectedMeasurement As String = "C:\Data\UncertDemo\mTRL_LB_vnauncert_archive_Results\DUTs\THRULB_LB_Support\THRULB_LB_0.s2p_binary", Optional ByVal CorrectedMeasurementName As String = "Anritsu")

        ' Put correct results directory in archive.
        Dim ArchiveDoc = New XmlDocument
        ' This local ArchiveDoc hides the class field, which is left untouched. The edits below
        ' stay in memory, and the file on disk is only read.
        ArchiveDoc.Load(XMLFileName)
        Dim RootElement As XmlElement = ArchiveDoc.DocumentElement
        If Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory) Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory)
        End If
        ' SelectSingleNode returns Nothing for a missing node, so SetAttribute would throw. The
        ' archive must contain each of these paths.
        Dim repElement = DirectCast(RootElement.SelectSingleNode("MenuStripItems/SelectResultsDirectory"), XmlElement)
        repElement.SetAttribute("Checked", "True")
        repElement = DirectCast(RootElement.SelectSingleNode("MenuStripTextBoxes/ResultsDirectory"), XmlElement)
        repElement.SetAttribute("Text", ResultsDirectory)
        ' Replace names
        repElement = DirectCast(RootElement.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='0']"), XmlElement)
        repElement.SetAttribute("Text", CorrectedMeasurementName)
        repElement = DirectCast(RootElement.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='0']/SubItem[@Index='0']"), XmlElement)
        repElement.SetAttribute("Text", CorrectedMeasurementName)
        repElement = DirectCast(RootElement.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='0']/SubItem[@Index='1']"), XmlElement)
        repElement.SetAttribute("Text", CorrectedMeasurement)
        ' Replace relative file paths.  Assume only one file in flvMultipleMeasurement Sub Items.
        Dim replaceElement = DirectCast(repElement.FirstChild, XmlElement)
        If Not IsNothing(replaceElement) Then
            repElement.RemoveChild(replaceElement)
        End If

        ' Run the simulation
        Dim UpdateTcl As New CustomFormControls.ToolStripDelegate(AddressOf UpdateToolStrip)
        ' This uses UserDLL.dll beside the executable, not the DLLPath field.
        Dim Path As String = Application.StartupPath & "\UserDLL.dll"
        Dim FrmwrkDriver As New FrameworkDriver(UpdateTcl, Path, False, XMLFileName)
        FrmwrkDriver.CalculatePostProcessorResult(ArchiveDoc, IO.Path.GetFileNameWithoutExtension(XMLFileName))

    End Sub

    Public Sub StartNewMenu(ByVal ModelGroup_SelectedIndex As Integer, ByVal ModelType_SelectedIndex As Integer, Optional ByVal Comments As String = "")
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItem")
        Me.Text = "Post Processor"
        ' An empty MenuFile marks the menu as unsaved.
        MenuFile = ""

        ' Add items here
        ModelGroup.SelectedIndex = ModelGroup_SelectedIndex
        ModelType.SelectedIndex = ModelType_SelectedIndex
        DescriptionTextBox.Text = Comments

        Application.DoEvents()
    End Sub

    Public Sub SaveMenuHere(ByVal FileName As String)
        MenuFile = FileName
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", , , , My.Application.Info.Version.ToString)
        Me.Text = "Post Processor"

        ' With an empty name, the title stays plain and CurrentSaveDirectory keeps its old value.
        If MenuFile <> "" Then
            Me.Text = Me.Text & " - " & IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
        End If

        ' Reset supported frequencies
        CheckFrequencies()
        Application.DoEvents()
    End Sub

    Public WriteOnly Property SetExperimentName As String
        Set(ByVal value As String)
            ExperimentName.Text = value
        End Set
    End Property

    Public Sub StuffMainFile(ByVal MainFileName As String, ByVal Location As Integer)
        flvHorizFiles.AddToList(MainFileName, Location)
    End Sub

    Public Sub StuffMultipleMeasurementsFile(ByVal MMFileName As String)
        flvMultipleMeasurements.AddToList(MMFileName)
    End Sub


    Private Sub CreateMatLabTemplateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateMatLabTemplateToolStripMenuItem.Click
        ' This writes a semi-template for use by the user to write his own MatLab calculators.
        ' When the MatLab post processor is selected, the "MatLab template inputs" go into the FileExchange\Input folder in the templates folder. "MatLab template output" also goes in this folder. (all binary)
        ' Here we create a menu which will:
        '   Create a MatLab template script if one isn't already there.  If one already exists, add MUF specific file reading and writing code and open it in Wordpad.
        '   The template script then needs to point to the FileExchange\Input and FileExchange\Output folders.
        ' Save a register menu in the FileExchange\Output folder.
        ' Run the menu in the FileExchange\Output folder.
        ' Move the result files to the results directory and rename.

        ' Make sure the menu is saved.
        If MenuFile = "" Then
            ' An empty MenuFile means the menu was never saved. Cancel stops here.
            If MsgBox("You must save the post processor before continuing.", MsgBoxStyle.OkCancel, "Create MatLab Menu") = MsgBoxResult.Cancel Then Exit Sub
            SaveNow(True)
        End If

        ' Get the location of the first main file. That is where the file will save
        Dim StartingDirectory = flvHorizFiles.getItemFileName(0)

        SaveFileDialog2.Title = "Save MatLab Template"
        SaveFileDialog2.Filter = "MatLab File|*.m"
        ' The overwrite prompt is off because an existing file gets its own prompt below, which
        ' can keep the user's code.
        SaveFileDialog2.OverwritePrompt = False
        ' If the first slot does not name an existing file, the dialog falls back to the last save
        ' folder and a default name.
        If My.Computer.FileSystem.FileExists(StartingDirectory) Then
            SaveFileDialog2.InitialDirectory = IO.Path.GetDirectoryName(StartingDirectory)
            SaveFileDialog2.FileName = IO.Path.GetFileName(StartingDirectory)
        Else
            SaveFileDialog2.InitialDirectory = CurrentSaveDirectory
            SaveFileDialog2.FileName = "myMatLabCalculator.m"
        End If

        Dim SaveFileName As String
        Dim SaveFileResult As DialogResult = SaveFileDialog2.ShowDialog
        If SaveFileResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
        SaveFileName = SaveFileDialog2.FileName

        ' Create the new file if one doesn't exist
        Dim FirstTime As Boolean = False
        Dim SavedTail As String = Nothing
        ' Existing scripts are matched on this exact text. If it is changed, older scripts no
        ' longer yield a saved tail and can only be overwritten whole.
        Dim EndOfFilePrompt = "%%%% PUT YOUR CODE BELOW THIS LINE, FOLLOWED BY OUTPUT STATEMENTS. DO NOT CHANGE THIS LINE OR CODE ABOVE THIS LINE. %%%%"
        If My.Computer.FileSystem.FileExists(SaveFileName) Then
            Dim SavedCode = My.Computer.FileSystem.ReadAllText(SaveFileName)
            If InStr(SavedCode, EndOfFilePrompt) > 0 Then
                ' InStr and Mid are both 1-based, so this keeps everything after the marker. For
                ' example, a marker found at position 10 with length 120 keeps the text from
                ' position 130 on. The user's code below the marker is carried over this way.
                SavedTail = Mid(SavedCode, InStr(SavedCode, EndOfFilePrompt) + EndOfFilePrompt.Length)
            End If
            If IsNothing(SavedTail) Then
                SaveFileResult = MsgBox("The file " & IO.Path.GetFileName(SaveFileName) & " exists. Do you want to write over it?", MsgBoxStyle.OkCancel, "Post Processor MatLab")
                ' MsgBoxResult and DialogResult share the same values for Cancel, Yes and No, so
                ' these comparisons hold.
                If SaveFileResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Else
                SaveFileResult = MsgBox("The file " & IO.Path.GetFileName(SaveFileName) & " exists. Do you want to update the MUF header while keeping the main program?", MsgBoxStyle.YesNoCancel, "Post Processor MatLab")
                If SaveFileResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                ' No means a full overwrite: the old tail is dropped and only the fresh template
                ' is written.
                If SaveFileResult = Windows.Forms.DialogResult.No Then SavedTail = Nothing
            End If
        Else
            ' The one-space placeholder makes the file exist so it can take the first slot of the
            ' input list before the run.
            My.Computer.FileSystem.WriteAllText(SaveFileName, " ", True)
            FirstTime = True
        End If

        'Figure out what has been done.
        UserTextInput.Text = SaveFileName 'Necessary to write the file name to the first slot and fool the Post Processor.
        ' The script takes slot 0 as the main file. The loops below and in AddMatLabVariable skip
        ' index 0.
        flvHorizFiles.AddToList(SaveFileName, 0)
        CheckFrequencies()

        ' At this point, the template script has been written and saved to the FileExchange\Input folder.
        ' Create a menu which reflects the new script and run it.
        If Not OKtoRun Then 'should not happen, but just in case
            MsgBox("Cannot create an example until the Post Processor is ready to run!", MsgBoxStyle.Exclamation, "Post Processor: MatLab Initialization")
            ' Only a file created by this call is deleted. An existing user script is left alone.
            If FirstTime Then My.Computer.FileSystem.DeleteFile(SaveFileName)
            OKtoRun = True 'fall through
        Else

            ' Change the UserTextInput to the script file and run an example.
            My.Computer.FileSystem.DeleteFile(SaveFileName)

            ' Run a Monte Carlo with no sensativity check
            Dim SaveComboBox3 = ComboBox3.SelectedIndex
            Dim SaveSupress = SupressSensitivityAnalysis.Checked
            Dim SaveNumSim = NumberMonteCarloSimulations.Text
            ComboBox3.SelectedIndex = 3 'Monte Carlo Analysis
            SupressSensitivityAnalysis.Checked = True
            NumberMonteCarloSimulations.Text = "0"
            RunCalculation()
            ComboBox3.SelectedIndex = SaveComboBox3
            SupressSensitivityAnalysis.Checked = SaveSupress
            NumberMonteCarloSimulations.Text = SaveNumSim

            ' Okay! Now large parts of the script are written.  Time to fill in a template.
            Using SW As New IO.StreamWriter(SaveFileName)
            SW.WriteLine("%% MatLab Main Program Template")
            SW.WriteLine("")
            SW.WriteLine("clear all;")
            SW.WriteLine("clc;")
            SW.WriteLine("")
            SW.WriteLine("%Read parameters from list")
            SW.WriteLine("MUFParameters = Read_MUF_Binary('FileExchange\Input\MatLabParameters.variables_binary');  %Format: Index value")
            SW.WriteLine("")
            SW.WriteLine("%Read input times or frequencies")
            SW.WriteLine("InputList = Read_MUF_Binary('FileExchange\Input\InputList.variables_binary');  %Format: Index Freq (GHz) -OR- Index Time (ns)")
            SW.WriteLine("")
            SW.WriteLine("%Read suggestion for output times or frequencies. Most times you will ignore these and just use the input frequencies or times.")
            SW.WriteLine("SuggestedOutputList = Read_MUF_Binary('FileExchange\Input\SuggestedOutputList.variables_binary');  %Format:  Index Freq (GHz) -OR- Index Time (ns)")
            SW.WriteLine("")
            SW.WriteLine("%Input Matrix Formats")
            SW.WriteLine("%Freq in GHz, time in ns, re/im format for values")
            SW.WriteLine("%.s1p file: Freq S11 (3 columns)")
            SW.WriteLine("%.s2p file: Freq S11 S21 S12 S22 (9 columns)")
            SW.WriteLine("%.s3p file: Freq S11 S12 S13 S21 S22 S23 S31 S32 S33")
            SW.WriteLine("%.s4p file: Freq S11 S12 S13 S14 S21 S22 S23 S31 ...")
            SW.WriteLine("%.w2p file: Freq a1_1 b1_1 a2_1 b2_1 a1_2 b1_2 a2_2 b2_2 (17 columns)")
            SW.WriteLine("%.complex file: Freq re im re im ....")
            SW.WriteLine("%.power file: Freq P_mW 0")
            SW.WriteLine("%.voltage file: Freq volts 0")
            SW.WriteLine("%.current file: Freq amps 0")
            SW.WriteLine("%.waveform file: Freq value 0")
            SW.WriteLine("")
            SW.WriteLine("%Read matrix inputs from main list")
            ' This lists the folder only after RunCalculation, so it sees the files that run left
            ' in FileExchange\Input next to the script. GetFiles throws if that folder does not
            ' exist.
            Dim ListOfInputFiles = My.Computer.FileSystem.GetFiles(IO.Path.GetDirectoryName(SaveFileName) & "\FileExchange\Input", FileIO.SearchOption.SearchTopLevelOnly, "*.*")
            Dim ListOfHorizFiles = flvHorizFiles.NameList
            If ListOfHorizFiles.Count > 1 Then
                ' Index 0 holds the script itself (added above), so inputs start at 1. Entry i is
                ' matched to MatLabMatrix(i+1); for example, list entry 1 is read from
                ' MatLabMatrix2.
                For i = 1 To ListOfHorizFiles.Count - 1
                    For Each filetoken In ListOfInputFiles
                        If IO.Path.GetFileNameWithoutExtension(filetoken).ToLower = ("MatLabMatrix" & (i + 1).ToString).ToLower Then
                            ' Get a valid MatLab variable name from the current unit.
                            Dim newvar As String = ListOfHorizFiles(i).Replace(".", "").Replace("\", "").Replace("/", "").Replace("?", "").Replace(":", "").Replace("*", "").Replace("""", "").Replace("<", "").Replace(">", "").Replace("|", "").Replace(" ", "")
                            newvar = newvar.Replace("+", "").Replace("=", "").Replace("&", "").Replace("$", "").Replace("#", "").Replace("@", "").Replace("'", "").Replace("!", "").Replace("`", "").Replace("~", "").Replace("-", "")
                            newvar = newvar.Replace("{", "").Replace("}", "").Replace("[", "").Replace("]", "").Replace(";", "").Replace(",", "")
                            ' If every character was stripped, a numbered name keeps the
                            ' assignment well-formed. For example, entry 2 becomes
                            ' MatLabInputMatrix3.
                            If newvar.Length = 0 Then
                                newvar = "MatLabInputMatrix" & (i + 1).ToString
                            End If

                            SW.WriteLine(newvar & " = Read_MUF_Binary('FileExchange\Input\" & IO.Path.GetFileName(filetoken) & "');  %see format examples above")
                        End If
                    Next
                Next
            End If
            SW.WriteLine("")
            SW.WriteLine("%Read matrix inputs from multiple-input list")
            ' This default is used when no MatLabMultipleInputMatrix1 file is found. The extension
            ' of file 1 is reused for every n, so all multiple-input files must share it.
            Dim TheExtension As String = ".s2p_binary"
            If ListOfInputFiles.Count > 0 Then
                For Each filetoken In ListOfInputFiles
                    If IO.Path.GetFileNameWithoutExtension(filetoken).ToLower = ("MatLabMultipleInputMatrix1").ToLower Then TheExtension = IO.Path.GetExtension(filetoken).ToLower
                Next
            End If
            ' Index 13 is the one-item-at-a-time mode (set by OneMultipleinputItemAtATime), and 14
            ' the all-at-once mode (set by AllMultipleinputItemsAtOnce).
            If ModelType.SelectedIndex = 13 Then
                SW.WriteLine("MatLabMultipleInputMatrix = Read_MUF_Binary('FileExchange\Input\MatLabMultipleInputMatrix1" & TheExtension & "');  %Read a single file at a time from the multiple input list")
            Else
                SW.WriteLine("n = 1;  %Read all fo the input matrices at once.")
                ' The generated loop stops at the first missing number, so a gap in the numbering
                ' hides every later file.
                SW.WriteLine("while exist(strcat('FileExchange\Input\MatLabMultipleInputMatrix', num2str(n), '" & TheExtension & "'), 'file') == 2")
                SW.WriteLine("  X = Read_MUF_Binary(strcat('FileExchange\Input\MatLabMultipleInputMatrix', num2str(n), '" & TheExtension & "'));  %Read in the next file")
                SW.WriteLine("  X_all{n} = X;")
                SW.WriteLine("  n = n + 1;")
                SW.WriteLine("end")
            End If
            SW.WriteLine("")
            SW.WriteLine("%Sample Output Statement")
            SW.WriteLine("%Put as many of these as you would like after the calculations")
            SW.WriteLine("%File extentions must be .complex_binary, .power_binary, .snp_binary, etc.")
            SW.WriteLine("")
            SW.WriteLine("%cnt = Write_MUF_Binary('FileExchange\Output\FluidEpsEff.complex_binary',FluidEpsEff);")
            SW.WriteLine("")
            SW.WriteLine(EndOfFilePrompt)
            SW.WriteLine("")
            ' Only the text after the marker survives an update. Everything above it is
            ' regenerated from the current inputs.
            If Not IsNothing(SavedTail) Then
                SW.Write(SavedTail)
            End If
            SW.Close()
            End Using

            ' This opens the script with the program Windows associates with .m files.
            Process.Start(SaveFileName)
            Application.DoEvents()

            'Figure out what has been done.
            CheckFrequencies()
            Application.DoEvents()

        End If

    End Sub

    Public Sub AddMatLabVariable(ByVal NameFromUser As String)

        ' The prompt text itself is treated as no name.
        If NameFromUser = "Name to add to list" Then
            MsgBox("Pick a name before trying to add it!", MsgBoxStyle.Exclamation, "PostProcessor")
            Return
        End If

        'Remove unvalid characters.
        Dim newvar As String = NameFromUser.Replace(".", "").Replace("\", "").Replace("/", "").Replace("?", "").Replace(":", "").Replace("*", "").Replace("""", "").Replace("<", "").Replace(">", "").Replace("|", "").Replace(" ", "")
        newvar = newvar.Replace("+", "").Replace("=", "").Replace("&", "").Replace("$", "").Replace("#", "").Replace("@", "").Replace("'", "").Replace("!", "").Replace("`", "").Replace("~", "").Replace("-", "")
        newvar = newvar.Replace("{", "").Replace("}", "").Replace("[", "").Replace("]", "").Replace(";", "").Replace(",", "")

        ' A name made only of stripped characters ends up empty and is refused.
        If newvar <> "" Then

            ' Make sure the new name is unique in the input list.
            Dim items = flvHorizFiles.NameList
            Dim goodname As Boolean = True
            ' Index 0 is skipped, and the comparison ignores case, so names differing only in case
            ' count as duplicates.
            If items.Count > 1 Then
                For i = 1 To items.Count - 1
                    If items(i).ToLower = newvar.ToLower Then goodname = False
                Next
            End If
            If goodname Then
                flvHorizFiles.AddSingleName(newvar)
            Else
                MsgBox("Set a unique MatLab variable name for each new entry before trying to add it!", MsgBoxStyle.Exclamation, "PostProcessor")
            End If
        Else
            MsgBox("Set a MatLab variable name with no spaces or special characters before trying to add it!", MsgBoxStyle.Exclamation, "PostProcessor")
        End If

    End Sub

    ''' <summary>
    ''' Click and DoubleClick share this handler, so both select the same mode.
    ''' </summary>
    Private Sub SelectMatLabPostProcessorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OneMultipleinputItemAtATimeToolStripMenuItem.Click, OneMultipleinputItemAtATimeToolStripMenuItem.DoubleClick
        ModelGroup.SelectedIndex = 7
        ModelGroupSetup(False)
        ModelType.SelectedIndex = 13

        flvHorizFiles.IsMatLabPostProcessor = True
        ' The instructions appear only while MatLabInstructionsShow is True. After the first
        ' showing they are suppressed.
        If MatLabInstructionsShow Then
            MsgBox(MatLabInstructions, MsgBoxStyle.Information, "MatLab Post Processor")
            MatLabInstructionsShow = False
        End If
    End Sub

    Private Sub SelectMatLabPostProcessorallMultipleinputItemsAtOnceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllMultipleinputItemsAtOnceToolStripMenuItem.Click, AllMultipleinputItemsAtOnceToolStripMenuItem.DoubleClick
        ModelGroup.SelectedIndex = 7
        ModelGroupSetup(False)
        ModelType.SelectedIndex = 14
        flvHorizFiles.IsMatLabPostProcessor = True
        If MatLabInstructionsShow Then
            MsgBox(MatLabInstructions, MsgBoxStyle.Information, "MatLab Post Processor")
            MatLabInstructionsShow = False
        End If
    End Sub

    Private Sub MatLabHelpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MatLabHelpToolStripMenuItem.Click
        Dim helpPath As String = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, helpPath, HelpNavigator.TopicId, "107")
    End Sub

    Private Sub AddToInputListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToInputListToolStripMenuItem.Click, AddToInputListToolStripMenuItem.DoubleClick
        MatLabVariable.ShowDialog()
    End Sub

    Private Sub SelectMatLabPostProcessorToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MatLabToolStripMenuItem.Click, MatLabToolStripMenuItem.DoubleClick, SelectMatLabPostProcessorToolStripMenuItem1.Click, SelectMatLabPostProcessorToolStripMenuItem1.DoubleClick
        If MatLabInstructionsShow Then
            MsgBox(MatLabInstructions, MsgBoxStyle.Information, "MatLab Post Processor")
            MatLabInstructionsShow = False
        End If
    End Sub

    Private Sub RunMatLabPostProcessorToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RunMatLabPostProcessor.Click
        RunCalculation()
    End Sub

End Class
