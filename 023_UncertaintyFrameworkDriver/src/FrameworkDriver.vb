' Drives uncertainty calculations described by an XML menu document and gathers the results into
' measurement files. DriveUncertaintyCalculations reads the grid and option settings and picks a
' support engine from the root element's name. It then solves the unperturbed result, runs a
' Monte-Carlo pass and a sensitivity pass, optionally in parallel worker slots, and stuffs every
' written file into MeasurementCreation windows. CalculatePostProcessorResult reads the results
' directory and overrides, then calls it once or once per multiple-measurement entry.
' CalculateCombineResult merges two or more measurements into a mean, reproducibility,
' shared-systematic and Monte-Carlo components. The shared field myMeanType, set there, decides
' how GetRealMatrix transforms what it reads and how NormalizeAndWriteOutput writes.
Imports System.Xml
Imports CustomFormControls
Imports CustomFormControls.AnalysisModule
Imports Complex_Number_Class
Imports CustomFormControls.RandomNumbers
Imports VNAUncertaintySupportModule
Imports CustomFormControls.MechanismListModule
Imports CustomFormControls.MenuModule
Imports CustomFormControls.CallSubordinates
Imports System
Imports System.Threading.Tasks
Imports System.IO
Imports Measurement.Measurement

Public Class FrameworkDriver
    ''' <summary>
    ''' Every status update goes through this delegate as (message, progress value, maximum), for
    ''' example ("Creating measurements.", 0, 100).
    ''' </summary>
    Private myToolStripDelegate As ToolStripDelegate
    Private myDLLPath As String = ""
    ''' <summary>
    ''' Set to True by FindList when no file measurement could supply a grid.
    ''' DriveUncertaintyCalculations reads it at the end to add a status line. Nothing in this class
    ''' sets it back to False, so it stays set for later runs on the same instance.
    ''' </summary>
    Private myFrequencyListOverride As Boolean = False
    ''' <summary>
    ''' Default for closing the calculator windows, used only when the menu has no
    ''' MenuStripItems/CloseCalculators element.
    ''' </summary>
    Private myCloseCalculators As Boolean = False
    ''' <summary>
    ''' CalculateCombineResult assigns only 0 or 2 here. GetRealMatrix and NormalizeAndWriteOutput
    ''' read it, so it must be assigned before either helper runs.
    ''' </summary>
    Private myMeanType As Integer = 0  '0 Form mean vector; 1 form mean of magnitudes; 2 form mean of powers
    ''' <summary>
    ''' Filled by CalculatePostProcessorResult from getAllMultipleMeasurementsAtOnceCheckBox. When
    ''' True, the multiple-measurement list is not split into one run per entry.
    ''' </summary>
    Private myGetAllMultipleMeasurementsAtOnce As Boolean = False
    ''' <summary>
    ''' Written into the documentation header and passed to every StartNewMenu call as the menu file
    ''' name.
    ''' </summary>
    Private myMenuFile As String = ""
    ''' <summary>
    ''' Set to True by a checked post-processor menu item, and never cleared in this class. Once
    ''' set, every later DriveUncertaintyCalculations call on the instance skips the sensitivity
    ''' pass.
    ''' </summary>
    Private mySupressSensitivityAnalysis As Boolean = False
    ''' <summary>
    ''' Stores the progress delegate, the DLL path handed to every support engine and mechanism
    ''' list, the default close behaviour and the menu file name. Nothing is computed here.
    ''' </summary>
    Public Sub New(ByVal ToolStripDelegate1 As CustomFormControls.ToolStripDelegate, ByVal DLLPath As String, Optional ByVal CloseCalculators As Boolean = False, Optional ByVal MenuFile As String = "")
        myToolStripDelegate = ToolStripDelegate1
        myDLLPath = DLLPath
        myCloseCalculators = CloseCalculators
        myMenuFile = MenuFile
    End Sub
    ''' <summary>
    ''' Runs one full calculation. It first solves the unperturbed result, written as MenuFile_0
    ''' plus extension in each output folder. It then runs NumberMonteCarloSimulations perturbed
    ''' solves into MonteCarlo\MenuFile_i and one solve per listed mechanism into
    ''' Covariance\MenuFile_k, and saves a .meas menu per output. MultipleModelInputIndex is -1
    ''' outside a multiple-measurement run. SavePlotsToDisk = 1 makes plots only for
    ''' non-post-processor menus.
    ''' </summary>
    Public Sub DriveUncertaintyCalculations(ByVal doc As XmlDocument, ByVal ResultsDirectory_Text As String, ByVal MenuFile As String, ByVal EpsEffR As Double, ByVal EpsEffI As Double, ByVal NumberMonteCarloSimulations As Integer, Optional ByVal MeasName As String = "", Optional ByVal MultipleModelInputIndex As Integer = -1, Optional ByVal SavePlotsToDisk As Integer = 0, Optional MeasFileName As String = "")
        Dim IsPostProcessor As Boolean = False
        ' Runs before any lookup, so every XPath query below is applied to the expanded document.
        ExpandXMLMenu(doc, False) '' De-compact the document

        Dim RootElem = doc.DocumentElement
        Dim ControlElem As XmlElement
        ' These defaults give a 1 to 50 grid in steps of 1, used when the menu has no frequency
        ' text boxes.
        Dim StartFrequency As Double = 1.0#
        Dim StopFrequency As Double = 50.0#
        Dim StepFrequency As Double = 1.0#
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StartFrequency")
        If Not IsNothing(ControlElem) Then
            StartFrequency = ValInternational(ControlElem.GetAttribute("Text"))
        End If
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StopFrequency")
        If Not IsNothing(ControlElem) Then
            StopFrequency = ValInternational(ControlElem.GetAttribute("Text"))
        End If
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StepFrequency")
        If Not IsNothing(ControlElem) Then
            StepFrequency = ValInternational(ControlElem.GetAttribute("Text"))
        End If

        ' Header text for the measurement documentation: version, time and menu file, then any
        ' description texts appended with blank lines. It is attached to the measurements only in
        ' the post-processor branch further down.
        Dim myInfo As String = "Post Processor Version: " & My.Application.Info.Version.ToString & " Time: " & Now.ToString & vbCrLf & myMenuFile & vbCrLf & vbCrLf
        ControlElem = RootElem.SelectSingleNode("Controls/DescriptionTextBox")
        If Not IsNothing(ControlElem) Then
            myInfo = myInfo & ControlElem.GetAttribute("ControlText") & vbCrLf & vbCrLf
        End If
        ControlElem = RootElem.SelectSingleNode("Controls/ModelDescription")
        If Not IsNothing(ControlElem) Then
            myInfo = myInfo & ControlElem.GetAttribute("ControlText") & vbCrLf & vbCrLf
        End If

        ControlElem = RootElem.SelectSingleNode("MenuStripComboBoxes/MagnitudePhaseInterpolationMethod")
        ' Index of the interpolation choice, 0 when the combo box is absent. Both mechanism lists
        ' receive it.
        Dim myInterpolationType = 0
        If Not IsNothing(ControlElem) Then
            myInterpolationType = ValInternational(ControlElem.GetAttribute("SelectedIndex"))
        End If
        Dim SaveMeasInSubDirectories As Boolean = False
        Dim FileTypeElem As XmlElement
        FileTypeElem = RootElem.SelectSingleNode("MenuStripItems/SavemeasFilesInSubdirectories")
        If Not IsNothing(FileTypeElem) Then
            ' An element that is present must carry a Checked attribute. Only the exact text
            ' "True" turns the option on.
            SaveMeasInSubDirectories = (FileTypeElem.Attributes("Checked").Value = "True")
        End If
        Dim WriteOutBinary As Boolean = False
        FileTypeElem = RootElem.SelectSingleNode("MenuStripItems/Binary")
        If Not IsNothing(FileTypeElem) Then
            WriteOutBinary = (FileTypeElem.Attributes("Checked").Value = "True")
        End If
        Dim DoInParallel As Boolean = False
        ' DoInParallel decides whether worker slots run as tasks. When it is False, the slot count
        ' MaxTries is forced to 1.
        FileTypeElem = RootElem.SelectSingleNode("MenuStripItems/RunCalculationsInParallel")
        If Not IsNothing(FileTypeElem) Then
            DoInParallel = (FileTypeElem.Attributes("Checked").Value = "True")
        End If

        Dim CloseCalculatorsElement As XmlElement
        Dim CloseCalculators As Boolean = False
        ' A CloseCalculators item in the menu overrides the default given to the constructor.
        CloseCalculatorsElement = RootElem.SelectSingleNode("MenuStripItems/CloseCalculators")
        If Not IsNothing(CloseCalculatorsElement) Then
            CloseCalculators = CloseCalculatorsElement.Attributes("Checked").Value = "True"
        Else
            CloseCalculators = myCloseCalculators
        End If

        ' InitialFrequencyList only supplies the row count. The grid is refilled into a fresh
        ' one-column matrix, which FindList may later replace through its ByRef parameter.
        Dim InitialFrequencyList As RealMatrix = FrequencyList(StartFrequency, StopFrequency, StepFrequency)
        Dim PostProcessorFrequencyList = New RealMatrix(InitialFrequencyList.NRows, 1, "")
        PostProcessorFrequencyList.Fill(FrequencyList(StartFrequency, StopFrequency, StepFrequency))
        myToolStripDelegate.Invoke("Creating support engine.", 0, 100)
        ' A 1 by 1 placeholder. It is filled only when a post-processor menu has a StartTime box,
        ' and both mechanism lists receive it as their TimeList.
        Dim dTimeList = New RealMatrix(1, 1, "")
        ' The root element name selects the support engine. An unknown name throws an
        ' ApplicationException.
        Dim SupportType As String = RootElem.Name
        ' Declared As Object, so every call on it is late-bound. Each support type must expose the
        ' members used below: myBase1Result and Clone, plus the residual and output-name members
        ' in the post-processor path.
        Dim mySupport As Object
        Dim IsDataFilePostProcessor As Boolean = False
        ' Stays -1 unless setFrequencyList is called. It is later used as the condition mechanism
        ' index when the support has no condition list.
        Dim ResidualParameterCount As Integer = -1
        Dim myDoNotRecalculate As Boolean = False
        Dim NResidualParameters As Integer = 0
        ' Default Gaussian limit for residual parameters. It is replaced only when the
        ' GaussianLimit text is numeric.
        Dim myGaussianLimitValue1 As Double = 3.0#
        Dim myExperimentName As String = "ExperimentName"
        Dim EstimateUncertaintyFromResiduals As Boolean = False
        ' One buffer reused for every call to GetParameters. Its contents are handed to the
        ' support through ResidualParameterValues.
        Dim ParameterValues(0) As Double
        Dim Parameters() As MechanismSuppport
        Select Case SupportType
            Case Is = "Cascade"
                mySupport = New CascadeSupport(doc, myDLLPath, -1)
                ' When OpenToolStripMenuItem1 is unchecked, FindList with code -4 takes the grid
                ' from the first cascade element's file measurement.
                ControlElem = RootElem.SelectSingleNode("MenuStripItems/OpenToolStripMenuItem1")
                If Not IsNothing(ControlElem) Then
                    If ControlElem.GetAttribute("Checked") = "False" Then
                        FindList(PostProcessorFrequencyList, -4, RootElem)
                    End If
                End If
            Case Is = "PostProcessor"
                mySupport = New PostProcessorSupport(doc, myDLLPath, MultipleModelInputIndex)
                ' A setFrequencyList result of -3 marks a model computed from an imported data
                ' file. The flag travels into both mechanism lists.
                IsDataFilePostProcessor = (mySupport.setFrequencyList = -3)
                IsPostProcessor = True
                Dim myExt As String
                myExt = mySupport.getResultExtension
                myExt = myExt.ToLower
                ' Binary output is turned off for these lower-cased result extensions. Example:
                ' ".MDIF" becomes ".mdif" and disables binary.
                If myExt = ".mdif" Or myExt = ".mdf" Or myExt = ".xnp" Then
                    WriteOutBinary = False
                End If
                Dim DataType As String
                ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/GaussianLimit")
                If Not IsNothing(ControlElem) Then
                    DataType = ControlElem.GetAttribute("Text")
                    ' Non-numeric text leaves the default of 3.0 in place.
                    If IsNumericInternational(DataType) Then
                        myGaussianLimitValue1 = ValInternational(DataType)
                    End If
                End If
                ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/ExperimentName")
                If Not IsNothing(ControlElem) Then
                    myExperimentName = ControlElem.GetAttribute("Text")
                End If
                ControlElem = RootElem.SelectSingleNode("MenuStripItems/EstimateUncertaintyFromResiduals")
                If Not IsNothing(ControlElem) Then
                    ' Any Checked value containing "True" enables estimation from residuals,
                    ' unlike the exact comparisons used elsewhere.
                    EstimateUncertaintyFromResiduals = InStr(ControlElem.GetAttribute("Checked"), "True") <> 0
                End If
                ControlElem = RootElem.SelectSingleNode("MenuStripItems/SupressSensitivityAnalysis")
                If Not IsNothing(ControlElem) Then
                    If ControlElem.GetAttribute("Checked") = "True" Then
                        mySupressSensitivityAnalysis = True
                    End If
                End If

                ControlElem = RootElem.SelectSingleNode("MenuStripItems/DoNotRecalculateExistingResultsToolStripMenuItem")
                If Not IsNothing(ControlElem) Then
                    If ControlElem.GetAttribute("Checked") = "True" Then
                        myDoNotRecalculate = True
                    End If
                End If
                ' This element must exist in a post-processor menu, because its Checked attribute
                ' is read without a presence check.
                ControlElem = RootElem.SelectSingleNode("MenuStripItems/FrequenciesToolStripMenuItem")
                If ControlElem.GetAttribute("Checked") = "False" Then
                    ' When the grid is not set manually, setFrequencyList returns a source index
                    ' for FindList. The codes are: -1 or -3 leave the grid as it is, 0 or more
                    ' select a post-processor mechanism's file, and -2 selects a
                    ' multiple-measurement entry.
                    ResidualParameterCount = mySupport.setFrequencyList()
                    ' A negative MultipleModelInputIndex lets FindList use its default entry 0.
                    ' Otherwise the entry for this run is passed.
                    If MultipleModelInputIndex < 0 Then
                        FindList(PostProcessorFrequencyList, ResidualParameterCount, RootElem)
                    Else
                        FindList(PostProcessorFrequencyList, ResidualParameterCount, RootElem, MultipleModelInputIndex)
                    End If
                End If

                ' Exit Select leaves dTimeList as the 1 by 1 placeholder when the menu has no time
                ' boxes.
                If RootElem.SelectSingleNode("MenuStripTextBoxes/StartTime") Is Nothing Then Exit Select
                Dim StartTime As Double
                Dim StopTime As Double
                Dim StepTime As Double
                ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StartTime")
                ' StopTime and StepTime must exist whenever StartTime does, because they are read
                ' without checks.
                StartTime = ValInternational(ControlElem.GetAttribute("Text"))
                ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StopTime")
                StopTime = ValInternational(ControlElem.GetAttribute("Text"))
                ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/StepTime")
                StepTime = ValInternational(ControlElem.GetAttribute("Text"))
                ' FrequencyList is reused to build an evenly spaced time grid from the three time
                ' values.
                dTimeList.Fill(FrequencyList(StartTime, StopTime, StepTime))
                FileTypeElem = RootElem.SelectSingleNode("MenuStripItems/SetTimesToolStripMenuItem")
                ' If SetTimes is checked, or its Checked text is anything but "False", the typed
                ' time grid stands. Otherwise the support supplies an index and FindList replaces
                ' the time grid from a file measurement.
                If FileTypeElem.GetAttribute("Checked") <> "False" Then Exit Select
                Dim TimeListResponse As Integer
                TimeListResponse = mySupport.setTimeList
                FindList(dTimeList, TimeListResponse, RootElem)
            Case Is = "Model"
                mySupport = New ModelSupport(doc, myDLLPath, -1)
            Case Is = "SumofParameters"
                mySupport = New SumOfParametersSupport(doc)
            Case Else
                Throw New ApplicationException("FramworkDriver:Support type" & SupportType & " not defined")
        End Select
        ' Both lists share the same grid and settings and differ only in the fourth argument.
        ' MechanismList1 drives the base and Monte-Carlo solves. MechanismList2 drives the
        ' sensitivity pass, and its ListOfNames count sets the number of sensitivity runs.
        Dim MechanismList1, MechanismList2 As MechanismList
        MechanismList1 = New MechanismList(PostProcessorFrequencyList, EpsEffR, EpsEffI, True, "", myInterpolationType, IsDataFilePostProcessor, 0.0#, False, 0.0#, 0.0#, 0.0#, 5, 0.001)
        MechanismList2 = New MechanismList(PostProcessorFrequencyList, EpsEffR, EpsEffI, False, "", myInterpolationType, IsDataFilePostProcessor, 0.0#, False, 0.0#, 0.0#, 0.0#, 5, 0.001)
        MechanismList1.DLLPath = myDLLPath
        MechanismList2.DLLPath = myDLLPath
        MechanismList1.TimeList = dTimeList
        MechanismList2.TimeList = dTimeList
        myToolStripDelegate.Invoke("Initializing the Mechanism List.", 0, 100)
        ' Each list is populated from the same root element, so both hold the same mechanisms.
        ExternalReadInMechanismsFromXML(RootElem, MechanismList1)
        ExternalReadInMechanismsFromXML(RootElem, MechanismList2)
        ' The switch lock is set only after both lists have been read in.
        MechanismList2.BeforeAfterSwitchLock = True
        MechanismList1.BeforeAfterSwitchLock = True
        myToolStripDelegate.Invoke("Solving for unperturbed result.", 0, 100)
        ' Residual parameters are counted only when estimation from residuals is enabled.
        ' Otherwise the count stays 0, which later selects the single-loop mode.
        If EstimateUncertaintyFromResiduals Then
            NResidualParameters = mySupport.GetNumberOfResidualParameters
        Else
            NResidualParameters = 0
        End If
        If NResidualParameters > 0 Then
            Dim NDegreesOfFreedom As Double
            NDegreesOfFreedom = mySupport.getNumberOfDegreesOfFreedom
            ' CreateParameters builds the residual parameter mechanisms from the experiment name,
            ' count, Gaussian limit and degrees of freedom, using both lists.
            Parameters = CreateParameters(myExperimentName, NResidualParameters, myGaussianLimitValue1, NDegreesOfFreedom, MechanismList1, MechanismList2)
            ' An empty experiment name is recorded as a fatal error on MechanismList1. The user
            ' sees it in the check that follows the base solve.
            If myExperimentName = "" Then
                MechanismList1.ErrorReport = "Warning: No experiment name selected!"
                MechanismList1.FatalError = True
            End If
            ' The initial residual parameter values come from MechanismList1's current state and
            ' are pushed into the support before the unperturbed solve.
            GetParameters(ParameterValues, MechanismList1, Parameters)
            mySupport.ResidualParameterValues = ParameterValues
        Else
            Parameters = Nothing
        End If

        ' The base solve saves into the results directory itself. SaveDirectory is switched to the
        ' MonteCarlo subfolder before the perturbed runs.
        MechanismList1.SaveDirectory = ResultsDirectory_Text
        Dim BaseResult1() As Object
        Dim BaseResult As RealMatrix
        Dim CountBase1Results As Integer
        CountBase1Results = 1
        ' A post-processor returns an array with one result per output. Other supports return one
        ' RealMatrix, wrapped in a one-element Object array so the loops below treat both cases
        ' alike.
        If IsPostProcessor Then
            BaseResult1 = mySupport.myBase1Result(MechanismList1)
            CountBase1Results = BaseResult1.Count
        Else
            BaseResult = mySupport.myBase1Result(MechanismList1)
            BaseResult1 = New Object(0) {BaseResult}
        End If
        ' A fatal error from the base solve ends the run at once if the report mentions MatLab
        ' debug files. Otherwise the report, cut to 250 characters, is shown, and Cancel ends the
        ' run.
        If MechanismList1.FatalError Then
            Dim myErrorMessage As String = MechanismList1.ErrorReport
            If InStr(myErrorMessage, "MatLab files created for debugging.") > 0 Then
                myToolStripDelegate.Invoke("Exited with error.", 0, 100)
                Exit Sub
            End If
            ' Count on a String is the LINQ character count, so this is the message length.
            If myErrorMessage.Count > 250 Then
                myErrorMessage = Strings.Left(myErrorMessage, 250) & vbCrLf & " ..."
            End If
            If MsgBox(myErrorMessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Continue anyway?") = vbCancel Then
                myToolStripDelegate.Invoke("Exited with error.", 0, 100)
                Exit Sub
            End If
        End If
        Dim InitialMeasFileName As String = ""
        ' Each array is sized by the number of outputs, for example 3 slots (0 to 2) for three
        ' post-processor outputs.
        Dim StartupFile(CountBase1Results - 1) As String
        Dim StartupMeasFile1(CountBase1Results - 1) As String
        Dim AdditionalMeasurementFolder(CountBase1Results - 1) As String
        Dim Perturbation(CountBase1Results - 1) As MeasurementCreation
        ' This loop runs before any file names are built. If any output's DataType is .mdif, .mdf
        ' or .xnp, binary output is disabled for every output.
        For i = 0 To CountBase1Results - 1
            Dim myExt As String = BaseResult1(i).DataType
            If myExt = ".mdif" Or myExt = ".mdf" Or myExt = ".xnp" Then
                WriteOutBinary = False
            End If
        Next
        For i = 0 To CountBase1Results - 1
            ' With several outputs, each gets its own folder name from GetOutputNames(i). A single
            ' output writes straight into the results directory.
            If CountBase1Results > 1 Then
                AdditionalMeasurementFolder(i) = mySupport.GetOutputNames(i)
            Else
                AdditionalMeasurementFolder(i) = ""
            End If
            StartupMeasFile1(i) = BaseResult1(i).DataType
            ' The suffix is first stripped and then re-added only when binary output is on.
            ' Example: ".s2p_binary" with binary off becomes ".s2p", and ".s2p" with binary on
            ' becomes ".s2p_binary".
            StartupMeasFile1(i) = StartupMeasFile1(i).Replace("_binary", "")
            If WriteOutBinary Then
                StartupMeasFile1(i) = StartupMeasFile1(i) & "_binary"
            End If
            ' Example: results directory "Res", empty folder name, MenuFile "Run" and extension
            ' ".s2p" give "Res\Run_0.s2p".
            StartupFile(i) = ResultsDirectory_Text & AdditionalMeasurementFolder(i) & "\" & MenuFile & "_0" & StartupMeasFile1(i)
            InitialMeasFileName = StartupFile(i)
            ' Creates the output folder and its MonteCarlo and Covariance subfolders before
            ' anything is written into them.
            If My.Computer.FileSystem.DirectoryExists(ResultsDirectory_Text & AdditionalMeasurementFolder(i)) = False Then
                My.Computer.FileSystem.CreateDirectory(ResultsDirectory_Text & AdditionalMeasurementFolder(i))
            End If
            If My.Computer.FileSystem.DirectoryExists(ResultsDirectory_Text & AdditionalMeasurementFolder(i) & "\MonteCarlo") = False Then
                My.Computer.FileSystem.CreateDirectory(ResultsDirectory_Text & AdditionalMeasurementFolder(i) & "\MonteCarlo")
            End If
            If My.Computer.FileSystem.DirectoryExists(ResultsDirectory_Text & AdditionalMeasurementFolder(i) & "\Covariance") = False Then
                My.Computer.FileSystem.CreateDirectory(ResultsDirectory_Text & AdditionalMeasurementFolder(i) & "\Covariance")
            End If
            ' The base result is written before its measurement window exists, because
            ' StuffMainFile then registers that file as the main result.
            BaseResult1(i).Write(InitialMeasFileName)
            ' Each output gets its own MeasurementCreation window. Monte-Carlo, sensitivity and
            ' condition files are later added to it by the same index.
            Perturbation(i) = New MeasurementCreation()
            Perturbation(i).Show()
            Perturbation(i).StartNewMenu(My.Application.Info.AssemblyName, My.Application.Info.Version.ToString, myMenuFile, MeasFileName)
            Perturbation(i).StuffMainFile(InitialMeasFileName)
        Next
        Dim NMultipleMeasurements As Integer = 0
        Dim MaxTries As Integer
        ' The number of sensitivity runs is the number of mechanism names in MechanismList2, or 0
        ' when there are none.
        If Not IsNothing(MechanismList2.ListOfNames) Then
            NMultipleMeasurements = MechanismList2.ListOfNames.Count
        End If
        ' The slot count is the smaller of the processor count and the larger pass size. Example:
        ' 8 processors, 100 simulations and 12 mechanisms give min(8, 100) = 8. With 0 simulations
        ' and 0 mechanisms it becomes 0, which is then raised to 1.
        MaxTries = Math.Min(Environment.ProcessorCount, Math.Max(NumberMonteCarloSimulations, NMultipleMeasurements))
        If MaxTries <= 0 Then MaxTries = 1
        If Not DoInParallel Then MaxTries = 1
        ' These arrays run from 0 to MaxTries, but only slots 1 to MaxTries are used.
        Dim tfac(MaxTries) As Task
        Dim AllmySupport(MaxTries) As Object
        Dim AllMechanismList(MaxTries) As MechanismList
        ' Monte-Carlo results from the mechanism list go under the first output's folder. The
        ' per-output file paths are passed separately in myPaths.
        MechanismList1.SaveDirectory = ResultsDirectory_Text & AdditionalMeasurementFolder(0) & "\MonteCarlo"
        MechanismList1.InitializeFlag = False
        ' Only modes 0 and -2 are assigned here. With residual parameters, mode 0 runs two loops:
        ' the first accumulates residual means and the second uses them. Without residual
        ' parameters, -2 runs a single plain loop.
        Dim CalculationLoopCountMode As Integer = 0
        If NResidualParameters = 0 Then
            CalculationLoopCountMode = -2
        End If
        Dim CalculationLoopCount As Integer = 1
        Select Case CalculationLoopCountMode
            Case -2
                CalculationLoopCount = 1
                MechanismList1.CalculateResidualYsMean = False
                MechanismList1.UseResidualYsMean = False
                MechanismList1.UseNominalResidualYsMean = False
            Case -1, 0
                CalculationLoopCount = 2
                MechanismList1.CalculateResidualYsMean = True
                MechanismList1.UseResidualYsMean = False
                MechanismList1.UseNominalResidualYsMean = False
            Case 1
                CalculationLoopCount = 1
                MechanismList1.CalculateResidualYsMean = False
                MechanismList1.UseResidualYsMean = False
                MechanismList1.UseNominalResidualYsMean = False
            Case 2
                CalculationLoopCount = 1
                MechanismList1.CalculateResidualYsMean = False
                MechanismList1.UseResidualYsMean = False
                MechanismList1.UseNominalResidualYsMean = True
        End Select
        ' Slot 1 uses the original list and support. Each later slot clones the previous slot's
        ' list and the original support. Every slot's pointer is advanced once after it is
        ' created.
        For i = 1 To MaxTries
            If i = 1 Then
                AllMechanismList(i) = MechanismList1
                AllmySupport(i) = mySupport
            Else
                AllMechanismList(i) = CType(AllMechanismList(i - 1).Clone, MechanismList)
                AllmySupport(i) = mySupport.Clone
            End If
            AllMechanismList(i).IncrementPointer()
        Next
        Dim FileNum As Integer
        If NumberMonteCarloSimulations > 0 Then
            myToolStripDelegate.Invoke("Performing Monte-Carlo simulations.", 0, NumberMonteCarloSimulations)
            ' The second loop exists only in mode 0. It repeats all runs using the residual means
            ' gathered by the first loop.
            For j = 1 To CalculationLoopCount
                If j = 2 Then
                    ' Each slot is reset and advanced i times, so slot i starts again at run i.
                    ' Each slot also switches from accumulating to using residual means. The
                    ' accumulated values of the other slots are handed to slot 1 through its
                    ' ResidualYsMean setter.
                    For i = 1 To MaxTries
                        AllMechanismList(i).ResetPointer()
                        For k = 1 To i
                            AllMechanismList(i).IncrementPointer()
                        Next
                        AllMechanismList(i).CalculateResidualYsMean = False
                        AllMechanismList(i).UseResidualYsMean = True
                        If i > 1 Then
                            Dim ResidualYsMeanMatrix(NResidualParameters - 1) As ComplexMatrix
                            AllMechanismList(i).CopyResidualYsMean(ResidualYsMeanMatrix)
                            AllMechanismList(1).ResidualYsMean = ResidualYsMeanMatrix
                        End If
                    Next
                    ' Slot 1's collected residual means are scaled by the simulation count. A copy
                    ' of the result is then pushed into every other slot, so all slots use the
                    ' same values in the second loop.
                    AllMechanismList(1).ScaleResidualYsMean(NumberMonteCarloSimulations)
                    If MaxTries > 1 Then
                        Dim ResidualYsMeanMatrix(NResidualParameters - 1) As ComplexMatrix
                        AllMechanismList(1).CopyResidualYsMean(ResidualYsMeanMatrix)
                        For i = 2 To MaxTries
                            AllMechanismList(i).ReplaceResidualYsMean = ResidualYsMeanMatrix
                        Next
                    End If
                End If
                ' The loop runs MaxTries extra iterations so the final batch of tasks is waited on
                ' and checked. Example with 10 simulations and 4 slots: iterations 1 to 10 start
                ' runs, and 11 to 14 only wait on slots 3, 4, 1 and 2, which hold runs 7 to 10.
                For i = 1 To NumberMonteCarloSimulations + MaxTries
                    Dim myIndex = i
                    Dim doCalc As Boolean = True
                    ' Files are counted as existing only outside the residual-mean accumulation
                    ' loop. doCalc stays False only if every output's file for this run index is
                    ' already on disk.
                    If myDoNotRecalculate And Not AllMechanismList(1).CalculateResidualYsMean Then  ''At the moment, don't make the (re)calculate determination inside the multiple calculations
                        doCalc = False
                        For FileNum = 0 To CountBase1Results - 1
                            InitialMeasFileName = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\MonteCarlo\" & MenuFile & "_" & myIndex.ToString & StartupMeasFile1(FileNum)
                            If Not My.Computer.FileSystem.FileExists(InitialMeasFileName) Then
                                doCalc = True
                            End If
                        Next
                    End If
                    ' A new array is created each iteration, so a started task keeps its own path
                    ' list. Example: "Res\MonteCarlo\Run_5.s2p" for run 5 of a single output.
                    Dim myPaths(CountBase1Results - 1) As String
                    For FileNum = 0 To CountBase1Results - 1
                        myPaths(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\MonteCarlo\" & MenuFile & "_" & myIndex.ToString & StartupMeasFile1(FileNum)
                    Next
                    ' Runs are dealt to slots round-robin. Example with 4 slots: run 6 gives 1 + 5
                    ' Mod 4 = 2.
                    Dim LoopNum As Integer = 1 + (myIndex - 1) Mod MaxTries
                    ' Once the index passes MaxTries, the slot's previous run (index - MaxTries)
                    ' must finish before the slot is reused. That run's number drives the progress
                    ' bar.
                    If myIndex > MaxTries Then
                        If DoInParallel Then
                            tfac(LoopNum).Wait()
                        End If
                        ' With one slot, every iteration reports progress. With several slots,
                        ' progress is reported once per full round of slots.
                        If MaxTries = 1 Then
                            If AllMechanismList(1).CalculateResidualYsMean Then
                                myToolStripDelegate.Invoke("Calculating Monte-Carlo residual " & i.ToString & " of " & NumberMonteCarloSimulations.ToString & ".", myIndex - MaxTries, NumberMonteCarloSimulations)
                            Else
                                myToolStripDelegate.Invoke("Performing Monte-Carlo simulation " & i.ToString & " of " & NumberMonteCarloSimulations.ToString & ".", myIndex - MaxTries, NumberMonteCarloSimulations)
                            End If
                        ElseIf (myIndex - MaxTries) Mod MaxTries = 0 Then
                            If AllMechanismList(1).CalculateResidualYsMean Then
                                myToolStripDelegate.Invoke("Completed Monte-Carlo residual calculation " & (myIndex - MaxTries).ToString & " of " & NumberMonteCarloSimulations.ToString & ".", myIndex - MaxTries, NumberMonteCarloSimulations)
                            Else
                                myToolStripDelegate.Invoke("Completed Monte-Carlo simulation " & (myIndex - MaxTries).ToString & " of " & NumberMonteCarloSimulations.ToString & ".", myIndex - MaxTries, NumberMonteCarloSimulations)
                            End If
                        End If
                        ' Errors are checked only on a slot whose earlier run has completed. A
                        ' report longer than 100 characters is cut to its first 80, and Cancel
                        ' ends the whole method.
                        If AllMechanismList(LoopNum).FatalError Then
                            Dim myErrorMessage As String = AllMechanismList(LoopNum).ErrorReport
                            If myErrorMessage.Count > 100 Then
                                myErrorMessage = Strings.Left(myErrorMessage, 80) & vbCrLf & " ..."
                            End If
                            If MsgBox(myErrorMessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Continue?") = vbCancel Then
                                myToolStripDelegate.Invoke("Exited with error.", 0, 100)
                                Exit Sub
                            End If
                        End If

                        ' Each slot handles runs LoopNum, LoopNum + MaxTries and so on. Advancing
                        ' the pointer MaxTries times keeps the slot's mechanism position in step
                        ' with the next run it will start.
                        If myIndex <= NumberMonteCarloSimulations Then
                            For k = 1 To MaxTries
                                AllMechanismList(LoopNum).IncrementPointer()
                            Next
                        End If
                    End If

                    ' The extra trailing iterations past the simulation count start no work. They
                    ' exist only for the wait and error check above.
                    If myIndex <= NumberMonteCarloSimulations Then
                        If DoInParallel Then
                            ' New residual parameter values are drawn from the slot's own list and
                            ' set on the slot's support clone before that task starts.
                            If NResidualParameters > 0 Then
                                GetParameters(ParameterValues, AllMechanismList(LoopNum), Parameters)
                                AllmySupport(LoopNum).ResidualParameterValues = ParameterValues
                            End If
                            ' The task calls DoComputation with the slot's support, list, this
                            ' iteration's paths and the skip decision. tfac(LoopNum) holds the
                            ' task so the slot can be waited on later.
                            tfac(LoopNum) = Task.Factory.StartNew(Sub() DoComputation(AllmySupport(LoopNum), AllMechanismList(LoopNum), myPaths, doCalc, IsPostProcessor))
                        Else
                            If NResidualParameters > 0 Then
                                GetParameters(ParameterValues, AllMechanismList(LoopNum), Parameters)
                                mySupport.ResidualParameterValues = ParameterValues
                            End If
                            ' In the serial path MaxTries is 1, so LoopNum is always 1 and the
                            ' original support is reused for every run.
                            DoComputation(mySupport, AllMechanismList(LoopNum), myPaths, doCalc, IsPostProcessor)
                        End If
                    End If

                Next
            Next
            ' After every run has finished, each output's Monte-Carlo files are added to its
            ' window in run order. Progress is shown every 100 files.
            For myIndex = 1 To NumberMonteCarloSimulations
                If myIndex Mod 100 = 0 Then
                    myToolStripDelegate.Invoke("Adding Monte-Carlo simulation " & myIndex.ToString & " of " & NumberMonteCarloSimulations.ToString & " to measurement.", myIndex, NumberMonteCarloSimulations)
                End If
                For FileNum = 0 To CountBase1Results - 1
                    InitialMeasFileName = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\MonteCarlo\" & MenuFile & "_" & myIndex.ToString & StartupMeasFile1(FileNum)
                    Perturbation(FileNum).StuffMCFile(InitialMeasFileName)
                Next
            Next
        End If
        If Not IsNothing(MechanismList2.ListOfNames) Then
            myToolStripDelegate.Invoke("", 0, MechanismList2.ListOfNames.Count)
        Else
            myToolStripDelegate.Invoke("No error mechanisms", 0, 1)
        End If
        ' The sensitivity pass runs only when MechanismList2 has mechanisms and sensitivity
        ' analysis has not been suppressed.
        If Not IsNothing(MechanismList2.ListOfNames) And Not mySupressSensitivityAnalysis Then
            MechanismList2.SaveDirectory = ResultsDirectory_Text & AdditionalMeasurementFolder(0) & "\Covariance"
            MechanismList2.InitializeFlag = False
            ' The slots are rebuilt from MechanismList2. A pointer is advanced only for slots that
            ' will get a mechanism, since MaxTries may exceed the number of mechanisms.
            For i = 1 To MaxTries
                If i = 1 Then
                    AllMechanismList(i) = MechanismList2
                Else
                    AllMechanismList(i) = CType(AllMechanismList(i - 1).Clone, MechanismList)
                End If
                If i <= NMultipleMeasurements Then AllMechanismList(i).IncrementPointer()
            Next
            ' This uses the same round-robin scheme as the Monte-Carlo pass, with one run per
            ' mechanism. Here the existing-file skip applies whenever the DoNotRecalculate option
            ' is set.
            For myIndex = 1 To NMultipleMeasurements + MaxTries
                Dim myIndex2 = myIndex
                Dim doCalc As Boolean = True
                If myDoNotRecalculate Then
                    doCalc = False
                    For FileNum = 0 To CountBase1Results - 1
                        InitialMeasFileName = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\Covariance\" & MenuFile & "_" & myIndex2.ToString & StartupMeasFile1(FileNum)
                        If Not My.Computer.FileSystem.FileExists(InitialMeasFileName) Then
                            doCalc = True
                        End If
                    Next
                End If
                Dim myPaths2(CountBase1Results - 1) As String
                For FileNum = 0 To CountBase1Results - 1
                    ' Example: mechanism 3 of a single output writes "Res\Covariance\Run_3.s2p".
                    myPaths2(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\Covariance\" & MenuFile & "_" & myIndex2.ToString & StartupMeasFile1(FileNum)
                Next
                Dim LoopNum As Integer = 1 + (myIndex2 - 1) Mod MaxTries
                If myIndex > MaxTries Then
                    If DoInParallel Then
                        tfac(LoopNum).Wait()
                    End If
                    If MaxTries = 1 Then
                        myToolStripDelegate.Invoke("Performing sensitivity analysis " & myIndex.ToString & " of " & NMultipleMeasurements.ToString & ".", myIndex - MaxTries, NMultipleMeasurements)
                    ElseIf (myIndex - MaxTries) Mod MaxTries = 0 Then
                        myToolStripDelegate.Invoke("Completed sensitivity analysis " & (myIndex - MaxTries).ToString & " of " & NMultipleMeasurements.ToString & ".", myIndex - MaxTries, NMultipleMeasurements)
                    End If
                    If AllMechanismList(LoopNum).FatalError Then
                        Dim myErrorMessage As String = AllMechanismList(LoopNum).ErrorReport
                        If myErrorMessage.Count > 100 Then
                            myErrorMessage = Strings.Left(myErrorMessage, 80) & vbCrLf & " ..."
                        End If
                        If MsgBox(myErrorMessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Continue?") = vbCancel Then
                            myToolStripDelegate.Invoke("Exited with error.", 0, 100)
                            Exit Sub
                        End If
                    End If

                    If myIndex <= NMultipleMeasurements Then
                        For k = 1 To MaxTries
                            AllMechanismList(LoopNum).IncrementPointer()
                        Next
                    End If
                End If
                If myIndex <= NMultipleMeasurements Then
                    If DoInParallel Then
                        If NResidualParameters > 0 Then
                            GetParameters(ParameterValues, AllMechanismList(LoopNum), Parameters)
                            AllmySupport(LoopNum).ResidualParameterValues = ParameterValues
                        End If
                        tfac(LoopNum) = Task.Factory.StartNew(Sub() DoComputation(AllmySupport(LoopNum), AllMechanismList(LoopNum), myPaths2, doCalc, IsPostProcessor))
                    Else
                        If NResidualParameters > 0 Then
                            GetParameters(ParameterValues, AllMechanismList(LoopNum), Parameters)
                            mySupport.ResidualParameterValues = ParameterValues
                        End If
                        DoComputation(mySupport, AllMechanismList(LoopNum), myPaths2, doCalc, IsPostProcessor)
                    End If
                End If
            Next
            ' Each sensitivity file is registered with its mechanism's name and degrees of freedom
            ' from MechanismList2, at zero-based position k - 1.
            For k = 1 To NMultipleMeasurements
                myToolStripDelegate.Invoke("Adding sensitivity result " & k.ToString & " of " & NMultipleMeasurements.ToString & " to measurement.", k, NMultipleMeasurements)
                For FileNum = 0 To CountBase1Results - 1
                    InitialMeasFileName = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\Covariance\" & MenuFile & "_" & k.ToString & StartupMeasFile1(FileNum)
                    Perturbation(FileNum).StuffCVFile(InitialMeasFileName, MechanismList2.ListOfNames(k - 1), MechanismList2.ListOfdofs(k - 1))
                Next
            Next
        End If

        myToolStripDelegate.Invoke("Creating measurements.", 0, 100)
        ' The separator decides where each .meas file goes. Example with an empty folder name:
        ' "Res_Run.meas" beside the results, or "Res\Run.meas" inside them when subdirectories are
        ' chosen.
        Dim myDirectoryNameAddition As String = "_"
        If SaveMeasInSubDirectories Then
            myDirectoryNameAddition = "\"
        End If
        Dim MeasDirectories() As String
        Dim ConditionsDirectories() As String
        ReDim MeasDirectories(CountBase1Results - 1)
        ReDim ConditionsDirectories(CountBase1Results - 1)
        For FileNum = 0 To CountBase1Results - 1
            MeasDirectories(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & myDirectoryNameAddition & MenuFile & ".meas"
            ConditionsDirectories(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & "\Conditions"
            If SaveMeasInSubDirectories Then
                MeasDirectories(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & myDirectoryNameAddition & MenuFile & AdditionalMeasurementFolder(FileNum).Replace("\", "_") & ".meas"
            End If
            ' A non-empty MeasName replaces MenuFile in the file name, but only when
            ' subdirectories are chosen.
            If SaveMeasInSubDirectories And MeasName <> "" Then
                MeasDirectories(FileNum) = ResultsDirectory_Text & AdditionalMeasurementFolder(FileNum) & myDirectoryNameAddition & MeasName & AdditionalMeasurementFolder(FileNum).Replace("\", "_") & ".meas"
            End If
        Next


        If IsPostProcessor Then
            ' The post-processor supplies parallel arrays of condition names and mechanism
            ' indexes. With no names there is a single unnamed condition, tied to
            ' ResidualParameterCount or to -1 when that is negative.
            Dim myConditionLists() As String = mySupport.getConditionNameList
            Dim myConditionMechanisms() As Integer
            If IsNothing(myConditionLists) Then
                ReDim myConditionLists(0)
                ReDim myConditionMechanisms(0)
                myConditionLists(0) = ""
                myConditionMechanisms(0) = ResidualParameterCount
                If ResidualParameterCount < 0 Then myConditionMechanisms(0) = -1
            Else
                myConditionMechanisms = mySupport.getConditionLocations
            End If
            Dim myListOfMeasurements() As String
            ReDim myListOfMeasurements(CountBase1Results - 1)
            If Not IsNothing(myConditionLists) Then
                Dim ConditionNames(0) As String
                Dim CorrectedMeasElementPaths(0) As String
                Dim AddedFileCount As Integer = 0
                Dim XPAth As String = ""
                Dim XPath8 As String = ""
                ' Condition lists are built per output. The two name and path arrays are reused,
                ' and resetting AddedFileCount lets ReDim Preserve resize them to this output's
                ' count.
                For FileNum = 0 To CountBase1Results - 1
                    myListOfMeasurements(FileNum) = ""
                    AddedFileCount = 0
                    For i = 0 To myConditionLists.Count - 1
                        Dim NumberOfFileMeasurements As Integer
                        ' An index of 0 or more points at a post-processor mechanism. A named
                        ' condition takes that mechanism's file path directly and skips the list
                        ' scan. An unnamed one scans the mechanism's corrected-measurement
                        ' condition list.
                        If myConditionMechanisms(i) >= 0 Then
                            If myConditionLists(i) <> "" Then
                                AddedFileCount = AddedFileCount + 1
                                ReDim Preserve ConditionNames(AddedFileCount - 1)
                                ReDim Preserve CorrectedMeasElementPaths(AddedFileCount - 1)
                                ConditionNames(AddedFileCount - 1) = myConditionLists(i)
                                ControlElem = RootElem.SelectSingleNode("Controls/PostProcessorMechanisms/Item[@Index='" & (myConditionMechanisms(i).ToString) & "']/SubItem[@Index='1']")
                                CorrectedMeasElementPaths(AddedFileCount - 1) = ControlElem.GetAttribute("Text")
                                If myListOfMeasurements(FileNum) = "" Then
                                    XPath8 = "Controls/PostProcessorMechanisms/Item[@Index='" & (myConditionMechanisms(i).ToString) & "']/SubItem[@Index='1']/CorrectedMeasurement"
                                    myListOfMeasurements(FileNum) = GetMeasurementDocumentation(RootElem, XPath8)
                                End If
                                Continue For
                            Else
                                XPAth = "Controls/PostProcessorMechanisms/Item[@Index='" & (myConditionMechanisms(i).ToString) & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MeasurementConditionsList"
                                XPath8 = "Controls/PostProcessorMechanisms/Item[@Index='" & (myConditionMechanisms(i).ToString) & "']/SubItem[@Index='1']/CorrectedMeasurement"
                            End If
                        Else
                            ' A negative index reads the condition list of the
                            ' multiple-measurement entry for this run, or of entry 0 outside a
                            ' multiple run.
                            Dim multipleinputmodeindex = MultipleModelInputIndex
                            If multipleinputmodeindex < 0 Then multipleinputmodeindex = 0
                            XPAth = "Controls/MultipleMeasurementsList/Item[@Index='" & (multipleinputmodeindex.ToString) & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MeasurementConditionsList"
                            XPath8 = "Controls/MultipleMeasurementsList/Item[@Index='" & (multipleinputmodeindex.ToString) & "']/SubItem[@Index='1']/CorrectedMeasurement"
                        End If

                        ' Each output's documentation is taken from the first measurement location
                        ' reached.
                        If myListOfMeasurements(FileNum) = "" Then
                            myListOfMeasurements(FileNum) = GetMeasurementDocumentation(RootElem, XPath8)
                        End If

                        ControlElem = RootElem.SelectSingleNode(XPAth)
                        If Not IsNothing(ControlElem) Then
                            ' Val returns 0 for a missing or non-numeric Count, which skips the
                            ' scan.
                            NumberOfFileMeasurements = Val(ControlElem.GetAttribute("Count"))
                            If NumberOfFileMeasurements > 0 Then
                                For j = 0 To NumberOfFileMeasurements - 1
                                    ControlElem = RootElem.SelectSingleNode(XPAth & "/Item[@Index='" & (j.ToString) & "']/SubItem[@Index='1']")
                                    If Not IsNothing(ControlElem) Then
                                        Dim CorrectedMeasElementPath = ControlElem.GetAttribute("Text")
                                        If Not IsNothing(CorrectedMeasElementPath) Then
                                            If ControlElem.GetAttribute("Text") <> "" Then
                                                ControlElem = RootElem.SelectSingleNode(XPAth & "/Item[@Index='" & (j.ToString) & "']")
                                                If Not IsNothing(ControlElem) Then
                                                    Dim myConditionName = ControlElem.GetAttribute("Text")
                                                    If Not IsNothing(myConditionName) Then
                                                        ' A list entry is kept when no condition name was
                                                        ' requested, or when its name equals the requested
                                                        ' one.
                                                        If Not ((myConditionLists(i) <> "") And (myConditionLists(i) <> myConditionName)) Then
                                                            AddedFileCount = AddedFileCount + 1
                                                            ReDim Preserve ConditionNames(AddedFileCount - 1)
                                                            ReDim Preserve CorrectedMeasElementPaths(AddedFileCount - 1)
                                                            CorrectedMeasElementPaths(AddedFileCount - 1) = CorrectedMeasElementPath
                                                            ConditionNames(AddedFileCount - 1) = myConditionName
                                                            ' If the referenced file is missing on disk, it is
                                                            ' rebuilt from the embedded XML under the item into
                                                            ' the Conditions folder, and the path is switched to
                                                            ' the rebuilt file. A missing fragment marks
                                                            ' MechanismList2 fatal, and its report appears in
                                                            ' the final error message.
                                                            If Not My.Computer.FileSystem.FileExists(CorrectedMeasElementPaths(AddedFileCount - 1)) Then
                                                                If Not My.Computer.FileSystem.DirectoryExists(ConditionsDirectories(FileNum)) Then
                                                                    My.Computer.FileSystem.CreateDirectory(ConditionsDirectories(FileNum))
                                                                End If
                                                                Dim path1 As String = ConditionsDirectories(FileNum) & "\" & Path.GetFileName(CorrectedMeasElementPaths(AddedFileCount - 1))
                                                                ControlElem = RootElem.SelectSingleNode(XPAth & "/Item[@Index='" & (j.ToString) & "']/SubItem[@Index='1']")
                                                                If IsNothing(ControlElem) Then
                                                                    MechanismList2.ErrorReport = "Could not find condition " & CorrectedMeasElementPaths(AddedFileCount - 1) & "! Abort calculations."
                                                                    MechanismList2.FatalError = True
                                                                Else
                                                                    Dim IncludedData As XmlElement
                                                                    IncludedData = ControlElem.FirstChild
                                                                    If IsNothing(IncludedData) Then
                                                                        MechanismList2.ErrorReport = "Could not find condition " & CorrectedMeasElementPaths(AddedFileCount - 1) & "! Abort calculations."
                                                                        MechanismList2.FatalError = True
                                                                    Else
                                                                        MakeFileFromXMLFragement(IncludedData, path1)
                                                                        CorrectedMeasElementPaths(AddedFileCount - 1) = path1
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Conditions are added to an output's window only if at least one was
                    ' collected.
                    If AddedFileCount > 0 Then
                        Perturbation(FileNum).AddMeasurementConditions(ConditionNames, CorrectedMeasElementPaths)
                    End If
                Next
            End If
            For i = 0 To CountBase1Results - 1
                If myListOfMeasurements(i) <> "" Then
                    myListOfMeasurements(i) = "Input Measurement Documentation:" & vbCrLf & myListOfMeasurements(i)
                End If
                ' Every post-processor output's documentation is the shared header followed by its
                ' own input documentation, if any.
                Perturbation(i).Documentation = myInfo & myListOfMeasurements(i)
            Next
        End If
        For i = 0 To CountBase1Results - 1
            ' Each window saves its menu to the path built above. Run is called only when the
            ' calculators are to stay open.
            Perturbation(i).SaveMenuHere(MeasDirectories(i))
            If Not CloseCalculators Then
                Perturbation(i).Run()
            End If
        Next
        If Not IsPostProcessor Then
            ' Plots are made only for non-post-processor menus with SavePlotsToDisk = 1, using the
            ' first output's measurement file opened in a new Measurement window.
            Select Case SavePlotsToDisk
                Case 1
                    Dim meas1 As Measurement.Measurement = New Measurement.Measurement
                    meas1.Show()
                    meas1.myOpenMenu(Perturbation(0).MeasurementFileName)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots"
                    If My.Computer.FileSystem.DirectoryExists(InitialMeasFileName) = False Then
                        My.Computer.FileSystem.CreateDirectory(InitialMeasFileName)
                    End If
                    myToolStripDelegate.Invoke("Calculating the statistical bias in real part.", 0, 5)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots\" & MenuFile & "_StatisticalBiasR.png"
                    meas1.SavePlotToDisk(InitialMeasFileName, 0, 3, 5, "95")
                    myToolStripDelegate.Invoke("Calculating the statistical bias in imaginary part.", 1, 5)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots\" & MenuFile & "_StatisticalBiasI.png"
                    meas1.SavePlotToDisk(InitialMeasFileName, 0, 4, 5, "95")
                    myToolStripDelegate.Invoke("Calculating Monte-Carlo statistics 68%.", 2, 5)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots\" & MenuFile & "_MonteCarlo68.png"
                    meas1.SavePlotToDisk(InitialMeasFileName, 0, 1, 2, "36")
                    myToolStripDelegate.Invoke("Calculating Monte-Carlo statistics 95%.", 3, 5)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots\" & MenuFile & "_MonteCarlo95.png"
                    meas1.SavePlotToDisk(InitialMeasFileName, 0, 1, 2, "90")
                    myToolStripDelegate.Invoke("Calculating individual deviations.", 4, 5)
                    InitialMeasFileName = ResultsDirectory_Text & "\Plots\" & MenuFile & "_IndividualDeviations.png"
                    meas1.SavePlotToDisk(InitialMeasFileName, 0, 1, 9, "95")
                    myToolStripDelegate.Invoke("All measurements calculated.", 5, 5)
            End Select
        End If
        ' Reports from both lists are joined and appended to myErrorReport.
        ' CalculatePostProcessorResult clears that field first, so reports from consecutive
        ' multiple-list runs accumulate.
        Dim FinalErrorMessage As String = MechanismList2.ErrorReport
        If MechanismList1.ErrorReport <> "" Then
            FinalErrorMessage = FinalErrorMessage & vbCrLf & MechanismList1.ErrorReport
        End If
        myErrorReport = myErrorReport & FinalErrorMessage
        If FinalErrorMessage = "" Then
            myToolStripDelegate.Invoke("Results in " & ResultsDirectory_Text & ".", 0, 100)
            If myFrequencyListOverride Then
                myToolStripDelegate.Invoke("Could not find a file when trying to set frequency list.", 0, 100)
            End If
        Else
            myToolStripDelegate.Invoke("Some errors reported. Results in " & ResultsDirectory_Text & ".", 0, 100)
            ' DoEvents lets the status text repaint before the modal message boxes block the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()
            MsgBox("Errors reported when calculating perturbed results!", MsgBoxStyle.Exclamation, "Framework Driver")
            ' Reports longer than 100 characters are cut to their first 80 for the dialog.
            If FinalErrorMessage.Count > 100 Then
                FinalErrorMessage = Strings.Left(FinalErrorMessage, 80) & vbCrLf & " ..."
            End If
            MsgBox(FinalErrorMessage, MsgBoxStyle.Exclamation, "Framework Driver")
        End If
    End Sub
    ''' <summary>
    ''' Performs one perturbed solve, either on a worker task or inline, and does nothing when
    ''' CalculateNext is False. A post-processor writes result i to myPaths(i), except while
    ''' residual means are being accumulated. Other supports write their single matrix to
    ''' myPaths(0).
    ''' </summary>
    Private Sub DoComputation(ByVal mySupport As Object, ByVal MechanismList1 As MechanismList, ByVal myPaths() As String, ByVal CalculateNext As Boolean, ByVal myIsPostProcessor As Boolean)
        If CalculateNext Then
            Dim BaseResult As RealMatrix
            If myIsPostProcessor Then
                Dim Base1Results As Object() = mySupport.myBase1Result(MechanismList1)

                ' While residual means are accumulated, only the solve's effect on the mechanism
                ' list is needed, so no result files are written.
                If MechanismList1.CalculateResidualYsMean Then Exit Sub
                Dim n As Integer = Base1Results.Length
                For i = 0 To n - 1
                    Base1Results(i).Write(myPaths(i))
                Next
                Exit Sub
            End If
            BaseResult = mySupport.myBase1Result(MechanismList1)
            BaseResult.Write(myPaths(0), Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Solves once with the given support and list and returns the result through the ByRef array
    ''' without writing any file.
    ''' </summary>
    Private Sub DoComputationTest(ByVal mySupport As Object, ByVal MechanismList1 As MechanismList, ByRef myResult() As RealMatrix)
        myResult = mySupport.myBase1Result(MechanismList1)

    End Sub
    ''' <summary>
    ''' Replaces the grid with the first column of a file measurement's S-parameters, chosen by the
    ''' index code listed below. Codes -1 and -3 return before any lookup. When no file element is
    ''' found, the grid is left unchanged.
    ''' </summary>
    Private Sub FindList(ByRef FrequencyList As RealMatrix, ByVal myIndex As Integer, ByRef RootElement As XmlElement, Optional ByVal MyMultipleListInput As Integer = 0)
        '-2 Multiple file input option
        '-3 Post processor model to be calculated based on imported data file
        '0 or greater number post processor module
        '-1 the model is directly calculated
        '-4 open as option for cascade
        If (myIndex = -1) Or (myIndex = -3) Then Exit Sub
        Dim ControlElem3 As XmlElement
        Dim ControlElem4 As XmlElement
        ControlElem3 = RootElement.SelectSingleNode("Controls/PostProcessorMechanisms")
        If IsNothing(ControlElem3) Then
            ControlElem3 = RootElement.SelectSingleNode("Controls/CascadeElements")
        End If
        If IsNothing(ControlElem3) Then
            ControlElem3 = RootElement.SelectSingleNode("Controls/ModelMechanisms")
        End If
        ControlElem4 = Nothing
        If myIndex >= 0 Then
            ' For a post-processor mechanism, the file is searched in three places in order: a
            ' direct FileMeasurement, the first S-parameter of the corrected measurement, then the
            ' first S-parameter of the plain measurement.
            ControlElem3 = RootElement.SelectSingleNode("Controls/PostProcessorMechanisms/Item[@Index='" & (myIndex.ToString) & "']/SubItem[@Index='1']")
            ControlElem4 = ControlElem3.SelectSingleNode("FileMeasurement")
            If IsNothing(ControlElem4) Then
                ControlElem4 = ControlElem3.SelectSingleNode("CorrectedMeasurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
            If IsNothing(ControlElem4) Then
                ControlElem4 = ControlElem3.SelectSingleNode("Measurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
        ElseIf myIndex = -2 Then
            ' Code -2 uses the same three-step search under the selected multiple-measurement
            ' entry. Here MyMultipleListInput defaults to entry 0.
            ControlElem3 = RootElement.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" & MyMultipleListInput.ToString & "']/SubItem[@Index='1']")
            ControlElem4 = ControlElem3.SelectSingleNode("FileMeasurement")
            If IsNothing(ControlElem4) Then
                ControlElem4 = ControlElem3.SelectSingleNode("CorrectedMeasurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
            If IsNothing(ControlElem4) Then
                ControlElem4 = ControlElem3.SelectSingleNode("Measurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
        Else
            ' Any other code, such as -4, searches the whole document with "//" and takes the
            ' first cascade element that matches, using the same three-step order.
            ControlElem4 = RootElement.SelectSingleNode("//Controls/CascadeElements/Item/SubItem[@Index='1']/FileMeasurement")
            If IsNothing(ControlElem4) Then
                ControlElem4 = RootElement.SelectSingleNode("//Controls/CascadeElements/Item/SubItem[@Index='1']/CorrectedMeasurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
            If IsNothing(ControlElem4) Then
                ControlElem4 = RootElement.SelectSingleNode("//Controls/CascadeElements/Item/SubItem[@Index='1']/Measurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            End If
        End If
        If Not IsNothing(ControlElem4) Then
            Dim FileMeasurementElement1 As FileMeasurementSupport
            ' The element's owner document and node are handed to FileMeasurementSupport.
            ' Vector(1), the first column, is the axis that the rest of this class copies back as
            ' the frequency or time column.
            FileMeasurementElement1 = New FileMeasurementSupport(RootElement.OwnerDocument, ControlElem4)
            Dim FileOutputElement1 As RealMatrix = New RealMatrix(1, 1, "")
            FileOutputElement1 = FileMeasurementElement1.getSParams
            FrequencyList = FileOutputElement1.Vector(1)
        Else
            ' Without a file, two notices are shown and the override flag is set. The grid keeps
            ' the values computed from the menu settings.
            MsgBox("Could not find a file when trying to set frequency list. Choice of grid will default to settings in Post Processor Run>Set output frequenies pull-down menu item.", MsgBoxStyle.Information, "Post Processor warning!")
            MsgBox("To avoid this message in the future check the Post Processor Run>Set output frequenies pull-down menu item and set up the grid there.", MsgBoxStyle.Information, "Post Processor warning!")
            myFrequencyListOverride = True
        End If
    End Sub
    ''' <summary>
    ''' Entry point for post-processor menus. It clears myErrorReport, reads the directory,
    ''' permittivity and simulation count, and applies the optional overrides. It then runs
    ''' DriveUncertaintyCalculations once, or once per multiple-measurement entry into a subfolder
    ''' named after that entry.
    ''' </summary>
    Public Sub CalculatePostProcessorResult(ByRef doc As XmlDocument, ByVal CalculationName As String, Optional ByVal OptionalResultsDirectory As String = "", Optional ByVal OptionalEpsEffR As Double = 0.0#, Optional ByVal OptionalEpsEffI As Double = 0.0#, Optional ByVal OptionalNumberOfMonteCarloSimulations As Integer = -1)
        myErrorReport = ""
        Dim RootElem = doc.DocumentElement
        ' Multiple mode is on only when the MultipleMeasurements control is marked Visible="True".
        Dim ControlElem As XmlElement = RootElem.SelectSingleNode("Controls/MultipleMeasurements")
        Dim DoMultipleMeasurementsList As Boolean = False
        Dim ResultsDirectory_Text As String
        Dim NMultipleMeasurements As Integer
        Dim EpsEffR As Double
        Dim EpsEffI As Double
        Dim NumberOfMonteCarloSimulations As Integer
        If Not IsNothing(ControlElem) Then
            Dim myAttribute As String = ControlElem.GetAttribute("Visible")
            If Not IsNothing(myAttribute) Then
                DoMultipleMeasurementsList = (myAttribute = "True")
            End If
        End If
        ControlElem = RootElem.SelectSingleNode("Controls/getAllMultipleMeasurementsAtOnceCheckBox")
        If Not IsNothing(ControlElem) Then
            Dim myAttribute As String = ControlElem.GetAttribute("Checked")
            myGetAllMultipleMeasurementsAtOnce = (myAttribute = "True")
        End If
        ' A ResultsDirectory text box must exist, because its attribute is read without a check.
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/ResultsDirectory")
        ResultsDirectory_Text = ControlElem.GetAttribute("Text")
        ControlElem = RootElem.SelectSingleNode("Controls/MultipleMeasurementsList")
        ' -1 marks a menu without a multiple-measurement list. Val turns a missing or non-numeric
        ' Count into 0.
        NMultipleMeasurements = -1
        If Not IsNothing(ControlElem) Then
            NMultipleMeasurements = Val(ControlElem.GetAttribute("Count"))
        End If
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/EpsEffR")
        EpsEffR = 1.0#
        If Not IsNothing(ControlElem) Then
            EpsEffR = ValInternational(ControlElem.GetAttribute("Text"))
        End If
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/EpsEffI")
        EpsEffI = 0.0#
        If Not IsNothing(ControlElem) Then
            EpsEffI = ValInternational(ControlElem.GetAttribute("Text"))
        End If
        ControlElem = RootElem.SelectSingleNode("MenuStripTextBoxes/NumberMonteCarloSimulations")
        ' Val gives 0 for non-numeric text, which disables the Monte-Carlo pass unless an override
        ' is passed.
        NumberOfMonteCarloSimulations = Val(ControlElem.GetAttribute("Text"))
        ' Zero means "use the menu value", so a caller cannot force either permittivity part to
        ' exactly 0. Example: passing 0.0 for OptionalEpsEffI keeps the menu's EpsEffI.
        If OptionalEpsEffR <> 0 Then
            EpsEffR = OptionalEpsEffR
        End If
        If OptionalEpsEffI <> 0 Then
            EpsEffI = OptionalEpsEffI
        End If
        ' The default of -1 keeps the menu count. A caller may pass 0 to turn off Monte-Carlo
        ' runs.
        If OptionalNumberOfMonteCarloSimulations >= 0 Then
            NumberOfMonteCarloSimulations = OptionalNumberOfMonteCarloSimulations
        End If
        If OptionalResultsDirectory <> "" Then
            ResultsDirectory_Text = OptionalResultsDirectory
        End If
        If ResultsDirectory_Text = "" Then
            MsgBox("Could not run Post Processor. Try setting Post Processor fixed results directory and running again.", MsgBoxStyle.Information, "Framework Driver: Calculate Post-Processor Result")
            Exit Sub
        End If
        ' Each entry's SubItem 0 text names its subfolder and its measurement. Its SubItem 1 text
        ' is passed as the measurement file name, with index i and plotting off.
        If DoMultipleMeasurementsList And Not myGetAllMultipleMeasurementsAtOnce Then
            If NMultipleMeasurements <= 0 Then
                MsgBox("No items in multiple measurement list.", MsgBoxStyle.Exclamation, "Post-processor error")
                Exit Sub
            End If
            For i = 0 To NMultipleMeasurements - 1
                ControlElem = RootElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" & (i.ToString) & "']/SubItem[@Index='0']")
                Dim myName = ControlElem.GetAttribute("Text")
                ControlElem = RootElem.SelectSingleNode("Controls/MultipleMeasurementsList/Item[@Index='" & (i.ToString) & "']/SubItem[@Index='1']")
                Dim myFullName = ControlElem.GetAttribute("Text")
                Dim myOption = ResultsDirectory_Text & "\" & myName
                If My.Computer.FileSystem.DirectoryExists(myOption) = False Then
                    My.Computer.FileSystem.CreateDirectory(myOption)
                End If
                DriveUncertaintyCalculations(doc, myOption, CalculationName, EpsEffR, EpsEffI, NumberOfMonteCarloSimulations, myName, i, 0, myFullName)
            Next
        Else
            DriveUncertaintyCalculations(doc, ResultsDirectory_Text, CalculationName, EpsEffR, EpsEffI, NumberOfMonteCarloSimulations)
        End If
    End Sub
    ''' <summary>
    ''' Merges two or more measurements listed in CombineSParams. It writes a mean, reproducibility
    ''' components reduced by PCA, and Monte-Carlo files into one Measurement window. When the
    ''' inputs are .meas files, it also writes shared systematic components built from each input's
    ''' perturbed sets. SavePlotsToDisk = 1 adds plots in the data-file branch only.
    ''' </summary>
    Public Sub CalculateCombineResult(ByRef doc As XmlDocument, Optional ByVal SavePlotsToDisk As Integer = -1) '' 0 no plots, 1 create plots
        myToolStripDelegate.Invoke("Expand XML.", 0, 100)
        ExpandXMLMenu(doc, False)
        Dim RootElem = doc.DocumentElement
        Dim ControlElem As XmlElement = RootElem.SelectSingleNode("MenuStripItems/ViewAllCalculationDetails")
        Dim CloseCalculators As Boolean = False
        If Not IsNothing(ControlElem) Then
            ' The calculator window is closed at the end when ViewAllCalculationDetails is
            ' unchecked.
            CloseCalculators = (ControlElem.Attributes("Checked").Value = "False")
        End If
        Dim CombineSParams As XmlElement = RootElem.SelectSingleNode("Controls/CombineSParams")
        Dim sNumberElements As String = CombineSParams.GetAttribute("Count")
        Dim NumberMeasurements As Integer = Val(sNumberElements)
        ' At least two inputs are required. The reproducibility scaling divides by Count - 1,
        ' which would be zero for one input.
        If NumberMeasurements < 2 Then
            MsgBox("Not enough measurements to combine!", MsgBoxStyle.Exclamation, "Combine")
            myToolStripDelegate.Invoke("Calculation aborted. Not enough measurements to combine.", 0, 100)
            Exit Sub
        End If
        Dim WriteOutBinary As Boolean = False
        Dim BinaryFileTypeElem As XmlElement
        BinaryFileTypeElem = RootElem.SelectSingleNode("MenuStripItems/Binary")
        If Not IsNothing(BinaryFileTypeElem) Then
            WriteOutBinary = BinaryFileTypeElem.Attributes("Checked").Value = "True"
        End If
        Dim DoPrincipleComponentAnalysisElem As XmlElement
        Dim DoPrincipleComponentAnalysis As Boolean = False
        DoPrincipleComponentAnalysisElem = RootElem.SelectSingleNode("MenuStripItems/CheckSignificanceBetween")
        If Not IsNothing(DoPrincipleComponentAnalysisElem) Then
            DoPrincipleComponentAnalysis = DoPrincipleComponentAnalysisElem.Attributes("Checked").Value = "True"
        End If
        Dim SubstitueIdealForMeanElem As XmlElement
        Dim SubstitueIdealForMean As Boolean = False
        Dim IdealElem As XmlElement = Nothing
        SubstitueIdealForMeanElem = RootElem.SelectSingleNode("Controls/SubstitueIdealForMean")
        If Not IsNothing(SubstitueIdealForMeanElem) Then
            SubstitueIdealForMean = SubstitueIdealForMeanElem.Attributes("Checked").Value = "True"
            If SubstitueIdealForMean Then
                IdealElem = RootElem.SelectSingleNode("Controls/Ideal")
            End If
        End If
        ' The mean type is reset on every call and becomes 2 (power averaging) when
        ' FormMeanOfPowers is checked. That element must exist.
        myMeanType = 0
        Dim FormMeanOfPowers As XmlElement = RootElem.SelectSingleNode("Controls/FormMeanOfPowers")
        If FormMeanOfPowers.GetAttribute("Checked") = "True" Then myMeanType = 2


        ' Fixed to True, so PCA is always applied to the reproducibility deviations.
        Dim VectorErrorAversion = True
        sNumberElements = CType(RootElem.SelectSingleNode("Controls/CombineSParams/Item[@Index='0']/SubItem[@Index='1']"), XmlElement).GetAttribute("Text")
        ' The first input's file extension, compared in lower case, selects the .meas branch or
        ' the plain data-file branch.
        Dim IsMeasFile = Path.GetExtension(sNumberElements).ToLower = ".meas" Or Path.GetExtension(sNumberElements).ToLower = ".meas_archive"
        Dim ResultsDirectory As String = CType(RootElem.SelectSingleNode("MenuStripTextBoxes/ResultsDirectory"), XmlElement).GetAttribute("Text")
        Dim ResultsName As String = CType(RootElem.SelectSingleNode("MenuStripTextBoxes/ResultsName"), XmlElement).GetAttribute("Text")
        If My.Computer.FileSystem.DirectoryExists(ResultsDirectory) = False Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory)
        End If
        If My.Computer.FileSystem.DirectoryExists(ResultsDirectory & "\Reproducability") = False Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory & "\Reproducability")
        End If
        ' Convert.ToInt32 throws on non-integer text, unlike the Val parsing used elsewhere in
        ' this class.
        Dim NumberOfMonteCarloSimulations As Integer = Convert.ToInt32(CType(RootElem.SelectSingleNode("MenuStripTextBoxes/NumberMonteCarloSimulations"), XmlElement).GetAttribute("Text"))
        ' With UncertInMean checked, components are scaled for the uncertainty of the mean and the
        ' result is named ResultsName.meas. Otherwise components stay unscaled and the file ends
        ' in _ErrorInSingleResult.meas.
        Dim ResultPerturbCorrect As Boolean = (CType(RootElem.SelectSingleNode("Controls/UncertInMean"), XmlElement).GetAttribute("Checked") = "True")
        Dim CombineOutputSParamString = ResultsDirectory & "\" & ResultsName & ".meas"
        If Not ResultPerturbCorrect Then
            CombineOutputSParamString = ResultsDirectory & "\" & ResultsName & "_ErrorInSingleResult.meas"
        End If
        If IsMeasFile Then
            Dim Measurement1 As Measurement.Measurement
            Dim NFrequency, NElements As Integer
            Dim Count1 As Integer = NumberMeasurements
            Dim SubElem As XmlElement
            ' The first input's S-parameters are looked up under its corrected measurement first,
            ' then under its plain measurement.
            Dim DC_SParamElement As XmlElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MeasSParams")
            If IsNothing(DC_SParamElement) Then
                DC_SParamElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/Measurement/Controls/MeasSParams")
            End If
            sNumberElements = CombineSParams.GetAttribute("Count")
            If sNumberElements = "0" Then
                MsgBox("Invalid measurement", MsgBoxStyle.Exclamation, "Combine")
                Exit Sub
            End If
            sNumberElements = CType(DC_SParamElement.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']"), XmlElement).GetAttribute("Text")
            Dim DataType As String
            ' The output extension comes from the first input's S-parameter file with "_binary"
            ' removed. It is re-added when binary output is on. The .variables and .waveform types
            ' affect the column count in the between-group check.
            DataType = Path.GetExtension(sNumberElements)
            DataType = DataType.Replace("_binary", "")
            Dim IsVar = DataType = ".variables" Or DataType = ".waveform"
            If WriteOutBinary Then
                DataType = DataType & "_binary"
            End If
            Dim FileMeasurementElement As XmlElement = DC_SParamElement.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            ' These sizes from the file element only seed the allocations. They are replaced by
            ' the dimensions of the first matrix actually read.
            sNumberElements = FileMeasurementElement.GetAttribute("NCols")
            NElements = Val(sNumberElements)
            sNumberElements = FileMeasurementElement.GetAttribute("Count")
            NFrequency = CInt(Val(sNumberElements))
            Dim PerturbedSParamElement As XmlElement
            PerturbedSParamElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MonteCarloPerturbedSParams")
            If IsNothing(PerturbedSParamElement) Then
                PerturbedSParamElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/Measurement/Controls/MonteCarloPerturbedSParams")
            End If
            sNumberElements = PerturbedSParamElement.GetAttribute("Count")
            Dim NumberMonteCarloInFile As Integer = CInt(Val(sNumberElements))
            ' The simulation count cannot exceed what the first input holds. Example: 500
            ' requested but 200 stored gives 200.
            NumberMonteCarloInFile = Math.Min(NumberMonteCarloInFile, NumberOfMonteCarloSimulations)
            NumberOfMonteCarloSimulations = NumberMonteCarloInFile
            PerturbedSParamElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/CorrectedMeasurement/Controls/PerturbedSParams")
            If IsNothing(PerturbedSParamElement) Then
                PerturbedSParamElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/Measurement/Controls/PerturbedSParams")
            End If
            sNumberElements = PerturbedSParamElement.GetAttribute("Count")
            Dim NumberPerturbed As Integer = CInt(Val(sNumberElements))
            Measurement1 = New Measurement.Measurement
            Dim j, k As Integer
            Dim CMeas2 As RealMatrix
            Dim OutputSParamString As String
            ' Arrays run from 0 to Count1. Js(i) holds input i, starting at 1, and S0p(0) is
            ' reserved for the mean before PCA.
            Dim Js(Count1), S0p(Count1) As RealMatrix
            Dim S0pMean, Measurement2, SsVar As RealMatrix
            Dim Js2(,) As RealMatrix
            Dim Nv As Integer()
            Dim isSys(,) As Boolean
            Measurement1.Show()
            Measurement1.StartNewMenu(My.Application.Info.AssemblyName, My.Application.Info.Version.ToString, myMenuFile, "")
            myToolStripDelegate.Invoke("Forming mean", 0, 100)
            'Get the scattering parmeters of each measurement
            For i = 1 To Count1
                Js(i) = New RealMatrix(NFrequency, NElements, DataType)
                SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']")
                If IsNothing(SubElem) Then
                    SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/MeasSParams/Item[@Index='0']/SubItem[@Index='1']")
                End If
                ' GetRealMatrix replaces Js(i) through ByRef, so the pre-sized matrix is
                ' discarded. Mean-type conversion is also applied at this point.
                GetRealMatrix(SubElem, Js(i))
                If i = 1 Then
                    NFrequency = Js(i).NRows
                    NElements = Js(i).NCols
                End If
            Next
            'We either assign the ideal element, or average the measurements, to get the mean measurement
            S0pMean = New RealMatrix(NFrequency, NElements, DataType)
            If SubstitueIdealForMean Then
                SubElem = IdealElem.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']")
                GetRealMatrix(SubElem, S0pMean)
            Else
                For i = 1 To Count1
                    ' An equal-weight mean of all inputs. Example: with three inputs, each
                    ' contributes 1/3 of its values.
                    S0pMean = S0pMean + 1 / Count1 * Js(i)
                Next
            End If
            ' The axis column is restored from the first input, so averaging or the ideal data
            ' never alter the frequency values.
            S0pMean.Vector(1) = Js(1).Vector(1)

            OutputSParamString = ResultsDirectory & "\" & ResultsName & "_Mean" & DataType
            NormalizeAndWriteOutput(S0pMean, OutputSParamString)
            Measurement1.StuffMainFile(OutputSParamString)
            S0p(0) = S0pMean
            For i = 1 To Count1
                myToolStripDelegate.Invoke("Forming Js(Srms)", i, Count1)
                S0p(i) = New RealMatrix(NFrequency, NElements, DataType)
                ' Deviations scaled by sqrt(1/(N-1)) make the sum of their outer products equal
                ' the sample covariance. Example: N = 5 gives a factor of 0.5.
                S0p(i) = Math.Sqrt(1 / (Count1 - 1)) * (Js(i) - S0pMean)
            Next
            Dim CountDS As Integer = Count1
            If VectorErrorAversion Then
                ' PCA returns a new array. Its length minus one is the number of components walked
                ' from index 1 below.
                S0p = PCA(S0p, 1, False, False)
                CountDS = S0p.Length - 1
            End If
            For i = 1 To CountDS
                myToolStripDelegate.Invoke("Adding reproducability", i, Count1)
                CMeas2 = New RealMatrix(NFrequency, NElements, DataType)
                If ResultPerturbCorrect Then
                    ' Each component is added to the mean, scaled by sqrt(1/N) for uncertainty in
                    ' the mean. Example: N = 4 halves each component.
                    CMeas2 = S0pMean + Math.Sqrt(1 / Count1) * S0p(i)
                Else
                    CMeas2 = S0pMean + S0p(i)
                End If
                OutputSParamString = ResultsDirectory & "\" & ResultsName & "_CV_Srms_" & i.ToString & DataType
                CMeas2.Vector(1) = Js(1).Vector(1)
                NormalizeAndWriteOutput(CMeas2, OutputSParamString)
                ' Each component is registered as a covariance file named ResultsName_Reproduce
                ' plus its number, with CountDS - 1 degrees of freedom.
                Measurement1.StuffCVFile(OutputSParamString, ResultsName & "_Reproduce" & (i).ToString, CountDS - 1)
            Next
            myToolStripDelegate.Invoke("Splitting shared and non-shared mechanisms", 0, 100)
            ' Nv(i) is the number of perturbed results stored in input i, and NV1 is the largest
            ' such number, used to size the tables below.
            ReDim Nv(NumberMeasurements)
            Dim NV1 = -1
            For i = 1 To NumberMeasurements
                SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/PerturbedSParams")
                If IsNothing(SubElem) Then
                    SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/PerturbedSParams")
                End If
                sNumberElements = SubElem.GetAttribute("Count")
                Nv(i) = Val(sNumberElements)
                If Nv(i) > NV1 Then NV1 = Nv(i)
            Next
            ReDim Js2(NumberMeasurements, NV1)
            ReDim isSys(NumberMeasurements, NV1)
            Dim NameMatrix(NumberMeasurements, NV1) As String
            ' A flat copy of all names at position (i-1)*NV1 + j-1. Example: NV1 = 5, i = 2, j = 3
            ' gives position 7. Slots not filled stay Nothing.
            Dim PerturbedNames(NumberMeasurements * NV1) As String
            Dim Values(NumberMeasurements, NV1) As Double
            Dim PerturbedValues(NumberMeasurements * NV1) As Double
            For i = 1 To NumberMeasurements
                For j = 1 To Nv(i)
                    SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='2']")
                    If IsNothing(SubElem) Then
                        SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='2']")
                    End If
                    ' SubItem 2 holds the mechanism name and SubItem 3 a number passed with the
                    ' covariance file. SubItem 1 holds the perturbed S-parameters.
                    sNumberElements = SubElem.GetAttribute("Text")
                    NameMatrix(i, j) = sNumberElements
                    PerturbedNames((i - 1) * NV1 + j - 1) = sNumberElements
                    SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='3']")
                    If IsNothing(SubElem) Then
                        SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='3']")
                    End If
                    If Not IsNothing(SubElem) Then
                        sNumberElements = SubElem.GetAttribute("Text")
                        If IsNumericInternational(sNumberElements) Then
                            Values(i, j) = ValInternational(sNumberElements)
                            PerturbedValues((i - 1) * NV1 + j - 1) = ValInternational(sNumberElements)
                        End If
                    End If
                    SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                    If IsNothing(SubElem) Then
                        SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/PerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                    End If
                    sNumberElements = SubElem.GetAttribute("Text")
                    GetRealMatrix(SubElem, Js2(i, j))
                Next
            Next
            For i = 1 To NumberMeasurements
                For j = 1 To Nv(i)
                    Dim CInput As Integer
                    CInput = 0
                    ' Counts how often this name appears among all inputs' names, ignoring the two
                    ' calibration names. It is marked shared when that count equals the number of
                    ' inputs. Example: three inputs each listing "Cable" once give 3, so it is
                    ' shared.
                    For Each myPerturbedName As String In PerturbedNames
                        If NameMatrix(i, j) = myPerturbedName Then
                            If (myPerturbedName <> "AfterCalibration") And (myPerturbedName <> "BeforeCalibration") Then
                                CInput = CInput + 1
                            End If
                        End If
                    Next
                    isSys(i, j) = CInput = Count1
                Next
            Next
            Dim Nu As Integer = 0
            ' Shared mechanisms are enumerated from the first input's list. Each one averages the
            ' matching perturbed matrices of all inputs with weight 1/N and is written as _CV_Ss_
            ' plus its zero-based position.
            For j = 1 To Nv(1)
                myToolStripDelegate.Invoke("Adding shared systematic mechanisms", j, Nv(1))
                If isSys(1, j) Then
                    Nu = Nu + 1
                    SsVar = New RealMatrix(NFrequency, NElements, DataType)
                    For i = 1 To Count1
                        For k = 1 To Nv(i)
                            If NameMatrix(1, j) = NameMatrix(i, k) Then SsVar = SsVar + 1 / Count1 * Js2(i, k)
                        Next
                    Next
                    OutputSParamString = ResultsDirectory & "\" & ResultsName & "_CV_Ss_" & (j - 1).ToString & DataType
                    SsVar.Vector(1) = Js2(1, 1).Vector(1)
                    NormalizeAndWriteOutput(SsVar, OutputSParamString)
                    Measurement1.StuffCVFile(OutputSParamString, NameMatrix(1, j), Values(1, j))
                End If
            Next
            'Between result
            If DoPrincipleComponentAnalysis Then
                Dim N_nu As Integer = 0
                For i = 1 To Count1
                    For j = 1 To Nv(i)
                        If isSys(i, j) = False Then N_nu = N_nu + 1
                    Next
                Next
                Dim ncols As Integer = NElements
                ' For .variables or .waveform data with three columns, only column 2 is stacked.
                If (NElements = 3) And IsVar Then ncols = 2
                Dim S0p_nu(N_nu) As RealMatrix
                Dim NonSharedCount As Integer = 0
                For i = 1 To Count1
                    For j = 1 To Nv(i)
                        If isSys(i, j) = False Then
                            myToolStripDelegate.Invoke("Adding non-shared mechanisms", NonSharedCount, N_nu)
                            NonSharedCount = NonSharedCount + 1
                            S0p_nu(NonSharedCount) = New RealMatrix(NFrequency, NElements, DataType)
                            S0p_nu(NonSharedCount) = Js2(i, j) - Js(i)
                            S0p_nu(NonSharedCount).Vector(1) = Js2(1, 1).Vector(1)
                        End If
                    Next
                Next
                ' Columns 2 to ncols are stacked frequency by frequency. Example: 10 frequencies
                ' and ncols = 3 place column 2 in rows 1 to 10 and column 3 in rows 11 to 20.
                Dim Y0 As New RealMatrix(NFrequency * (ncols - 1), N_nu, "")
                For i = 1 To N_nu
                    For c = 2 To ncols
                        For r = 1 To NFrequency
                            Y0.Element(r + (c - 2) * NFrequency, i) = S0p_nu(i).Element(r, c)
                        Next
                    Next
                Next
                ' YSp has Count1 columns, but only the first CountDS are filled from the PCA
                ' components.
                Dim YSp As New RealMatrix(NFrequency * (ncols - 1), Count1, "")
                For j = 1 To CountDS
                    For c = 2 To ncols
                        For r = 1 To NFrequency
                            YSp.Element(r + (c - 2) * NFrequency, j) = S0p(j).Element(r, c)
                        Next
                    Next
                Next
                ' Q2 is the average number of non-shared perturbations per input. Example: 6 over
                ' 3 inputs gives 2, so the Y0 factor becomes 1/(3*(2-1)) = 1/3.
                Dim Q2 As Double = N_nu / Count1
                Dim S0P_nu2 As New RealMatrix(NFrequency * (ncols - 1), NFrequency * (ncols - 1), "")
                Dim S0P_nu3 As New RealMatrix(NFrequency * (ncols - 1), NFrequency * (ncols - 1), "")
                S0P_nu2 = 1 / (Count1 * (Q2 - 1)) * Y0 * Transpose(Y0)
                S0P_nu3 = Q2 * YSp * Transpose(YSp)
                ' A negative determinant of the estimated between covariance only triggers a
                ' message. The calculation continues.
                If alglib.rmatrixdet((1 / Q2 * (S0P_nu3 - S0P_nu2)).Rarray) < 0 Then
                    MsgBox("Warning: The determinant of the estimator of the between covariance matrix is negative." & vbCrLf & "This indicates that the between errors are insignificant." & vbCrLf & "It may be better to pool all measurements together in this module rather than splitting measurements into groups.")
                End If
            End If
            If NumberOfMonteCarloSimulations > 0 Then
                If ResultPerturbCorrect Then
                    ' Each input gets its own random source, built from the text of its SubItem 1.
                    Dim MC(Count1) As RndSet
                    Dim MCSeed As String
                    For i = 1 To Count1
                        myToolStripDelegate.Invoke("Assigning seeds to components of reproducability", i, Count1)
                        SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']")
                        MCSeed = SubElem.GetAttribute("Text")
                        MC(i) = New RndSet(MCSeed, 4, 0.0#)
                    Next
                    ' Both limits default to 3.0 and are replaced only by numeric text. Both text
                    ' boxes must exist.
                    Dim UpLimit As Double = 3.0#
                    Dim DownLimit As Double = 3.0#
                    SubElem = RootElem.SelectSingleNode("MenuStripTextBoxes/UpperGaussianLimit")
                    MCSeed = SubElem.GetAttribute("Text")
                    If IsNumericInternational(MCSeed) Then
                        UpLimit = ValInternational(MCSeed)
                    End If
                    SubElem = RootElem.SelectSingleNode("MenuStripTextBoxes/LowerGaussianLimit")
                    MCSeed = SubElem.GetAttribute("Text")
                    If IsNumericInternational(MCSeed) Then
                        DownLimit = ValInternational(MCSeed)
                    End If
                    Dim CV_Transpose As RealMatrix
                    Dim CVMean(Count1) As RealMatrix
                    Dim CVMeanOverall As RealMatrix = New RealMatrix(NFrequency, NElements, DataType)
                    ' CVMean(i) is the mean of input i's Monte-Carlo sets, and CVMeanOverall is
                    ' the equal-weight mean of those means.
                    For i = 1 To Count1
                        CVMean(i) = New RealMatrix(NFrequency, NElements, DataType)
                        CV_Transpose = New RealMatrix(NFrequency, NElements, DataType)
                        For k = 1 To NumberOfMonteCarloSimulations
                            SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (k - 1).ToString & "']/SubItem[@Index='1']")
                            If IsNothing(SubElem) Then
                                SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (k - 1).ToString & "']/SubItem[@Index='1']")
                            End If
                            sNumberElements = SubElem.GetAttribute("Text")
                            GetRealMatrix(SubElem, CV_Transpose)
                            CVMean(i) = CVMean(i) + 1 / NumberOfMonteCarloSimulations * CV_Transpose
                        Next
                        CVMeanOverall = CVMeanOverall + 1 / Count1 * CVMean(i)
                    Next
                    Dim CvMean1(Count1) As RealMatrix
                    CvMean1(0) = New RealMatrix(NFrequency, NElements, DataType)
                    CvMean1(0).Fill(CVMeanOverall)
                    For i = 1 To Count1
                        CvMean1(i) = New RealMatrix(NFrequency, NElements, DataType)
                        ' The deviations of each input's Monte-Carlo mean use the same
                        ' sqrt(1/(N-1)) scaling and are reduced by PCA. CountMC components are
                        ' used.
                        CvMean1(i) = Math.Sqrt(1 / (Count1 - 1)) * (CVMean(i) - CVMeanOverall)
                    Next
                    Dim CountMC As Integer = Count1
                    CvMean1 = PCA(CvMean1, 1, False, False)
                    CountMC = CvMean1.Length - 1
                    ' Output j averages the j-th Monte-Carlo matrices of all inputs. It then adds
                    ' each component times a random draw divided by sqrt(N), so draws of 1 with N
                    ' = 4 add half of each component.
                    For j = 1 To NumberOfMonteCarloSimulations
                        myToolStripDelegate.Invoke("Adding means of the Monte-Carlo Vectors", j, NumberOfMonteCarloSimulations)
                        Measurement2 = New RealMatrix(NFrequency, NElements, DataType)
                        For i = 1 To Count1
                            CV_Transpose = New RealMatrix(NFrequency, NElements, DataType)
                            SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                            If IsNothing(SubElem) Then
                                SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                            End If
                            sNumberElements = SubElem.GetAttribute("Text")
                            GetRealMatrix(SubElem, CV_Transpose)
                            Measurement2 = Measurement2 + 1 / Count1 * CV_Transpose
                        Next
                        For i = 1 To CountMC
                            Dim myRnd = MC(i).NewRandomNumber(0, UpLimit, DownLimit)
                            Measurement2 = Measurement2 + myRnd / Math.Sqrt(Count1) * CvMean1(i)
                        Next
                        ' The axis column is taken from the mean so the random additions leave the
                        ' frequency values intact.
                        Measurement2.Vector(1) = S0pMean.Vector(1)
                        OutputSParamString = ResultsDirectory & "\" & ResultsName & "_MC_" & j.ToString & DataType
                        NormalizeAndWriteOutput(Measurement2, OutputSParamString)
                        Measurement1.StuffMCFile(OutputSParamString)
                    Next
                Else
                    ' Without mean scaling, output j copies the j-th Monte-Carlo set of inputs
                    ' taken in turn. Example with three inputs: outputs 1 to 4 come from inputs 1,
                    ' 2, 3, 1. Fewer than 10 runs per input only triggers a warning.
                    If NumberOfMonteCarloSimulations < 10 * Count1 Then
                        MsgBox("Warning: You may not have enough Monte-Carlo simulations to perform this operation reliably. Consider increasing the number of Monte-Carlo simultaions", MsgBoxStyle.Information, "FrameworkDriver:Combine")
                    End If
                    Dim IndexVal As Integer = 1
                    For j = 1 To NumberOfMonteCarloSimulations
                        myToolStripDelegate.Invoke("Adding means of the Monte-Carlo Vectors", j, NumberOfMonteCarloSimulations)
                        Measurement2 = New RealMatrix(NFrequency, NElements, DataType)
                        SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (IndexVal - 1).ToString & "']/SubItem[@Index='1']/CorrectedMeasurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                        If IsNothing(SubElem) Then
                            SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (IndexVal - 1).ToString & "']/SubItem[@Index='1']/Measurement/Controls/MonteCarloPerturbedSParams/Item[@Index='" & (j - 1).ToString & "']/SubItem[@Index='1']")
                        End If
                        sNumberElements = SubElem.GetAttribute("Text")
                        GetRealMatrix(SubElem, Measurement2)
                        OutputSParamString = ResultsDirectory & "\" & ResultsName & "_MC_" & j.ToString & DataType
                        NormalizeAndWriteOutput(Measurement2, OutputSParamString)
                        Measurement1.StuffMCFile(OutputSParamString)
                        IndexVal = IndexVal + 1
                        If IndexVal > NumberMeasurements Then IndexVal = 1
                    Next

                End If


            End If
            Measurement1.SaveMenuHere(CombineOutputSParamString)
            If CloseCalculators Then
                Measurement1.Close()
            End If
        Else
            ' The data-file branch reads each input's matrix from XML embedded under its item.
            ' Without stored perturbed sets, Monte-Carlo outputs are generated from the
            ' reproducibility components alone.
            Dim CMeas1 As RealMatrix
            Dim Measurement1 As Measurement.Measurement
            Dim NFrequency, NElements As Integer
            Dim Count1 = NumberMeasurements
            sNumberElements = CType(CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']"), XmlElement).GetAttribute("Text")
            Dim DataType As String
            DataType = Path.GetExtension(sNumberElements)
            DataType = DataType.Replace("_binary", "")
            If WriteOutBinary Then
                DataType = DataType & "_binary"
            End If
            Dim FileMeasurementElement As XmlElement = CombineSParams.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']/FileMeasurement")
            sNumberElements = FileMeasurementElement.GetAttribute("NCols")
            NElements = CInt(Val(sNumberElements))
            sNumberElements = FileMeasurementElement.GetAttribute("Count")
            NFrequency = CInt(Val(sNumberElements))
            Dim OutputSParamString As String
            Dim Js(Count1), Measurement2 As RealMatrix
            Dim CvMeanOverall As RealMatrix
            Dim SubElem As XmlElement
            Measurement1 = New Measurement.Measurement
            Measurement1.Show()
            Measurement1.StartNewMenu(My.Application.Info.AssemblyName, My.Application.Info.Version.ToString, myMenuFile, "")
            myToolStripDelegate.Invoke("Forming mean", 0, 100)
            'Get the scattering parmeters of each measurement
            For i = 1 To Count1
                Js(i) = New RealMatrix(NFrequency, NElements, DataType)
                SubElem = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']")
                GetRealMatrix(SubElem, Js(i))
                If i = 1 Then
                    NFrequency = Js(i).NRows
                    NElements = Js(i).NCols
                End If
            Next
            ' Here CvMeanOverall holds only the first input's axis column, which is copied into
            ' each written matrix.
            CvMeanOverall = New RealMatrix(NFrequency, 1, "")
            CvMeanOverall.Vector(1) = Js(1).Vector(1)
            CMeas1 = New RealMatrix(NFrequency, NElements, DataType)
            If SubstitueIdealForMean Then
                SubElem = IdealElem.SelectSingleNode("Item[@Index='0']/SubItem[@Index='1']")
                GetRealMatrix(SubElem, CMeas1)
            Else
                For i = 1 To Count1
                    CMeas1 = CMeas1 + 1 / Count1 * Js(i)
                Next
            End If
            CMeas1.Vector(1) = Js(1).Vector(1)
            OutputSParamString = ResultsDirectory & "\" & ResultsName & "_Mean" & DataType
            NormalizeAndWriteOutput(CMeas1, OutputSParamString)
            Measurement1.StuffMainFile(OutputSParamString)
            Dim S0p_nu1(Count1) As RealMatrix
            S0p_nu1(0) = New RealMatrix(NFrequency, NElements, DataType)
            S0p_nu1(0).Fill(CMeas1)
            ' The same sqrt(1/(N-1)) deviation scaling used in the .meas branch, applied before
            ' PCA.
            For i = 1 To Count1
                myToolStripDelegate.Invoke("Forming Js(Srms)", i, Count1)
                S0p_nu1(i) = New RealMatrix(NFrequency, NElements, DataType)
                S0p_nu1(i) = Math.Sqrt(1 / (Count1 - 1)) * (Js(i) - CMeas1)
            Next
            Dim CountDS1 As Integer = Count1
            If VectorErrorAversion Then
                S0p_nu1 = PCA(S0p_nu1, 1, False, False)
                CountDS1 = S0p_nu1.Length - 1
            End If
            For i = 1 To CountDS1
                myToolStripDelegate.Invoke("Adding reproducability", i, Count1)
                Measurement2 = New RealMatrix(NFrequency, NElements, DataType)
                If ResultPerturbCorrect Then
                    Measurement2 = CMeas1 + Math.Sqrt(1 / Count1) * S0p_nu1(i)
                Else
                    Measurement2 = CMeas1 + S0p_nu1(i)
                End If
                OutputSParamString = ResultsDirectory & "\" & ResultsName & "_CV_Srms_" & i.ToString & DataType
                Measurement2.Vector(1) = CvMeanOverall
                NormalizeAndWriteOutput(Measurement2, OutputSParamString)
                Measurement1.StuffCVFile(OutputSParamString, ResultsName & "_Reproduce" & (i).ToString, CountDS1 - 1)
            Next
            ' One random source is built per PCA component, seeded from the text of the item at
            ' the same position.
            Dim MC1(CountDS1) As RndSet
            Dim MCSeed As String
            Dim SubElem1 As XmlElement
            For i = 1 To CountDS1
                myToolStripDelegate.Invoke("Assigning seeds to components of reproducability", i, CountDS1)
                SubElem1 = CombineSParams.SelectSingleNode("Item[@Index='" & (i - 1).ToString & "']/SubItem[@Index='1']")
                MCSeed = SubElem1.GetAttribute("Text")
                MC1(i) = New RndSet(MCSeed, 4, 0.0#)
            Next
            Dim UpLimit As Double = 3.0#
            Dim DownLimit As Double = 3.0#
            SubElem1 = RootElem.SelectSingleNode("MenuStripTextBoxes/UpperGaussianLimit")
            MCSeed = SubElem1.GetAttribute("Text")
            If IsNumericInternational(MCSeed) Then
                UpLimit = ValInternational(MCSeed)
            End If
            SubElem1 = RootElem.SelectSingleNode("MenuStripTextBoxes/LowerGaussianLimit")
            MCSeed = SubElem1.GetAttribute("Text")
            If IsNumericInternational(MCSeed) Then
                DownLimit = ValInternational(MCSeed)
            End If
            Dim MCIter As Integer = NumberOfMonteCarloSimulations
            Dim MCAddIter As Integer
            ' Each output starts from a copy of the mean and adds every component times a random
            ' draw. Draws beyond a positive limit are redrawn; a limit of 0 or less removes that
            ' bound. Example: with an upper limit of 3, a draw of 3.4 is replaced.
            For V = 1 To MCIter
                myToolStripDelegate.Invoke("Adding means of the Monte-Carlo Vectors", V, NumberOfMonteCarloSimulations)
                Measurement2 = New RealMatrix(NFrequency, NElements, DataType)
                Measurement2.Fill(CMeas1)
                MCAddIter = CountDS1
                For i = 1 To MCAddIter
                    Dim myRndNumber = MC1(i).NewRandomNumber(0, UpLimit, DownLimit)
                    While ((UpLimit > 0) And (myRndNumber > UpLimit)) Or ((DownLimit > 0) And (myRndNumber < -DownLimit))
                        myRndNumber = MC1(i).NewRandomNumber(0, UpLimit, DownLimit)
                    End While
                    ' The sqrt(1/N) factor is applied only when the uncertainty of the mean was
                    ' requested, matching the reproducibility files.
                    If ResultPerturbCorrect Then
                        Measurement2 = Measurement2 + Math.Sqrt(1 / Count1) * S0p_nu1(i) * myRndNumber
                    Else
                        Measurement2 = Measurement2 + S0p_nu1(i) * myRndNumber
                    End If
                Next
                Measurement2.Vector(1) = CvMeanOverall
                OutputSParamString = ResultsDirectory & "\" & ResultsName & "_MC_" & V.ToString & DataType
                NormalizeAndWriteOutput(Measurement2, OutputSParamString)
                Measurement1.StuffMCFile(OutputSParamString)
            Next
            Measurement1.SaveMenuHere(CombineOutputSParamString)
            ' Case 1 saves two plots. The default of -1, and 0, save none.
            Select Case SavePlotsToDisk
                Case 1
                    myToolStripDelegate.Invoke("Calculating the standard deviation of the real part of the load measurements.", 0, 1)
                    OutputSParamString = ResultsDirectory & "\" & ResultsName & "_StdDevReal.png"
                    Measurement1.SavePlotToDisk(OutputSParamString, 0, 3, 0, "95")
                    myToolStripDelegate.Invoke("Calculating the standard deviation of the imaginary part of the load measurements.", 0, 1)
                    OutputSParamString = ResultsDirectory & "\" & ResultsName & "_StdDevImag.png"
                    Measurement1.SavePlotToDisk(OutputSParamString, 0, 4, 0, "95")
            End Select
            If CloseCalculators Then
                Measurement1.Close()
            End If
        End If
        ' The final status names the combined .meas path chosen at the start.
        myToolStripDelegate.Invoke("Done! Results stored in " & CombineOutputSParamString, 0, 100)
    End Sub
    ''' <summary>
    ''' Fills the ByRef matrix either from the file named in the element's Text or from the
    ''' element's first child XML. It then applies the mean-type conversion. Columns are taken in
    ''' pairs (2,3), (4,5) and so on, so a matrix being converted must have an odd number of
    ''' columns.
    ''' </summary>
    Private Sub GetRealMatrix(ByRef SubElem As XmlElement, ByRef myRealMatrix As RealMatrix, Optional ByVal ReadFromDisk As Boolean = False)
        If ReadFromDisk Then
            Dim sNumberElements As String = SubElem.GetAttribute("Text")
            myRealMatrix.Read(sNumberElements, Nothing)
        Else
            Dim SubElem1 As XmlElement = SubElem.FirstChild
            Dim MyReadXMLDocument = New XmlDocument
            Dim xmldecl As XmlDeclaration
            xmldecl = MyReadXMLDocument.CreateXmlDeclaration("1.0", Nothing, Nothing)
            'Add the new node to the document.
            MyReadXMLDocument.AppendChild(xmldecl)
            ' ImportNode makes a deep copy owned by the new document; an XmlDocument cannot append
            ' a node that belongs to another document.
            Dim ImportedNode As Xml.XmlNode = MyReadXMLDocument.ImportNode(SubElem1, True)
            MyReadXMLDocument.AppendChild(ImportedNode)
            ' The standalone document is parsed with no element given. getSParams returns a new
            ' matrix that replaces the caller's.
            Dim FileMeasurementElement As FileMeasurementSupport = New FileMeasurementSupport(MyReadXMLDocument, Nothing)
            myRealMatrix = FileMeasurementElement.getSParams
        End If
        If myMeanType > 0 Then
            ' For each value pair the first column becomes re² + im² and the second becomes 0.
            ' Example: 3 and 4 give 25 for mean type 2, or 5 after the square root for type 1.
            For B = 2 To myRealMatrix.NCols Step 2 '' Convert to mag squared
                For A = 1 To myRealMatrix.NRows
                    myRealMatrix.Element(A, B) = myRealMatrix.Element(A, B) * myRealMatrix.Element(A, B) + myRealMatrix.Element(A, B + 1) * myRealMatrix.Element(A, B + 1)
                    myRealMatrix.Element(A, B + 1) = 0.0#
                    If myMeanType = 1 Then '' convert to mag
                        Dim temp = myRealMatrix.Element(A, B)
                        myRealMatrix.Element(A, B) = Math.Sqrt(temp)
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' With mean type 2 the values are averaged powers, so a copy is written with the square root
    ''' of each pair's first column, turning power back into magnitude. The passed matrix itself is
    ''' left unchanged. Other types are written as they are.
    ''' </summary>
    Private Sub NormalizeAndWriteOutput(ByRef myRealMatrix As RealMatrix, ByVal FileName As String)
        If myMeanType = 2 Then
            Dim myMeanSquared = New RealMatrix(myRealMatrix.NRows, myRealMatrix.NCols, myRealMatrix.DataType)
            myMeanSquared.Fill(myRealMatrix)
            For B = 2 To myRealMatrix.NCols Step 2 '' Convert to absolute value 
                For A = 1 To myRealMatrix.NRows
                    Dim temp = myRealMatrix.Element(A, B)
                    ' A negative value, which can come from adding scaled deviations, is written
                    ' as 0 instead of taking the root. Example: 25 is written as 5 and -0.1 as 0.
                    If temp >= 0 Then
                        myMeanSquared.Element(A, B) = Math.Sqrt(temp)
                    Else
                        myMeanSquared.Element(A, B) = 0.0#
                    End If
                Next
            Next
            myMeanSquared.Write(FileName, Nothing)
        Else
            myRealMatrix.Write(FileName, Nothing)
        End If
    End Sub
End Class
