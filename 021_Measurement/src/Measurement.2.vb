' Gathers an unperturbed measurement file, lists of perturbed and Monte Carlo perturbed
' measurements, and measurement-condition files. It then decides from the unperturbed file's type
' whether the set is complete and how plots should be labelled. On load the form fills the
' extension tables and builds four file lists that share one callback, then opens a file named on
' the command line if there is one. Every file added goes through CallWhenNewFileAdded, which
' reruns AllOKToSave. AllOKToSave loads the MDIF template once through ReadMDIFTemplate, and
' BaseExtensionMDIFRealMatrix with MDIF_BolckNumber lets the chosen block's data type override the
' file extension.
Imports System.IO
Imports Complex_Number_Class
Imports CustomFormControls

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

#Region "File Support"
#End Region

#Region "Setup"
    Private Sub ExplorerStyleViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The same delegate is handed to all four file lists, so an addition to any list comes
        ' back through CallWhenNewFileAdded.
        Dim MakeDelegate As New MakeDelegate(AddressOf CallWhenNewFileAdded)

        HelpProvider1.HelpNamespace = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"

        ' Indices 0 to 11 hold the fixed extensions, and the loop below writes indices 12 to 43,
        ' so FileExtensionsDUT needs at least 44 slots.
        FileExtensionsDUT(0) = ".raw"
        FileExtensionsDUT(1) = ".nrm"
        FileExtensionsDUT(2) = ".complex"
        FileExtensionsDUT(3) = ".waveform"
        FileExtensionsDUT(4) = ".variables"
        FileExtensionsDUT(5) = ".power"
        FileExtensionsDUT(6) = ".voltage"
        FileExtensionsDUT(7) = ".current"
        FileExtensionsDUT(8) = ".switch"
        FileExtensionsDUT(9) = ".mdif"
        FileExtensionsDUT(10) = ".xnp"
        FileExtensionsDUT(11) = ".mdf"
        For i As Integer = 1 To 16
            ' Each port count i fills two neighbouring slots: i = 1 writes index 12 (".s1p") and
            ' index 13 (".w1p"), and i = 16 writes index 42 (".s16p") and index 43 (".w16p").
            FileExtensionsDUT(11 + 2 * (i - 1) + 1) = ".s" + i.ToString + "p"
            FileExtensionsDUT(11 + 2 * (i - 1) + 2) = ".w" + i.ToString + "p"
        Next
        ' Uses the current X_Axis_Label, which AllOKToSave later replaces once the data type is
        ' known.
        InitializeGraphFP(X_Axis_Label, "Amplitude (dB)", MeasurementName.Text, False, 0, 0)

        flvPerturbedSParams = New FLV_VariableDetailsListMeas(FileExtensionsDUT)
        flvPerturbedSParams.Width = Panel1.Width
        flvPerturbedSParams.CallbackDelegate = MakeDelegate
        flvPerturbedSParams.ToolTipText = "List of perturbed measurements"
        flvPerturbedSParams.Text = "File View of the perturbed measurements"
        flvPerturbedSParams.Name = "PerturbedSParams"
        flvPerturbedSParams.Tag = "MenuItemNew"
        ' Duplicates are refused here and in the other two measurement lists, while the conditions
        ' list below accepts them.
        flvPerturbedSParams.AllowDuplicates = False
        flvPerturbedSParams.SetUpList()
        flvPerturbedSParams.AllowDrop = True
        Panel1.Controls.Add(flvPerturbedSParams)

        flvMonteCarloPerturbedSParams = New FLV_VariableDetailsList(FileExtensionsDUT, Nothing, Nothing, True)
        flvMonteCarloPerturbedSParams.Width = Panel2.Width
        flvMonteCarloPerturbedSParams.CallbackDelegate = MakeDelegate
        flvMonteCarloPerturbedSParams.ToolTipText = "List of MonteCarlo perturbed measurements"
        flvMonteCarloPerturbedSParams.Text = "File View of the Monte Carlo perturbed measurements"
        flvMonteCarloPerturbedSParams.Name = "MonteCarloPerturbedSParams"
        flvMonteCarloPerturbedSParams.Tag = "MenuItemNew"
        flvMonteCarloPerturbedSParams.AllowDuplicates = False
        flvMonteCarloPerturbedSParams.SetUpList()
        flvMonteCarloPerturbedSParams.AllowDrop = True
        Panel2.Controls.Add(flvMonteCarloPerturbedSParams)

        flvMeasSParams = New FLV_FixedDetailsList(FileExtensionsDUT, True)
        flvMeasSParams.Width = Panel3.Width
        flvMeasSParams.CallbackDelegate = MakeDelegate
        flvMeasSParams.ToolTipText = "The unperturbed measurement"
        flvMeasSParams.Text = "The unperturbed measurement"
        flvMeasSParams.UpdateToolTipText = False
        flvMeasSParams.Name = "MeasSParams"
        flvMeasSParams.AllowDuplicates = False
        flvMeasSParams.Tag = "MenuItemNew"
        flvMeasSParams.AllowDrop = True
        Panel3.Controls.Add(flvMeasSParams)
        ' Gives one fixed slot, named Unperturbed. ReadMDIFTemplate and AllOKToSave read
        ' Items(0).SubItems(1) as this file's path.
        flvMeasSParams.NameList = New String() {"Unperturbed"}

        Dim FileExtensionsDUTCond() As String
        ' The upper bound is 14 + 32 = 46, so there are 47 slots. The loop below fills indices 15
        ' to 46.
        ReDim FileExtensionsDUTCond(14 + 2 * 16)
        FileExtensionsDUTCond(0) = ".parameter"
        FileExtensionsDUTCond(1) = ".sumofparameters"
        FileExtensionsDUTCond(2) = ".complex"
        FileExtensionsDUTCond(3) = ".waveform"
        FileExtensionsDUTCond(4) = ".variables"
        FileExtensionsDUTCond(5) = ".meas"
        FileExtensionsDUTCond(6) = ".cascade"
        FileExtensionsDUTCond(7) = ".dcs2p"
        FileExtensionsDUTCond(8) = ".dcw1p"
        FileExtensionsDUTCond(9) = ".dcw2p"
        FileExtensionsDUTCond(10) = ".dcw3p"
        FileExtensionsDUTCond(11) = ".dcw4p"
        FileExtensionsDUTCond(12) = ".power"
        FileExtensionsDUTCond(13) = ".voltage"
        FileExtensionsDUTCond(14) = ".current"
        For i As Integer = 1 To 16
            ' For i = 1 this writes indices 15 and 16, and for i = 16 it writes 45 and 46, the
            ' last slot.
            FileExtensionsDUTCond(14 + 2 * (i - 1) + 1) = ".s" + i.ToString + "p"
            FileExtensionsDUTCond(14 + 2 * (i - 1) + 2) = ".w" + i.ToString + "p"
        Next
        flvMeasurementConditions = New FLV_FixedDetailsList(FileExtensionsDUTCond, True)
        flvMeasurementConditions.Width = Panel4.Width
        flvMeasurementConditions.CallbackDelegate = MakeDelegate
        flvMeasurementConditions.ToolTipText = "The measurement conditions"
        flvMeasurementConditions.Text = "The measurement conditions"
        flvMeasurementConditions.UpdateToolTipText = False
        flvMeasurementConditions.Name = "MeasurementConditionsList"
        ' Accepts duplicates, so one file may fill several named condition slots.
        flvMeasurementConditions.AllowDuplicates = True
        flvMeasurementConditions.Tag = "MenuItemNew"
        flvMeasurementConditions.AllowDrop = True
        Panel4.Controls.Add(flvMeasurementConditions)

        PlotTypeComboBox.Items.Clear()
        PlotTypeComboBox.Items.Add("Decibels")
        PlotTypeComboBox.Items.Add("Linear magnitude")
        PlotTypeComboBox.Items.Add("Phase")
        PlotTypeComboBox.Items.Add("Real part")
        PlotTypeComboBox.Items.Add("Imaginary part")
        PlotTypeComboBox.Items.Add("In-phase component")
        PlotTypeComboBox.Items.Add("Quadrature component")

        ' These stay disabled until AllOKToSave finds a complete set.
        SParamSelectComboBox.Enabled = False
        PlotTypeComboBox.Enabled = False
        SelectCurvesComboBox.Enabled = False
        SmithFrequency.Enabled = False

        ' Must be cleared before the command-line load below, because AllOKToSave returns False at
        ' once while SuspendChangeHandler is True.
        SuspendChangeHandler = False
        Dim myLine As String = ""
        ' Joins the arguments with single spaces, which rebuilds a path that was split at its
        ' spaces. For example, "C:\My" and "Data\a.s2p" become "C:\My Data\a.s2p".
        For Each myArg As String In My.Application.CommandLineArgs
            If myLine <> "" Then myLine &= " "
            myLine &= myArg
        Next
        If My.Computer.FileSystem.FileExists(myLine) Then
            ' Removing "_archive" sends ".meas_archive" files to myOpenMenu as well. Any other
            ' existing file is taken as the unperturbed measurement, and the measurement is named
            ' after it.
            If Path.GetExtension(myLine).ToLower.Replace("_archive", "") = ".meas" Then
                myOpenMenu(myLine)
            Else
                StuffMainFile(myLine)
                MeasurementName.Text = Path.GetFileNameWithoutExtension(myLine)
                UpdateComboBox()
                AllOKToSave()
                AddNewImages()
            End If
        End If
        ' The layout is resized last, whether or not a file was opened.
        MainForm_SizeChanged1()
    End Sub

    ''' <summary>
    ''' Slot i of the conditions list takes FillList(i), and empty entries leave their slot
    ''' unfilled. For example, {"a.s2p", "", "b.s2p"} fills slots 0 and 2.
    ''' </summary>
    Public Sub AddMeasurementConditions(ByVal NameList() As String, ByVal FillList() As String)

        flvMeasurementConditions.NameList = NameList
        For i As Integer = 0 To FillList.Count - 1
            If FillList(i) <> "" Then
                flvMeasurementConditions.AddToList(FillList(i), i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' When the file exists, its folder becomes the default save directory and the folder browser's
    ''' starting point. A non-Nothing archive element is copied into the temporary XML file.
    ''' </summary>
    Public Sub CallWhenNewFileAdded(ByVal FileName As String, ByVal ArchiveElement As Xml.XmlElement)
        If FileName <> "" Then
            If My.Computer.FileSystem.FileExists(FileName) Then
                CurrentSaveDirectory = Path.GetDirectoryName(FileName)
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory
            End If
        End If
        If ArchiveElement IsNot Nothing Then CallSubordinates.CreateXMLFragment(myTempFileName, myTempFileElement, ArchiveElement, "")
        ' With SupressPlotting set, the refresh and the completeness check are skipped, so they
        ' can wait until a batch of additions is done.
        If Not SupressPlotting Then
            UpdateComboBox()
            AllOKToSave()
        End If
        ' Lets the form handle pending events between successive additions.
        Application.DoEvents()
    End Sub

#End Region

#Region "System Readied"

    ''' <summary>
    ''' Loads the template only while myMDIFtemplate is Nothing, and only for .mdif, .mdf or .xnp
    ''' files. A Nothing tag means the subitem text is a file path read from disk; otherwise the tag
    ''' holds the archived XML element.
    ''' </summary>
    Private Sub ReadMDIFTemplate(ByVal BaseExtension As String)
        If IsNothing(myMDIFtemplate) Then
            If BaseExtension = ".mdif" Or BaseExtension = ".mdf" Or BaseExtension = ".xnp" Then
                If flvMeasSParams.Items(0).SubItems(1).Tag Is Nothing Then
                    myMDIFtemplate = New MDIF
                    myMDIFtemplate.Read(flvMeasSParams.Items(0).SubItems(1).Text)
                Else
                    Dim ArchivedFileSupport As New FileMeasurementSupport(ArchiveDoc, CType(flvMeasSParams.Items(0).SubItems(1).Tag, Xml.XmlElement))
                    myMDIFtemplate = ArchivedFileSupport.getMDIF
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a name is given, the unperturbed file passes its check and both
    ''' perturbed lists match its type. Along the way it sets the axis labels and port text, and
    ''' enables or disables the plot and save controls.
    ''' </summary>
    Private Function AllOKToSave() As Boolean
        If SuspendChangeHandler Then Return False
        Dim MeasSParamsOK As Boolean
        MeasSParamsOK = MeasurementName.Text <> ""
        MeasSParamsOK = MeasSParamsOK And flvMeasSParams.AllFilesExist(FileExtensionsDUT, True)
        Dim BaseFunctionExtension As String = ""
        Dim BaseMatrixExtension As String = ""
        If MeasSParamsOK Then
            BaseFunctionExtension = Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text.ToLower())
            ' Removing "_binary" makes ".s2p_binary" count as ".s2p".
            BaseFunctionExtension = BaseFunctionExtension.Replace("_binary", "")
            ReadMDIFTemplate(BaseFunctionExtension)
            ' When a template is loaded, the data type of the chosen block replaces the file
            ' extension for labelling; an empty result falls back to the file extension.
            Dim MatrixExtension As String = BaseExtensionMDIFRealMatrix()
            If MatrixExtension <> "" Then
                BaseMatrixExtension = MatrixExtension
            Else
                BaseMatrixExtension = BaseFunctionExtension
            End If
            RunPCAAnalysisToolStripMenuItem.Enabled = Not (BaseFunctionExtension = ".mdif" Or BaseFunctionExtension = ".mdf" Or BaseFunctionExtension = ".xnp")
            Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.Enabled = (BaseFunctionExtension = ".s2p" Or BaseFunctionExtension = ".s1p")
            ' The four two-port formats are interchangeable in the perturbed lists, so a .raw
            ' unperturbed file accepts .s2p perturbed files. Any other type requires the perturbed
            ' files to have exactly the same extension.
            If BaseFunctionExtension = ".s2p" Or BaseFunctionExtension = ".nrm" Or BaseFunctionExtension = ".raw" Or BaseFunctionExtension = ".switch" Then
                MeasSParamsOK = MeasSParamsOK And flvMonteCarloPerturbedSParams.AllFilesExist(New String() {".s2p", ".raw", ".nrm", ".switch"}, False)
                MeasSParamsOK = MeasSParamsOK And flvPerturbedSParams.AllFilesExist(New String() {".s2p", ".raw", ".nrm", ".switch"}, False)
            Else
                MeasSParamsOK = MeasSParamsOK And flvMonteCarloPerturbedSParams.AllFilesExist(New String() {BaseFunctionExtension}, False)
                MeasSParamsOK = MeasSParamsOK And flvPerturbedSParams.AllFilesExist(New String() {BaseFunctionExtension}, False)
            End If
            ' Waveform, voltage and current data get a time axis in ns, and variables get an index
            ' axis. Complex data from a template is labelled by the block's first matrix name, and
            ' everything else gets frequency in GHz.
            If BaseMatrixExtension <> ".waveform" And BaseMatrixExtension <> ".voltage" And BaseMatrixExtension <> ".current" Then
                If BaseMatrixExtension = ".variables" Then
                    X_Axis_Label = "Variable number"
                    X_Axis_Units = ""
                Else
                    If Not IsNothing(myMDIFtemplate) And BaseMatrixExtension = ".complex" Then
                        Dim BlockNumber As Integer = MDIF_BolckNumber()
                        Dim MatrixNames() As String = myMDIFtemplate.BlockMatrix(BlockNumber).getMatrixNames
                        ' InStr returns 0 when "freq" is absent, which counts as False, so any
                        ' other first name is used as the label with no units.
                        If InStr(MatrixNames(0).ToLower, "freq") Then
                            X_Axis_Label = "Frequency (GHz)"
                            X_Axis_Units = "GHz"
                        Else
                            X_Axis_Label = MatrixNames(0)
                            X_Axis_Units = ""
                        End If
                    Else
                        X_Axis_Label = "Frequency (GHz)"
                        X_Axis_Units = "GHz"
                    End If
                End If
            Else
                X_Axis_Label = "Time (ns)"
                X_Axis_Units = "ns"
            End If

        End If
        If MeasSParamsOK Then
            Select Case BaseMatrixExtension
                Case ".complex"
                    NPortsTextBox.Text = "Complex"
                Case ".waveform"
                    NPortsTextBox.Text = "Waveform"
                Case ".power"
                    NPortsTextBox.Text = "Power (mW)"
                Case ".voltage"
                    NPortsTextBox.Text = "Voltage"
                Case ".current"
                    NPortsTextBox.Text = "Current"
                Case ".variables"
                    NPortsTextBox.Text = "Variables"
                Case ".s1p"
                    NPortsTextBox.Text = "1 port"
                Case ".s2p", ".nrm", ".raw", ".switch"
                    NPortsTextBox.Text = "2 port"
                Case ".xnp"
                    NPortsTextBox.Text = "n port"
                Case Else
                    ' Reads N from ".sNp" or ".wNp". Mid starts at position 3 and takes Len - 3
                    ' characters, so ".s12p" (length 5) yields "12" and the text "12 port". An
                    ' extension that fits neither pattern leaves NPortsTextBox as it was.
                    If Len(BaseMatrixExtension) > 3 Then
                        If (Strings.Left(BaseMatrixExtension, 2) = ".s") And (Strings.Right(BaseMatrixExtension, 1) = "p") And IsNumeric(Mid(BaseMatrixExtension, 3, (Len(BaseMatrixExtension) - 3))) Then NPortsTextBox.Text = (Mid(BaseMatrixExtension, 3, (Len(BaseMatrixExtension) - 3))) & " port"
                        If (Strings.Left(BaseMatrixExtension, 2) = ".w") And (Strings.Right(BaseMatrixExtension, 1) = "p") And IsNumeric(Mid(BaseMatrixExtension, 3, (Len(BaseMatrixExtension) - 3))) Then NPortsTextBox.Text = (Mid(BaseMatrixExtension, 3, (Len(BaseMatrixExtension) - 3))) & " port"
                    End If
            End Select
            SParamSelectComboBox.Enabled = True
            PlotTypeComboBox.Enabled = True
            SelectCurvesComboBox.Enabled = True
            PlotToolStripMenuItem.Enabled = True
            SaveAllToolStripMenuItem.Enabled = True
            SaveAsVNADefinitionsToolStripMenuItem.Enabled = True

        Else
            ' Shows the set is not ready and locks the plot and save controls.
            NPortsTextBox.Text = "incomplete"
            SParamSelectComboBox.Enabled = False
            PlotTypeComboBox.Enabled = False
            SelectCurvesComboBox.Enabled = False
            PlotToolStripMenuItem.Enabled = False
            SaveAllToolStripMenuItem.Enabled = False
            SaveAsVNADefinitionsToolStripMenuItem.Enabled = False
        End If
        Return MeasSParamsOK
    End Function

    ''' <summary>
    ''' Uses the MDIFBlockIndex text only when it is numeric and falls in 0 to BlockCount - 1;
    ''' otherwise it returns 0. For example, with 3 blocks the text "5" gives block 0.
    ''' </summary>
    Private Function MDIF_BolckNumber() As Integer
        Dim BlockNumber As Integer = 0
        If Not IsNothing(myMDIFtemplate) Then
            If IsNumeric(MDIFBlockIndex.Text) Then
                If Val(MDIFBlockIndex.Text) >= 0 And Val(MDIFBlockIndex.Text) < myMDIFtemplate.BlockCount Then
                    BlockNumber = CInt(Val(MDIFBlockIndex.Text))
                End If
            End If
        End If
        Return BlockNumber
    End Function
    ''' <summary>
    ''' Returns the chosen block matrix's DataType, or an empty string when no template is loaded.
    ''' </summary>
    Private Function BaseExtensionMDIFRealMatrix() As String
        Dim FunctionOrMatrixExtension As String = ""
        If Not IsNothing(myMDIFtemplate) Then
            Dim BlockNumber As Integer = MDIF_BolckNumber()
            Dim myMatrix As RealMatrix = myMDIFtemplate.GetRealMatrix(BlockNumber, True)
            FunctionOrMatrixExtension = myMatrix.DataType
            If FunctionOrMatrixExtension.ToLower = ".complex" Then
                myComplexNCols = CInt((myMatrix.NCols - 1) / 2)
            End If
        End If
        Return FunctionOrMatrixExtension
    End Function

#End Region

End Class
